Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents a Pharmacode single-track PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFPharmacodeBarcode
        Inherits PDFUnidimensionalBarcode

        ''' <summary>
        ''' Per GetDataToEncode, 3 encodes as two narrow bars and 131070 as sixteen wide bars.
        ''' </summary>
        Private Const PharmacodeMinValue As Integer = 3
        Private Const PharmacodeMaxValue As Integer = 131070

        Protected wideToNarrowRatioValue As Single

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            Me.New()
            Me.Data = data
            Me.left = left
            Me.top = top
        End Sub

        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        ''' <summary>
        ''' Kept apart from the base ratio, and only this class's drawing override reads it. For
        ''' example, 3.0 makes a wide bar three narrow widths.
        ''' </summary>
        Public Property WideToNarrowRatio() As Single
            Get
                Return wideToNarrowRatioValue
            End Get
            Set(ByVal value As Single)
                wideToNarrowRatioValue = value
            End Set
        End Property

        ''' <summary>
        ''' Another name for intercharacterGapSize.
        ''' </summary>
        Public Property BarSpacing() As Single
            Get
                Return intercharacterGapSize
            End Get
            Set(ByVal value As Single)
                intercharacterGapSize = value
            End Set
        End Property

        Protected Overrides Sub Initialize()
            ' Pharmacode prohibits start and stop symbols
            Me.startSymbol = Chr(0)
            Me.stopSymbol = Chr(0)
            ' xDimension is the nominal width of the narrow bar
            Me.xDimension = 1.44F
            ' wideToNarrowRatio is the nominal ratio of the wide bar to a narrow bar (default 3:1)
            Me.wideToNarrowRatioValue = 3.0F
            ' intercharacterGapSize is the nominal width of the space 
            ' between the bars
            Me.intercharacterGapSize = 2.8F
            ' Allowed symbols
            Me.allowedSymbols = "0123456789"
            ' Wide bar for 0, narrow bar for 1
            Me.barcodeSymbols("0"c) = New pdf4net_symbol000051.pdf4net_symbol00002("0"c, 0, New Byte() {3})
            Me.barcodeSymbols("1"c) = New pdf4net_symbol000051.pdf4net_symbol00002("1"c, 1, New Byte() {1})

        End Sub
        ''' <summary>
        ''' Draws one bar per symbol. Only whether the first Lines entry exceeds 1 matters, so the
        ''' wide width comes from WideToNarrowRatio, not the table's 3. Returns the bar width,
        ''' without any gap.
        ''' </summary>
        Friend Overrides Function RenderSymbol(ByVal c As Char, ByVal x As Single, ByVal y As Single, ByVal blockHeight As Single, ByVal narrowWidth As Single) As Single
            Dim symbol As pdf4net_symbol000051.pdf4net_symbol00002 = DirectCast(barcodeSymbols(c), pdf4net_symbol000051.pdf4net_symbol00002)
            Dim startX As Single = x
            x = left + x
            If (symbol.Lines(0) > 1) Then
                canvas.FillRectangle(x, y, narrowWidth * wideToNarrowRatioValue, blockHeight, barColor)
                x = x + narrowWidth * wideToNarrowRatioValue
            Else
                canvas.FillRectangle(x, y, narrowWidth, blockHeight, barColor)
                x = x + narrowWidth
            End If
            Return x - left - startX
        End Function

        ''' <summary>
        ''' Each step takes the lowest place: odd leaves 1 as narrow, even leaves 2 as wide, then
        ''' halves. Example 10 gives "100", since 1×4 + 2×2 + 2×1 = 10. Zero gives an empty string.
        ''' </summary>
        Protected Overrides Function GetDataToEncode(ByVal originalData As String) As String
            Dim sb As New StringBuilder()
            Dim intValue As Integer = Integer.Parse(originalData)
            While intValue <> 0
                If (intValue Mod 2 = 0) Then

                    sb.Insert(0, "0")
                    intValue = (intValue - 2) \ 2
                Else

                    sb.Insert(0, "1")
                    intValue = (intValue - 1) \ 2
                End If
            End While
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Parses only after base validation succeeds. Digit strings beyond the Integer range fail
        ''' Integer.TryParse and are reported as invalid.
        ''' </summary>
        Protected Friend Overrides Function ValidateData(ByVal rawData As String) As Boolean
            Dim valid As Boolean = MyBase.ValidateData(rawData)
            If valid Then
                Dim intValue As Integer
                valid = Integer.TryParse(rawData, intValue) AndAlso ((intValue >= PharmacodeMinValue) AndAlso (intValue <= PharmacodeMaxValue))
            End If
            Return valid
        End Function
    End Class
End Namespace
