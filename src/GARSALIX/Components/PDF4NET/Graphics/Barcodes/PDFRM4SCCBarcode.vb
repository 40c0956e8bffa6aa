Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents a height modulated RM4SCC PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFRM4SCCBarcode
        Inherits PDFHeightModulatedBarcode

        ''' <summary>
        ''' 6×6 check-character table. checkCharacters(r)(c) holds the character registered below
        ''' with value (r &lt;&lt; 8) + c. For example, checkCharacters(1)(1) is "0" (&amp;H101) and
        ''' checkCharacters(0)(0) is "Z" (&amp;H0).
        ''' </summary>
        Private checkCharacters()() As Char
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Passes data and position unchanged to the height-modulated base constructor.
        ''' </summary>
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        ''' <summary>
        ''' Delegates to the positional constructor with the barcode at (0, 0).
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' Runs the base setup first. PDFKixBarcode runs this method and then clears start and
            ' stop.
            MyBase.Initialize()
            ' "(" and ")" are registered as barcodeSymbols keys at the end of this method but are
            ' not in allowedSymbols below.
            Me.startSymbol = "("c
            Me.stopSymbol = ")"c ' <- Font: ")" Standard: "|"
            ' Enable CheckSum calculation
            Me.enableCheckSum = True
            ' Allowed symbols
            Me.allowedSymbols = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"

            ' GetCheckSumSymbols indexes this table, so it has to be filled before a checksum is
            ' requested; without it the lookup would index a Nothing array and throw.
            checkCharacters = New Char(5)() {}
            ' Column 0 of each row holds the character whose registered value has low byte 0, so
            ' table order differs from registration order: row 1 lists "5" first, although "5" is
            ' registered after "4".
            checkCharacters(0) = New Char() {"Z"c, "U"c, "V"c, "W"c, "X"c, "Y"c}
            checkCharacters(1) = New Char() {"5"c, "0"c, "1"c, "2"c, "3"c, "4"c}
            checkCharacters(2) = New Char() {"B"c, "6"c, "7"c, "8"c, "9"c, "A"c}
            checkCharacters(3) = New Char() {"H"c, "C"c, "D"c, "E"c, "F"c, "G"c}
            checkCharacters(4) = New Char() {"N"c, "I"c, "J"c, "K"c, "L"c, "M"c}
            checkCharacters(5) = New Char() {"T"c, "O"c, "P"c, "Q"c, "R"c, "S"c}

            ' The second argument holds a row in the high byte and a column in the low byte, each
            ' 0 to 5. GetCheckSumSymbols sums these.
            barcodeSymbols("0"c) = New pdf4net_symbol00004.d("0"c, &H101, New Byte() {0,0,2,2})
            ' Each Lines array has four entries, and PrintSymbols shows how the values relate to
            ' them; for example "1" with {0,6,3,2} gives row 1 and column 2, that is &H102.
            barcodeSymbols("1"c) = New pdf4net_symbol00004.d("1"c, &H102, New Byte() {0,6,3,2})
            barcodeSymbols("2"c) = New pdf4net_symbol00004.d("2"c, &H103, New Byte() {0,6,2,3})
            barcodeSymbols("3"c) = New pdf4net_symbol00004.d("3"c, &H104, New Byte() {6,0,3,2})
            barcodeSymbols("4"c) = New pdf4net_symbol00004.d("4"c, &H105, New Byte() {6,0,2,3})
            barcodeSymbols("5"c) = New pdf4net_symbol00004.d("5"c, &H100, New Byte() {6,6,3,3})
            barcodeSymbols("6"c) = New pdf4net_symbol00004.d("6"c, &H201, New Byte() {0,3,6,2})
            barcodeSymbols("7"c) = New pdf4net_symbol00004.d("7"c, &H202, New Byte() {0,2,0,2})
            barcodeSymbols("8"c) = New pdf4net_symbol00004.d("8"c, &H203, New Byte() {0,2,6,3})
            barcodeSymbols("9"c) = New pdf4net_symbol00004.d("9"c, &H204, New Byte() {6,3,0,2})
            barcodeSymbols("A"c) = New pdf4net_symbol00004.d("A"c, &H205, New Byte() {6,3,6,3})
            barcodeSymbols("B"c) = New pdf4net_symbol00004.d("B"c, &H200, New Byte() {6,2,0,3})
            barcodeSymbols("C"c) = New pdf4net_symbol00004.d("C"c, &H301, New Byte() {0,3,2,6})
            barcodeSymbols("D"c) = New pdf4net_symbol00004.d("D"c, &H302, New Byte() {0,2,3,6})
            barcodeSymbols("E"c) = New pdf4net_symbol00004.d("E"c, &H303, New Byte() {0,2,2,0})
            barcodeSymbols("F"c) = New pdf4net_symbol00004.d("F"c, &H304, New Byte() {6,3,3,6})
            barcodeSymbols("G"c) = New pdf4net_symbol00004.d("G"c, &H305, New Byte() {6,3,2,0})
            barcodeSymbols("H"c) = New pdf4net_symbol00004.d("H"c, &H300, New Byte() {6,2,3,0})
            barcodeSymbols("I"c) = New pdf4net_symbol00004.d("I"c, &H401, New Byte() {3,0,6,2})
            barcodeSymbols("J"c) = New pdf4net_symbol00004.d("J"c, &H402, New Byte() {3,6,0,2})
            barcodeSymbols("K"c) = New pdf4net_symbol00004.d("K"c, &H403, New Byte() {3,6,6,3})
            barcodeSymbols("L"c) = New pdf4net_symbol00004.d("L"c, &H404, New Byte() {2,0,0,2})
            barcodeSymbols("M"c) = New pdf4net_symbol00004.d("M"c, &H405, New Byte() {2,0,6,3})
            barcodeSymbols("N"c) = New pdf4net_symbol00004.d("N"c, &H400, New Byte() {2,6,0,3})
            barcodeSymbols("O"c) = New pdf4net_symbol00004.d("O"c, &H501, New Byte() {3,0,2,6})
            barcodeSymbols("P"c) = New pdf4net_symbol00004.d("P"c, &H502, New Byte() {3,6,3,6})
            barcodeSymbols("Q"c) = New pdf4net_symbol00004.d("Q"c, &H503, New Byte() {3,6,2,0})
            barcodeSymbols("R"c) = New pdf4net_symbol00004.d("R"c, &H504, New Byte() {2,0,3,6})
            barcodeSymbols("S"c) = New pdf4net_symbol00004.d("S"c, &H505, New Byte() {2,0,2,0})
            barcodeSymbols("T"c) = New pdf4net_symbol00004.d("T"c, &H500, New Byte() {2,6,3,0})
            ' U to Z have row 0 and fill checkCharacters(0).
            barcodeSymbols("U"c) = New pdf4net_symbol00004.d("U"c, &H1, New Byte() {3,3,6,6})
            barcodeSymbols("V"c) = New pdf4net_symbol00004.d("V"c, &H2, New Byte() {3,2,0,6})
            barcodeSymbols("W"c) = New pdf4net_symbol00004.d("W"c, &H3, New Byte() {3,2,6,0})
            barcodeSymbols("X"c) = New pdf4net_symbol00004.d("X"c, &H4, New Byte() {2,3,0,6})
            barcodeSymbols("Y"c) = New pdf4net_symbol00004.d("Y"c, &H5, New Byte() {2,3,6,0})
            barcodeSymbols("Z"c) = New pdf4net_symbol00004.d("Z"c, &H0, New Byte() {2,2,0,0})

            ' Start and stop are outside allowedSymbols and use value 0. They never enter the
            ' checksum loop, which reads only data.
            barcodeSymbols("("c) = New pdf4net_symbol00004.d("("c, &H0, New Byte() {3})
            barcodeSymbols(")"c) = New pdf4net_symbol00004.d(")"c, &H0, New Byte() {2})

        End Sub

        ''' <summary>
        ''' Sums the rows and the columns of all data characters separately, takes each Mod 6 and
        ''' looks up checkCharacters. Example "01": rows 1 + 1 = 2, columns 1 + 2 = 3,
        ''' checkCharacters(2)(3) = "8". Empty data gives "Z".
        ''' </summary>
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            If enableCheckSum Then
                ' The result holds exactly one character, because both indexes stay within 0 to 5.
                Dim checkSum(0) As Char
                Dim rowSum As Integer = 0 ' barcode rows
                Dim columnSum As Integer = 0 ' barcode columns
                ' The loop assumes every data character has an entry in barcodeSymbols; lowercase
                ' letters, for example, are not registered.
                For j As Integer = 0 To data.Length - 1
                    Dim symbol As pdf4net_symbol00004.d = DirectCast(barcodeSymbols(data.Chars(j)), pdf4net_symbol00004.d)
                    ' Shifting right by 8 keeps the row, and And 255 on the next line keeps the
                    ' column.
                    rowSum += symbol.Value >> 8
                    columnSum += symbol.Value And 255
                Next
                'calculate offsets for passing to 2d-array
                rowSum = rowSum Mod 6
                ' Mod 6 brings both sums back into the 0 to 5 index range; example "SS": rows 5 +
                ' 5 = 10 and columns 5 + 5 = 10, both 4 after Mod 6, giving checkCharacters(4)(4)
                ' = "L".
                columnSum = columnSum Mod 6
                checkSum(0) = checkCharacters(rowSum)(columnSum)
                Return checkSum
            End If
            ' Nothing when enableCheckSum is False.
            Return Nothing
        End Function
        ''' <summary>
        ''' Recomputes each registered symbol's row and column from its Lines bytes and writes the
        ''' packed code to the console, one line per entry.
        ''' </summary>
        Private Sub PrintSymbols()
            ' Output order follows the dictionary's enumeration rather than the registration order
            ' above, and it includes the start and stop entries.
            For Each kvp As DictionaryEntry In barcodeSymbols
                Dim symbol As Char = CChar(kvp.Key)
                Dim sc As pdf4net_symbol00004.d = DirectCast(kvp.Value, pdf4net_symbol00004.d)

                Dim row As Integer = 0
                Dim column As Integer = 0
                Dim code As Integer = 0
                ' Positions one to three weigh 4, 2 and 1, while the fourth position weighs 0, so
                ' its byte never changes the result.
                Dim factor() As Integer = New Integer() {4, 2, 1, 0}
                For j As Integer = 0 To sc.Lines.Length - 1
                    ' A byte of 2 counts toward both row and column, 3 toward the row only, and 6
                    ' toward the column only; 0 counts toward neither.
                    If sc.Lines(j) = 2 Then
                        row += factor(j)
                        column += factor(j)
                    End If
                    If sc.Lines(j) = 3 Then
                        row += factor(j)
                    End If
                    If sc.Lines(j) = 6 Then
                        column += factor(j)
                    End If
                Next
                ' A sum of 6 maps to 0; example "5" with {6,6,3,3}: column 4 + 2 = 6 becomes 0 and
                ' row 0 + 0 + 1 = 1, giving &H100.
                If row = 6 Then
                    row = 0
                End If
                If column = 6 Then
                    column = 0
                End If
                ' Packs the row into the high byte and the column into the low byte, the same
                ' layout as the registered values; &H100 prints as 256.
                code = (row << 8) + column
                System.Console.WriteLine("{0}: {1}", symbol, code)
            Next
        End Sub
    End Class
End Namespace
