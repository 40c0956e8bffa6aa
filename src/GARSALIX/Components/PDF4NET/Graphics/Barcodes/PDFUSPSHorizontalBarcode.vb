' Draws a USPS horizontal barcode as a vertical stack of horizontal bars. GetDataToEncode ignores
' the data's content and only turns its length into a run of '1' symbols. Width and height are
' swapped relative to a normal linear barcode: GetActualWidth is the bar length yDimension plus
' quiet zones, and GetActualHeight is the module count times xDimension. Render paints the
' background first, then one bar per character of GetBarcodeSymbols, stepping down the page, then
' optional text.
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region " Barcodes "

#Region "PDFUSPSHorizontalBarcode"
    ''' <summary>
    ''' Represents a USPS Horizontal Barcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFUSPSHorizontalBarcode
        Inherits PDFUnidimensionalBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String)
            Me.New(data, 0F, 0F)
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            Me.New()
            Me.Data = data
            Me.left = left
            Me.top = top
        End Sub


        ''' <summary>
        ''' Quiet zones are measured in multiples of xDimension, as Render and GetActualWidth
        ''' multiply them by it. Text display starts off.
        ''' </summary>
        Protected Overrides Sub Initialize()
            leftQuietZone = 1.0F
            rightQuietZone = 1.0F
            topQuietZone = 1.0F
            bottomQuietZone = 1.0F
            stopSymbol = "E"c
            dataDisplayLocation = BarcodeTextLocation.None
            allowedSymbols = "1"
            xDimension = 9.0F
            yDimension = 72.0F
            intercharacterGapSize = 0.0F
            barcodeSymbols("1"c) = New SymbolLine("1"c, 1, New Byte() {1, 1})
            barcodeSymbols("E"c) = New SymbolLine("E"c, 1, New Byte() {1})
        End Sub
        Protected Overrides Function GetActualWidth() As Single
            ' With the defaults, the width is 72 + (1 + 1) * 9 = 90 points. Text placed Above or
            ' Below adds the font size, when a font is set.
            Dim width As Single = yDimension + (Me.topQuietZone + Me.bottomQuietZone) * Me.xDimension
            If (dataDisplayLocation = BarcodeTextLocation.Above OrElse dataDisplayLocation = BarcodeTextLocation.Below) AndAlso Me.font IsNot Nothing Then
                width += font.Size
            End If
            Return width
        End Function

        Protected Overrides Function GetActualHeight() As Single
            ' The module count from GetBarcodeWidth runs vertically, so it becomes the height.
            Return Me.GetBarcodeWidth() * Me.xDimension
        End Function
        ' barcode display
        Protected Friend Overrides Sub Render()

            ' build barcode symbols
            Dim actualSymbols As String = Me.GetBarcodeSymbols()
            ' determine the width of the barcode
            Dim barcodeWidth As Single = GetActualWidth()
            ' A zero width means there is nothing to draw, so rendering stops before the canvas is
            ' touched.
            If barcodeWidth = 0 Then
                Return
            End If

            Dim textWidth As Single = 0
            Dim textHeight As Single = 0

            ' get barcode properties
            Dim actualHeight As Single = Me.Height
            Dim actualWidth As Single = Me.Width

            ' The first bar sits below the top quiet zone: top + 1 * 9 = top + 9 with the
            ' defaults.
            Dim actualTop As Single = top + topQuietZone * xDimension

            Dim text As String = GetBarcodeText()
            If dataDisplayLocation <> BarcodeTextLocation.None Then
                ' measure the width and the height of the string to be displayed
                textWidth = font.MeasureString(text)
                textHeight = font.Size
            End If

            If backColor IsNot Nothing Then
                ' The background covers the full Width by Height area from (left, top), including
                ' the quiet zones.
                Me.canvas.FillRectangle(Me.left, Me.top, actualWidth, actualHeight, MyBase.backColor)
            End If

            ' compute the real height of the barcode image
            actualHeight -= (Me.topQuietZone + Me.bottomQuietZone) * xDimension

            ' if text will be displayed, compute the correct clip area
            If dataDisplayLocation <> BarcodeTextLocation.None AndAlso (dataDisplayLocation = BarcodeTextLocation.Above OrElse dataDisplayLocation = BarcodeTextLocation.Below) Then
                If dataDisplayLocation = BarcodeTextLocation.Above Then
                    ' For text Above, the bars shift down by the text height plus one point,
                    ' leaving room for the text.
                    actualTop += textHeight + 1
                End If
            End If

            ' draw full height symbols
            Dim x As Single = left + leftQuietZone * xDimension
            ' Each bar is yDimension long and xDimension thick. Moving 2 * xDimension leaves a gap
            ' of one bar thickness, so with the defaults the bars start at top+9, top+27, top+45,
            ' and so on.
            For i As Integer = 0 To actualSymbols.Length - 1
                canvas.FillRectangle(x, actualTop, yDimension, xDimension, MyBase.barColor)
                actualTop += 2 * xDimension
            Next

            If dataDisplayLocation <> BarcodeTextLocation.None Then
                ' AboveEmbedded and Above align the text to the top center; every other location
                ' aligns it to the bottom center.
                Dim align As TextAlign = If((dataDisplayLocation = BarcodeTextLocation.AboveEmbedded OrElse dataDisplayLocation = BarcodeTextLocation.Above), TextAlign.TopCenter, TextAlign.BottomCenter)
                canvas.DrawText(text, font, left, top + topQuietZone * xDimension, barcodeWidth, actualHeight, _
                   textWidth, align, Me.textColor, Me.backColor)
            End If

        End Sub

        Protected Overrides Function GetDataToEncode(ByVal originalData As String) As String
            ' Data "12345" yields "1111", one fewer symbol than characters. Empty data gives a
            ' width of -1, which PadLeft rejects with an exception.
            Return "".PadLeft(originalData.Length - 1, "1"c)
        End Function

    End Class
#End Region

#End Region

End Namespace
