Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region "PDFCode39Barcode"
    ''' <summary>
    ''' Represents a Code 39 Barcode
    ''' </summary>
    ''' <remarks>
    ''' Each character is five bars and four spaces, three of the nine elements wide; a narrow
    ''' space separates the characters, and "*" starts and stops the barcode.
    ''' </remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFCode39Barcode
        Inherits PDFUnidimensionalBarcode

        ''' <summary>
        ''' Fills the table that the base class draws from, keyed by character. Each entry holds its
        ''' check value and its nine element widths, bar first. A changed pattern changes the
        ''' printed bars. A changed value changes the check character.
        ''' </summary>
        Protected Overrides Sub Initialize()
            ' Start and stop use the same character, so the one "*" entry at the end of the table
            ' serves both ends of the barcode.
            startSymbol = "*"c
            stopSymbol = "*"c
            ' The data characters are upper case letters, digits and seven punctuation marks, 43
            ' in all. "*" is left out because it only marks the ends. Each character's position
            ' here equals its value below: "A" sits at index 10 and has value 10, and "%" sits at
            ' index 42 and has value 42.
            allowedSymbols = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"

            ' Wide elements are 3 modules, narrow ones 1. The values are those of the modulo 43
            ' check character.
            barcodeSymbols("0"c) = New SymbolLine("0"c, 0, New Byte() {1, 1, 1, 3, 3, 1, 3, 1, 1})
            ' GetWidth adds up the element widths and multiplies by the module size. Three wide
            ' elements of 3 and six narrow ones of 1 make 15 modules. With a module of 0.5,
            ' GetWidth returns 7.5.
            barcodeSymbols("1"c) = New SymbolLine("1"c, 1, New Byte() {3, 1, 1, 3, 1, 1, 1, 1, 3})
            barcodeSymbols("2"c) = New SymbolLine("2"c, 2, New Byte() {1, 1, 3, 3, 1, 1, 1, 1, 3})
            barcodeSymbols("3"c) = New SymbolLine("3"c, 3, New Byte() {3, 1, 3, 3, 1, 1, 1, 1, 1})
            barcodeSymbols("4"c) = New SymbolLine("4"c, 4, New Byte() {1, 1, 1, 3, 3, 1, 1, 1, 3})
            barcodeSymbols("5"c) = New SymbolLine("5"c, 5, New Byte() {3, 1, 1, 3, 3, 1, 1, 1, 1})
            barcodeSymbols("6"c) = New SymbolLine("6"c, 6, New Byte() {1, 1, 3, 3, 3, 1, 1, 1, 1})
            barcodeSymbols("7"c) = New SymbolLine("7"c, 7, New Byte() {1, 1, 1, 3, 1, 1, 3, 1, 3})
            barcodeSymbols("8"c) = New SymbolLine("8"c, 8, New Byte() {3, 1, 1, 3, 1, 1, 3, 1, 1})
            barcodeSymbols("9"c) = New SymbolLine("9"c, 9, New Byte() {1, 1, 3, 3, 1, 1, 3, 1, 1})
            ' Letters follow the digits in value order, from 10 to 35. A modulo 43 sum maps back
            ' to a character by this order: "A" and "B" give 10 + 11 = 21, which is "L".
            barcodeSymbols("A"c) = New SymbolLine("A"c, 10, New Byte() {3, 1, 1, 1, 1, 3, 1, 1, 3})
            barcodeSymbols("B"c) = New SymbolLine("B"c, 11, New Byte() {1, 1, 3, 1, 1, 3, 1, 1, 3})
            barcodeSymbols("C"c) = New SymbolLine("C"c, 12, New Byte() {3, 1, 3, 1, 1, 3, 1, 1, 1})
            barcodeSymbols("D"c) = New SymbolLine("D"c, 13, New Byte() {1, 1, 1, 1, 3, 3, 1, 1, 3})
            barcodeSymbols("E"c) = New SymbolLine("E"c, 14, New Byte() {3, 1, 1, 1, 3, 3, 1, 1, 1})
            barcodeSymbols("F"c) = New SymbolLine("F"c, 15, New Byte() {1, 1, 3, 1, 3, 3, 1, 1, 1})
            barcodeSymbols("G"c) = New SymbolLine("G"c, 16, New Byte() {1, 1, 1, 1, 1, 3, 3, 1, 3})
            barcodeSymbols("H"c) = New SymbolLine("H"c, 17, New Byte() {3, 1, 1, 1, 1, 3, 3, 1, 1})
            barcodeSymbols("I"c) = New SymbolLine("I"c, 18, New Byte() {1, 1, 3, 1, 1, 3, 3, 1, 1})
            barcodeSymbols("J"c) = New SymbolLine("J"c, 19, New Byte() {1, 1, 1, 1, 3, 3, 3, 1, 1})
            barcodeSymbols("K"c) = New SymbolLine("K"c, 20, New Byte() {3, 1, 1, 1, 1, 1, 1, 3, 3})
            barcodeSymbols("L"c) = New SymbolLine("L"c, 21, New Byte() {1, 1, 3, 1, 1, 1, 1, 3, 3})
            barcodeSymbols("M"c) = New SymbolLine("M"c, 22, New Byte() {3, 1, 3, 1, 1, 1, 1, 3, 1})
            barcodeSymbols("N"c) = New SymbolLine("N"c, 23, New Byte() {1, 1, 1, 1, 3, 1, 1, 3, 3})
            barcodeSymbols("O"c) = New SymbolLine("O"c, 24, New Byte() {3, 1, 1, 1, 3, 1, 1, 3, 1})
            barcodeSymbols("P"c) = New SymbolLine("P"c, 25, New Byte() {1, 1, 3, 1, 3, 1, 1, 3, 1})
            barcodeSymbols("Q"c) = New SymbolLine("Q"c, 26, New Byte() {1, 1, 1, 1, 1, 1, 3, 3, 3})
            barcodeSymbols("R"c) = New SymbolLine("R"c, 27, New Byte() {3, 1, 1, 1, 1, 1, 3, 3, 1})
            barcodeSymbols("S"c) = New SymbolLine("S"c, 28, New Byte() {1, 1, 3, 1, 1, 1, 3, 3, 1})
            barcodeSymbols("T"c) = New SymbolLine("T"c, 29, New Byte() {1, 1, 1, 1, 3, 1, 3, 3, 1})
            barcodeSymbols("U"c) = New SymbolLine("U"c, 30, New Byte() {3, 3, 1, 1, 1, 1, 1, 1, 3})
            barcodeSymbols("V"c) = New SymbolLine("V"c, 31, New Byte() {1, 3, 3, 1, 1, 1, 1, 1, 3})
            barcodeSymbols("W"c) = New SymbolLine("W"c, 32, New Byte() {3, 3, 3, 1, 1, 1, 1, 1, 1})
            barcodeSymbols("X"c) = New SymbolLine("X"c, 33, New Byte() {1, 3, 1, 1, 3, 1, 1, 1, 3})
            barcodeSymbols("Y"c) = New SymbolLine("Y"c, 34, New Byte() {3, 3, 1, 1, 3, 1, 1, 1, 1})
            barcodeSymbols("Z"c) = New SymbolLine("Z"c, 35, New Byte() {1, 3, 3, 1, 3, 1, 1, 1, 1})
            ' The punctuation takes values 36 to 42, in the same order as the tail of
            ' allowedSymbols. Adding a character would need value 43 and would break the modulo 43
            ' range.
            barcodeSymbols("-"c) = New SymbolLine("-"c, 36, New Byte() {1, 3, 1, 1, 1, 1, 3, 1, 3})
            barcodeSymbols("."c) = New SymbolLine("."c, 37, New Byte() {3, 3, 1, 1, 1, 1, 3, 1, 1})
            barcodeSymbols(" "c) = New SymbolLine(" "c, 38, New Byte() {1, 3, 3, 1, 1, 1, 3, 1, 1})
            barcodeSymbols("$"c) = New SymbolLine("$"c, 39, New Byte() {1, 3, 1, 3, 1, 3, 1, 1, 1})
            barcodeSymbols("/"c) = New SymbolLine("/"c, 40, New Byte() {1, 3, 1, 3, 1, 1, 1, 3, 1})
            barcodeSymbols("+"c) = New SymbolLine("+"c, 41, New Byte() {1, 3, 1, 1, 1, 3, 1, 3, 1})
            barcodeSymbols("%"c) = New SymbolLine("%"c, 42, New Byte() {1, 1, 1, 3, 1, 3, 1, 3, 1})
            ' The delimiter's value 0 is the same as that of "0". Entries are looked up by
            ' character, so the two stay apart in the table.
            barcodeSymbols("*"c) = New SymbolLine("*"c, 0, New Byte() {1, 3, 1, 1, 3, 1, 3, 1, 1})
        End Sub

    End Class
#End Region

End Namespace
