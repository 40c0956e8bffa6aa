' Lays out and draws one-dimensional barcodes whose characters are stored as alternating bar and
' space widths in a symbol table. Render asks GetBarcodeSymbols for the full character string:
' optional start symbol, the encoded data, any checksum characters from GetCheckSumSymbols, and an
' optional stop symbol. GetBarcodeWidth sums those widths in modules, and Render and
' GetActualWidth scale that sum by xDimension. Each symbol is then drawn by RenderSymbol, and the
' human-readable text comes from GetBarcodeText. Derived classes fill the table, the allowed
' characters and the start/stop symbols in Initialize, and may override the checksum.
Imports GARSALIX.Components.PDF4NET.Fonts
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class PDFUnidimensionalBarcode
        Inherits PDFBarcode

        ''' <summary>
        ''' Read only by checksum overrides; the Code 11 subclass turns it on in its Initialize.
        ''' </summary>
        Protected m_enableCheckSum As Boolean = False

        ''' <summary>
        ''' The font size is also used as the text line height when space is reserved for text in
        ''' GetActualHeight and Render.
        ''' </summary>
        Protected m_font As PDFFont = New PDFFont(FontFace.Helvetica, 10)
        ''' <summary>
        ''' Above and Below reserve a text band and shorten the bars; the embedded locations draw
        ''' text over full-height bars; None draws no text.
        ''' </summary>
        Protected m_dataDisplayLocation As BarcodeTextLocation = BarcodeTextLocation.Below
        Protected m_displayCheckSum As Boolean = False
        Protected m_displayStartStopSymbols As Boolean = True

        ''' <summary>
        ''' Nothing means any length is accepted; otherwise ValidateData accepts only lengths found
        ''' in this array.
        ''' </summary>
        Protected requiredLength As Integer() = Nothing
        ''' <summary>
        ''' ChrW(0) means "no symbol", and GetBarcodeSymbols then adds nothing at that end.
        ''' </summary>
        Protected startSymbol As Char = ChrW(0)
        Protected stopSymbol As Char = ChrW(0)
        ''' <summary>
        ''' Measured in modules, so it is scaled by xDimension like every other width.
        ''' </summary>
        Protected intercharacterGapSize As Single = 1
        ''' <summary>
        ''' ValidateData rejects data with any character outside this string.
        ''' </summary>
        Protected allowedSymbols As String = ""

        ''' <summary>
        ''' Keyed by Char, each value is a BarcodeEncoding.UnidimensionalBarcodeSymbol; a character
        ''' without an entry has zero width and draws nothing.
        ''' </summary>
        Protected barcodeSymbols As New Hashtable

        ''' <summary>
        ''' Initialize is called last, from this base constructor, so overrides run before any
        ''' derived constructor body and should only set fields declared in this class, whose
        ''' initializers have already run.
        ''' </summary>
        Public Sub New()
            MyBase.xDimension = 0.864F
            MyBase.leftQuietZone = 2
            MyBase.rightQuietZone = 2


            Initialize()
        End Sub

        ''' <summary>
        ''' MyClass.New forces this class's parameterless constructor, so defaults and the symbol
        ''' table are set before Data is assigned.
        ''' </summary>
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyClass.New()
            Me.Data = data
            Me.left = left
            Me.top = top
        End Sub

        Public Property EnableCheckSum() As Boolean
            Get
                Return m_enableCheckSum
            End Get
            Set(ByVal Value As Boolean)
                m_enableCheckSum = Value
            End Set
        End Property

        Public Property Font() As PDFFont
            Get
                Return m_font
            End Get
            Set(ByVal Value As PDFFont)
                m_font = Value
            End Set
        End Property

        Public Property DataDisplayLocation() As BarcodeTextLocation
            Get
                Return m_dataDisplayLocation
            End Get
            Set(ByVal Value As BarcodeTextLocation)
                m_dataDisplayLocation = Value
            End Set
        End Property

        Public Property DisplayCheckSum() As Boolean
            Get
                Return m_displayCheckSum
            End Get
            Set(ByVal Value As Boolean)
                m_displayCheckSum = Value
            End Set
        End Property

        Public Property DisplayStartStopSymbols() As Boolean
            Get
                Return m_displayStartStopSymbols
            End Get
            Set(ByVal Value As Boolean)
                m_displayStartStopSymbols = Value
            End Set
        End Property

        ''' <summary>
        ''' These Friend properties expose the encoding setup that subclasses fill in Initialize,
        ''' for use by other types in the assembly.
        ''' </summary>
        Friend Property RequiredLengths() As Integer()
            Get
                Return requiredLength
            End Get
            Set(ByVal Value As Integer())
                requiredLength = Value
            End Set
        End Property

        Friend Property BarcodeStartSymbol() As Char
            Get
                Return startSymbol
            End Get
            Set(ByVal Value As Char)
                startSymbol = Value
            End Set
        End Property

        Friend Property BarcodeStopSymbol() As Char
            Get
                Return stopSymbol
            End Get
            Set(ByVal Value As Char)
                stopSymbol = Value
            End Set
        End Property

        Friend Property IntercharacterGap() As Single
            Get
                Return intercharacterGapSize
            End Get
            Set(ByVal Value As Single)
                intercharacterGapSize = Value
            End Set
        End Property

        Friend Property AllowedCharacters() As String
            Get
                Return allowedSymbols
            End Get
            Set(ByVal Value As String)
                allowedSymbols = Value
            End Set
        End Property

        Friend Property SymbolTable() As Hashtable
            Get
                Return barcodeSymbols
            End Get
            Set(ByVal Value As Hashtable)
                barcodeSymbols = Value
            End Set
        End Property

        ''' <summary>
        ''' Empty in the base; each concrete barcode overrides it to fill the table and rules.
        ''' </summary>
        Protected Overrides Sub Initialize()
        End Sub

        ' returns actual barcode width
        Protected Overrides Function GetActualWidth() As Single
            ' Module count times module size, for example 33 modules at the default 0.864 gives
            ' 28.512 units.
            Return GetBarcodeWidth() * xDimension
        End Function

        ' returns actual barcode height
        Protected Overrides Function GetActualHeight() As Single
            ' Bar height plus the top and bottom quiet zones, which are in modules; for example
            ' yDimension 30, quiet zones 2 and 2 gives 30 + 4 * 0.864 = 33.456.
            Dim height As Single = Me.yDimension + (topQuietZone + bottomQuietZone) * xDimension

            ' Only Above and Below add the font size, so with a size of 10 the example becomes
            ' 43.456; embedded text and None add nothing.
            If m_dataDisplayLocation = BarcodeTextLocation.Above OrElse m_dataDisplayLocation = BarcodeTextLocation.Below Then
                If m_font IsNot Nothing Then
                    height += m_font.Size
                End If
            End If

            Return height
        End Function

        ' check if data is valid
        Protected Friend Overrides Function ValidateData(ByVal rawData As String) As Boolean
            If rawData Is Nothing OrElse rawData.Length = 0 Then
                Return True
            End If

            Dim i As Integer

            For i = 0 To rawData.Length - 1
                If allowedSymbols.IndexOf(rawData.Chars(i)) = -1 Then
                    Return False
                End If
            Next i

            ' With requiredLength {12, 13}, data of length 12 or 13 passes and length 11 fails.
            If requiredLength IsNot Nothing Then
                ' compare data length against required values
                For i = 0 To requiredLength.Length - 1
                    If rawData.Length = requiredLength(i) Then
                        Return True
                    End If
                Next i

                ' data length has not been validated
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' x is an offset from the barcode's left edge; the return value is how far x advanced, in
        ''' the same units as dimension.
        ''' </summary>
        Friend Overridable Function RenderSymbol(ByVal c As Char, ByVal x As Single, ByVal y As Single, _
                                                  ByVal height As Single, ByVal dimension As Single) As Single

            Dim symb As BarcodeEncoding.UnidimensionalBarcodeSymbol = CType(barcodeSymbols(c), BarcodeEncoding.UnidimensionalBarcodeSymbol)

            Dim startX As Single = x
            ' Converts to an absolute page position; left is subtracted again before returning.
            x = left + x
            If Not symb Is Nothing Then
                For i As Integer = 0 To symb.Lines.Length - 1

                    ' Even indices are bars and odd indices are spaces, so a pattern {1, 2, 1} at
                    ' dimension 1 fills two one-unit bars with a two-unit gap and returns 4.
                    If i Mod 2 = 0 Then 'Render Lines
                        Me.canvas.FillRectangle(x, y, _
                                                      symb.Lines(i) * dimension, height, Me.barColor)
                    End If

                    x += symb.Lines(i) * dimension
                Next i

            End If

            ' Returns 0 when the character is not in the table, so Render moves on by the gap
            ' alone.
            Return x - left - startX
        End Function

        ' to be overriden
        Friend Overridable Function GetCharacterWidth(ByVal c As Char) As Single
            ' The width is requested with dimension 1, so it stays in modules and GetBarcodeWidth
            ' can add gaps and quiet zones before scaling.
            Dim symb As BarcodeEncoding.UnidimensionalBarcodeSymbol = CType(barcodeSymbols(c), BarcodeEncoding.UnidimensionalBarcodeSymbol)
            If Not symb Is Nothing Then
                Return symb.GetWidth(1)
            End If

            Return 0
        End Function

        ' returns barcode width in modules
        Protected Friend Overridable Function GetBarcodeWidth() As Single
            ' Starts with the left quiet zone, then adds each symbol's width and a gap after every
            ' symbol except the last; three 9-module symbols with gap 1 and quiet zones 2 give 2 +
            ' 27 + 2 + 2 = 33.
            Dim width As Single = leftQuietZone

            Dim symbols As String = GetBarcodeSymbols()
            For i As Integer = 0 To symbols.Length - 1
                width += GetCharacterWidth(symbols.Chars(i))

                If i <> symbols.Length - 1 Then ' don't add gap for last symbol
                    width += intercharacterGapSize
                End If
            Next
            width += rightQuietZone

            Return width
        End Function

        ''' <summary>
        ''' Reverse lookup used by checksums: scans the table for a symbol with the given value that
        ''' is not the start or stop symbol, returning ChrW(0) if none matches. The result depends
        ''' on Hashtable order only when several such symbols share a value.
        ''' </summary>
        Protected Function GetSymbolByValue(ByVal checkValue As Integer) As Char

            For Each o As DictionaryEntry In barcodeSymbols
                Dim symb As BarcodeEncoding.UnidimensionalBarcodeSymbol = CType(o.Value, BarcodeEncoding.UnidimensionalBarcodeSymbol)
                If symb.Value = checkValue AndAlso symb.Symbol <> startSymbol AndAlso symb.Symbol <> stopSymbol Then
                    Return symb.Symbol
                End If
            Next
            Return ChrW(0)
        End Function

        ' returns checksum symbols 
        Protected Friend Overridable Function GetCheckSumSymbols() As Char()
            ' The base has no checksum; a Nothing result leaves both the bars and the text without
            ' one.
            Return Nothing
        End Function

        ' gets symbols in barcode
        Protected Overridable Function GetBarcodeSymbols() As String

            ' Checksum characters always go into the bars when the override returns them, whatever
            ' DisplayCheckSum says; that flag only affects the text.
            Dim checksumSymbols As Char() = Nothing
            Dim checksum As String = ""

            checksumSymbols = GetCheckSumSymbols()
            If Not checksumSymbols Is Nothing Then
                Dim i As Integer = 0
                While i < checksumSymbols.Length
                    checksum &= checksumSymbols(i)
                    i += 1
                End While
            End If

            ' Start and stop symbols are dropped when either is unset or DisplayStartStopSymbols
            ' is False, and this changes both the drawn bars and the measured width.
            Dim barcodeStart As String = If(startSymbol <> ChrW(0) AndAlso Me.m_displayStartStopSymbols, New String(startSymbol, 1), "")
            Dim barcodeEnd As String = If(stopSymbol <> ChrW(0) AndAlso Me.m_displayStartStopSymbols, New String(stopSymbol, 1), "")


            ' VB string concatenation treats a Nothing data value as empty.
            Return barcodeStart & GetDataToEncode(MyBase.data) & checksum & barcodeEnd
        End Function


        ' gets text displayed in barcode
        Protected Overridable Function GetBarcodeText() As String
            ' The text is the raw data, not GetDataToEncode's result, and never includes the start
            ' or stop symbols.
            Dim barcodeData As String = MyBase.data

            Dim checksumSymbols As Char() = GetCheckSumSymbols()
            ' Checksum characters are appended only when DisplayCheckSum is set and the barcode
            ' actually produced some.
            If m_displayCheckSum AndAlso Not checksumSymbols Is Nothing Then
                Dim i As Integer = 0
                While i < checksumSymbols.Length
                    barcodeData &= checksumSymbols(i)
                    i += 1
                End While
            End If

            Return barcodeData
        End Function

        Protected Overridable Function GetDataToEncode(ByVal originalData As String) As String
            Return originalData
        End Function

        ' render barcode
        Protected Friend Overrides Sub Render()

            ' get barcode symbols and barcode width
            Dim symbols As String = GetBarcodeSymbols()
            ' The width includes the quiet zones, so it is zero only when quiet zones and symbols
            ' add up to nothing; in that case nothing, not even the background, is drawn.
            Dim barcodeWidth As Single = GetBarcodeWidth() * xDimension
            If barcodeWidth = 0 Then
                Return
            End If

            Dim textWidth As Single = 0
            Dim textHeight As Single = 0
            Dim height As Single = Me.Height
            Dim width As Single = Me.Width
            ' Bars always start below the top quiet zone; Above moves them further down below.
            Dim y As Single = top + topQuietZone * xDimension 'always


            Dim barcodeData As String = GetBarcodeText()
            ' Text is measured for every location except None; the measured width goes to
            ' DrawText.
            If m_dataDisplayLocation <> BarcodeTextLocation.None Then
                textWidth = m_font.MeasureString(barcodeData)
                textHeight = m_font.Size
            End If

            ' draw background
            If backColor IsNot Nothing Then
                Me.canvas.FillRectangle(Me.left, Me.top, width, height, backColor)
            End If

            ' draw barcode
            height -= (topQuietZone + bottomQuietZone) * xDimension
            ' After removing both quiet zones, height is the band shared by bars and text.
            Dim barcodeBarHeight As Single = height
            If m_dataDisplayLocation <> BarcodeTextLocation.None Then
                If m_dataDisplayLocation = BarcodeTextLocation.Above OrElse m_dataDisplayLocation = BarcodeTextLocation.Below Then

                    ' One extra unit separates the text from the bars; for example a 43.456 total
                    ' height, 4 quiet modules and a size-10 font leave 43.456 - 3.456 - 10 - 1 =
                    ' 29 for the bars.
                    barcodeBarHeight = height - textHeight - 1

                    If m_dataDisplayLocation = BarcodeTextLocation.Above Then

                        ' Above pushes the bars below the text line; Below keeps y and lets the
                        ' text fill the space left under the shortened bars.
                        y = y + textHeight + 1

                    End If
                End If

            End If

            ' Relative to left; RenderSymbol adds left itself.
            Dim x As Single = leftQuietZone * xDimension 'initial X...
            For i As Integer = 0 To symbols.Length - 1

                Dim charWidth As Single = RenderSymbol(symbols.Chars(i), x, y, barcodeBarHeight, xDimension)
                ' Adding the gap after the last symbol too is harmless, because x is not used
                ' after the loop.
                x = x + charWidth + intercharacterGapSize * xDimension

            Next i


            ' data is rendered here
            If m_dataDisplayLocation <> BarcodeTextLocation.None Then
                Dim textAlignment As GARSALIX.Components.PDF4NET.Graphics.Shapes.TextAlign

                ' The text box spans the whole area inside the quiet zones; alignment alone puts
                ' the text at its top or bottom edge.
                If m_dataDisplayLocation = BarcodeTextLocation.Above OrElse m_dataDisplayLocation = BarcodeTextLocation.AboveEmbedded Then
                    textAlignment = GARSALIX.Components.PDF4NET.Graphics.Shapes.TextAlign.TopCenter
                Else
                    textAlignment = GARSALIX.Components.PDF4NET.Graphics.Shapes.TextAlign.BottomCenter
                End If

                ' Passing backColor lets DrawText paint behind the text, which keeps embedded text
                ' readable over the bars.
                Me.canvas.DrawText(barcodeData, m_font, Me.left, Me.top + topQuietZone * xDimension, _
                    barcodeWidth, height, textWidth, textAlignment, textColor, backColor)
            End If

        End Sub


    End Class


    '********************************************************************************************************
    '********************************************************************************************************
    '********************************************************************************************************
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFCodabarBarcode
        Inherits PDFUnidimensionalBarcode

        Public Sub New()
            MyBase.New()
        End Sub


        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyClass.New()
            Me.Data = data
            Me.left = left
            Me.top = top
        End Sub

        Public Sub New(ByVal data As String)
            MyClass.New(data, 0, 0)
        End Sub

        ''' <summary>
        ''' Every symbol value is 0, so Codabar gets no checksum from GetSymbolByValue and keeps the
        ''' base's Nothing result.
        ''' </summary>
        Protected Overrides Sub Initialize()
            startSymbol = "A"c
            stopSymbol = "B"c
            ' A and B are left out, so data holding them fails ValidateData; they are added only
            ' as start and stop symbols.
            allowedSymbols = "0123456789-$:/.+"


            ' Each pattern has seven entries, which alternate four bars with three spaces in
            ' RenderSymbol.
            barcodeSymbols("0"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("0"c, 0, New Byte() {1, 1, 1, 1, 1, 2, 2})
            barcodeSymbols("1"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("1"c, 0, New Byte() {1, 1, 1, 1, 2, 2, 1})
            barcodeSymbols("2"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("2"c, 0, New Byte() {1, 1, 1, 2, 1, 1, 2})
            barcodeSymbols("3"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("3"c, 0, New Byte() {2, 2, 1, 1, 1, 1, 1})
            barcodeSymbols("4"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("4"c, 0, New Byte() {1, 1, 2, 1, 1, 2, 1})
            barcodeSymbols("5"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("5"c, 0, New Byte() {2, 1, 1, 1, 1, 2, 1})
            barcodeSymbols("6"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("6"c, 0, New Byte() {1, 2, 1, 1, 1, 1, 2})
            barcodeSymbols("7"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("7"c, 0, New Byte() {1, 2, 1, 1, 2, 1, 1})
            barcodeSymbols("8"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("8"c, 0, New Byte() {1, 2, 2, 1, 1, 1, 1})
            barcodeSymbols("9"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("9"c, 0, New Byte() {2, 1, 1, 2, 1, 1, 1})
            barcodeSymbols("-"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("-"c, 0, New Byte() {1, 1, 1, 2, 2, 1, 1})
            barcodeSymbols("$"c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol("$"c, 0, New Byte() {1, 1, 2, 2, 1, 1, 1})
            barcodeSymbols(":"c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol(":"c, 0, New Byte() {2, 1, 1, 1, 2, 1, 2})
            barcodeSymbols("/"c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol("/"c, 0, New Byte() {2, 1, 2, 1, 1, 1, 2})
            barcodeSymbols("."c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol("."c, 0, New Byte() {2, 1, 2, 1, 2, 1, 1})
            barcodeSymbols("+"c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol("+"c, 0, New Byte() {1, 1, 2, 1, 2, 1, 2})
            barcodeSymbols("A"c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol("A"c, 0, New Byte() {1, 1, 2, 2, 1, 2, 1})
            barcodeSymbols("B"c) = _
                New BarcodeEncoding.UnidimensionalBarcodeSymbol("B"c, 0, New Byte() {1, 2, 1, 2, 1, 1, 2})

        End Sub

    End Class

    '********************************************************************************************************
    '********************************************************************************************************
    '********************************************************************************************************
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFCode11Barcode
        Inherits PDFUnidimensionalBarcode


        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(ByVal data As String)
            MyClass.New(data, 0, 0)
        End Sub

        ''' <summary>
        ''' "*" serves as both start and stop, and the checksum is on by default.
        ''' </summary>
        Protected Overrides Sub Initialize()
            startSymbol = "*"c
            stopSymbol = "*"c
            allowedSymbols = "0123456789-"
            ' The values 0 to 10 given below match the range of a remainder mod 11, so
            ' GetSymbolByValue can find a checksum character for every remainder.
            m_enableCheckSum = True

            barcodeSymbols("0"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("0"c, 0, New Byte() {1, 1, 1, 1, 2})
            barcodeSymbols("1"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("1"c, 1, New Byte() {2, 1, 1, 1, 2})
            barcodeSymbols("2"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("2"c, 2, New Byte() {1, 2, 1, 1, 2})
            barcodeSymbols("3"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("3"c, 3, New Byte() {2, 2, 1, 1, 1})
            barcodeSymbols("4"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("4"c, 4, New Byte() {1, 1, 2, 1, 2})
            barcodeSymbols("5"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("5"c, 5, New Byte() {2, 1, 2, 1, 1})
            barcodeSymbols("6"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("6"c, 6, New Byte() {1, 2, 2, 1, 1})
            barcodeSymbols("7"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("7"c, 7, New Byte() {1, 1, 1, 2, 2})
            barcodeSymbols("8"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("8"c, 8, New Byte() {2, 1, 1, 2, 1})
            barcodeSymbols("9"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("9"c, 9, New Byte() {2, 1, 1, 1, 1})
            barcodeSymbols("-"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("-"c, 10, New Byte() {1, 1, 2, 1, 1})

            ' Its value 0 duplicates "0", but GetSymbolByValue skips start and stop symbols, so a
            ' remainder of 0 maps to "0".
            barcodeSymbols("*"c) = New BarcodeEncoding.UnidimensionalBarcodeSymbol("*"c, 0, New Byte() {1, 1, 2, 2, 1})
        End Sub

        ''' <summary>
        ''' Computes a C character over the data and, for longer data, a K character over the data
        ''' plus C; the result has one or two entries, or Nothing when the checksum is disabled.
        ''' </summary>
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            If m_enableCheckSum Then
                Dim firstChecksum As Char = Nothing
                Dim secondChecksum As Char = Nothing

                ' calculate c symbol
                Dim checksumWeight As Integer = 0
                Dim symbolsCombination As String = MyBase.data

                Dim i As Integer
                Dim weight As Integer
                Dim value As BarcodeEncoding.UnidimensionalBarcodeSymbol

                For i = 0 To symbolsCombination.Length - 1
                    ' Weights count from the right and wrap after 10, so the last character weighs
                    ' 1 and the tenth from the end weighs 10. For "123": 1*3 + 2*2 + 3*1 = 10, 10
                    ' mod 11 = 10, giving "-".
                    weight = ((symbolsCombination.Length - i) Mod 10)
                    If weight = 0 Then
                        weight = 10
                    End If

                    value = CType(barcodeSymbols(symbolsCombination.Chars(i)), BarcodeEncoding.UnidimensionalBarcodeSymbol)
                    If Not value Is Nothing Then
                        checksumWeight += value.Value * weight
                    End If
                Next
                ' The remainder is 0 to 10, and each of these values is held by exactly one
                ' non-"*" symbol.
                checksumWeight = checksumWeight Mod 11

                ' C is appended to the working string because K is computed over data plus C.
                firstChecksum = GetSymbolByValue(checksumWeight)
                If firstChecksum <> Nothing Then
                    symbolsCombination = symbolsCombination & firstChecksum
                End If

                ' calculate k symbol
                Dim j As Integer

                ' K is added only when data plus C has at least 10 characters, so "123" yields
                ' just {"-"}; nine data characters are enough.
                If symbolsCombination.Length >= 10 Then
                    checksumWeight = 0
                    For j = 0 To symbolsCombination.Length - 1
                        ' The same right-to-left weighting, but wrapping after 9.
                        weight = ((symbolsCombination.Length - j) Mod 9)
                        If weight = 0 Then
                            weight = 9
                        End If

                        value = CType(barcodeSymbols(symbolsCombination.Chars(j)), BarcodeEncoding.UnidimensionalBarcodeSymbol)
                        If Not value Is Nothing Then
                            checksumWeight += value.Value * weight
                        End If
                    Next
                    checksumWeight = checksumWeight Mod 11

                    secondChecksum = GetSymbolByValue(checksumWeight)
                End If


                Dim returnArray As Char()

                ' The array grows to two entries only when K was computed.
                Dim size As Integer = 1
                If secondChecksum <> Nothing Then
                    size += 1
                End If
                ReDim returnArray(size - 1)
                returnArray(0) = firstChecksum
                If secondChecksum <> Nothing Then
                    returnArray(1) = secondChecksum
                End If

                Return returnArray
            End If
            Return Nothing
        End Function

    End Class
End Namespace
