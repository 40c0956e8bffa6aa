' Sets up an IATA 2 of 5 barcode by overriding Initialize to fill the inherited fields that the
' base class works from: the start and stop characters, the accepted digits, the wide-to-narrow
' ratio and the barcodeSymbols table. The constructors only pass the data and the position up to
' the base, and the one-argument form places the barcode at 0, 0.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents an IATA 2 of 5 PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFIATA25Barcode
        Inherits PDFCode25Barcode
        Public Sub New()
        End Sub
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        Public Sub New(ByVal data As String)
            ' Chains to the three-argument constructor with both left and top set to 0.
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        ''' <summary>
        ''' Does not call MyBase.Initialize, so the start and stop characters, the allowed digits,
        ''' the ratio and every table entry for this subtype are assigned here alone.
        ''' </summary>
        Protected Overrides Sub Initialize()
            ' þ and ÿ lie outside allowedSymbols, so a data digit can never match the start or
            ' stop entries keyed by them.
            Me.startSymbol = "þ"c
            Me.stopSymbol = "ÿ"c
            Me.allowedSymbols = "0123456789"
            Me.wideToNarrowRatio = 2.0F
            ' Each entry is keyed by its own character and stores that character, its numeric
            ' value and its fixed nine-element pattern.
            barcodeSymbols("0"c) = New pdf4net_symbol000051.pdf4net_symbol00002("0"c, 0, New Byte() {1,1,1,1,2,1,2,1,1})
            barcodeSymbols("1"c) = New pdf4net_symbol000051.pdf4net_symbol00002("1"c, 1, New Byte() {2,1,1,1,1,1,1,1,2})
            barcodeSymbols("2"c) = New pdf4net_symbol000051.pdf4net_symbol00002("2"c, 2, New Byte() {1,1,2,1,1,1,1,1,2})
            barcodeSymbols("3"c) = New pdf4net_symbol000051.pdf4net_symbol00002("3"c, 3, New Byte() {2,1,2,1,1,1,1,1,1})
            barcodeSymbols("4"c) = New pdf4net_symbol000051.pdf4net_symbol00002("4"c, 4, New Byte() {1,1,1,1,2,1,1,1,2})
            barcodeSymbols("5"c) = New pdf4net_symbol000051.pdf4net_symbol00002("5"c, 5, New Byte() {2,1,1,1,2,1,1,1,1})
            barcodeSymbols("6"c) = New pdf4net_symbol000051.pdf4net_symbol00002("6"c, 6, New Byte() {1,1,2,1,2,1,1,1,1})
            barcodeSymbols("7"c) = New pdf4net_symbol000051.pdf4net_symbol00002("7"c, 7, New Byte() {1,1,1,1,1,1,2,1,2})
            barcodeSymbols("8"c) = New pdf4net_symbol000051.pdf4net_symbol00002("8"c, 8, New Byte() {2,1,1,1,1,1,2,1,1})
            barcodeSymbols("9"c) = New pdf4net_symbol000051.pdf4net_symbol00002("9"c, 9, New Byte() {1,1,2,1,1,1,2,1,1})
            ' The start and stop entries carry value 0 and three-element patterns, shorter than
            ' the digit patterns.
            barcodeSymbols("þ"c) = New pdf4net_symbol000051.pdf4net_symbol00002("þ"c, 0, New Byte() {1,1,1})
            barcodeSymbols("ÿ"c) = New pdf4net_symbol000051.pdf4net_symbol00002("ÿ"c, 0, New Byte() {2,1,1})
        End Sub
    End Class
End Namespace
