Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes.BarcodeEncoding

    ''' <summary>
    ''' A symbol of a linear barcode: the character that keys it in the symbol table, its value in
    ''' the check sums and the widths of its elements in modules, bar first, then space, bar and so
    ''' on. A leading 0 makes a symbol start with a space.
    ''' </summary>
    Friend Class UnidimensionalBarcodeSymbol
        Private m_symbol As Char
        Private m_value As Integer
        Private m_lines() As Byte

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            Me.m_symbol = symbol
            Me.m_value = value
            Me.m_lines = lines
        End Sub

        Public ReadOnly Property Symbol() As Char
            Get
                Return Me.m_symbol
            End Get
        End Property

        Public ReadOnly Property Value() As Integer
            Get
                Return Me.m_value
            End Get
        End Property

        Public ReadOnly Property Lines() As Byte()
            Get
                Return Me.m_lines
            End Get
        End Property

        ''' <summary>
        ''' Width of the symbol when a module is dimension wide.
        ''' </summary>
        Public Overridable Function GetWidth(ByVal dimension As Single) As Single
            Dim width As Single = 0
            For i As Integer = 0 To Me.m_lines.Length - 1
                width += Me.m_lines(i) * dimension
            Next
            Return width
        End Function
    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    Partial Public Class PDFUnidimensionalBarcode

        ''' <summary>
        ''' A symbol whose elements are narrow (1) or wide (more than 1), as Code 2 of 5 and its
        ''' kin draw them, and the symbol of the Code 128 tables.
        ''' </summary>
        Friend Class PDFCodeSymbol
            Inherits BarcodeEncoding.UnidimensionalBarcodeSymbol

            Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
                MyBase.New(symbol, value, lines)
            End Sub

            ''' <summary>
            ''' Width in narrow units when each wide element is wideToNarrowRatio narrow units.
            ''' </summary>
            Public Function GetCharWidth(ByVal wideToNarrowRatio As Single) As Single
                Dim width As Single = 0
                For i As Integer = 0 To Me.Lines.Length - 1
                    width += If(Me.Lines(i) > 1, wideToNarrowRatio, 1.0F)
                Next
                Return width
            End Function
        End Class

    End Class

    ''' <summary>
    ''' A symbol of an interleaved 2 of 5 table: one pair of digits.
    ''' </summary>
    Friend Class BarcodeSymbol
        Inherits PDFUnidimensionalBarcode.PDFCodeSymbol

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            MyBase.New(symbol, value, lines)
        End Sub
    End Class

    ''' <summary>
    ''' A symbol of the EAN and UPC tables.
    ''' </summary>
    Friend Class DigitPattern
        Inherits BarcodeEncoding.UnidimensionalBarcodeSymbol

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            MyBase.New(symbol, value, lines)
        End Sub
    End Class

    ''' <summary>
    ''' A symbol made of plain bars and spaces.
    ''' </summary>
    Friend Class SymbolLine
        Inherits BarcodeEncoding.UnidimensionalBarcodeSymbol

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            MyBase.New(symbol, value, lines)
        End Sub
    End Class

    ''' <summary>
    ''' A symbol of a height modulated barcode. Each element is one bar, one module wide, and
    ''' its value gives the bar's height (see PDFHeightModulatedBarcode.RenderSymbol); a space of
    ''' one module follows every bar but the last.
    ''' </summary>
    Friend Class HeightModulatedSymbol
        Inherits BarcodeEncoding.UnidimensionalBarcodeSymbol

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            MyBase.New(symbol, value, lines)
        End Sub

        Public Overrides Function GetWidth(ByVal dimension As Single) As Single
            Return (2 * Me.Lines.Length - 1) * dimension
        End Function
    End Class

End Namespace
