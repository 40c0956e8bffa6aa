Imports System.Globalization
Imports System.Text.RegularExpressions
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics.Barcodes

''' <summary>
''' Part E: barcodes drawn on a page, their bars read back from the page's content stream.
''' </summary>
Public Class PartETests

    ''' <summary>
    ''' Draws the barcodes on a new page, 100 points apart, saves the document uncompressed and
    ''' returns it as Latin-1 text.
    ''' </summary>
    Private Shared Function DrawAndSave(ByVal Barcodes As PDFBarcode()) As String
        Dim myDocument As New PDFDocument()
        myDocument.UseCompression = False
        Dim myPage As New PDFPage()
        myDocument.Pages.Add(myPage)
        Dim myTop As Single = 50
        For Each myBarcode As PDFBarcode In Barcodes
            myPage.Canvas.DrawBarcode(myBarcode, 50, myTop)
            myTop += 100
        Next
        Dim myFile As String
        Using myStream As New MemoryStream()
            myDocument.SaveToStream(myStream)
            myFile = Text.Encoding.GetEncoding(28591).GetString(myStream.ToArray())
        End Using
        Return myFile
    End Function

    ''' <summary>
    ''' Draws the barcodes and returns, for each, the widths of its black bars and of the spaces
    ''' between them in modules, as one digit string ("2112..."); the bars are told apart by
    ''' their top.
    ''' </summary>
    Private Shared Function DrawAndReadBars(ByVal ParamArray Barcodes As PDFBarcode()) As String()
        Dim myFile As String = DrawAndSave(Barcodes)
        ' Bars are filled black rectangles: "0 0 0 rg" then "x y w h re" and "f".
        Dim myBars As New Dictionary(Of Double, List(Of Double()))
        Dim myBlack As Boolean = False
        Dim myNumber As String = "(-?[\d.]+)"
        For Each myLine As String In myFile.Split(ControlChars.Lf)
            Dim myColor As Match = Regex.Match(myLine, "^" & myNumber & " " & myNumber & " " & myNumber & " rg$")
            If myColor.Success Then
                myBlack = Enumerable.Range(1, 3).All(Function(i) Double.Parse(myColor.Groups(i).Value, CultureInfo.InvariantCulture) = 0)
            End If
            Dim myRectangle As Match = Regex.Match(myLine, "^" & myNumber & " " & myNumber & " " & myNumber & " " & myNumber & " re$")
            If myRectangle.Success AndAlso myBlack Then
                Dim myValues As Double() = Enumerable.Range(1, 4).Select(Function(i) Double.Parse(myRectangle.Groups(i).Value, CultureInfo.InvariantCulture)).ToArray()
                ' The page's content starts with "1 0 0 1 0 h cm", so y runs downwards from 0.
                Dim myBarTop As Double = -Math.Round(myValues(1) + myValues(3))
                If Not myBars.ContainsKey(myBarTop) Then myBars(myBarTop) = New List(Of Double())
                myBars(myBarTop).Add(myValues)
            End If
        Next
        ' The tallest bars of each barcode share one top; the EAN guard bars reach lowest.
        Dim myResult As New List(Of String)
        For Each myBarcode As PDFBarcode In Barcodes
            Dim myModule As Double = myBarcode.XDimension
            Dim myRows As List(Of Double()) = myBars.Where(Function(r) Math.Abs(r.Key - myBarcode.Top) < 15).SelectMany(Function(r) r.Value).OrderBy(Function(v) v(0)).ToList()
            Dim myWidths As New Text.StringBuilder()
            For i As Integer = 0 To myRows.Count - 1
                If i > 0 Then myWidths.Append(Math.Round((myRows(i)(0) - myRows(i - 1)(0) - myRows(i - 1)(2)) / myModule))
                myWidths.Append(Math.Round(myRows(i)(2) / myModule))
            Next
            myResult.Add(myWidths.ToString())
        Next
        Return myResult.ToArray()
    End Function

    <Fact>
    Public Sub Code128AndEan13BarsOnASavedPageAreThoseOfTheStandardsTables()
        Dim myBars As String() = DrawAndReadBars(New PDFCode128Barcode("ABC123456"), New PDFEAN13Barcode("590123412345"),
                                                 New PDFEAN13Barcode("590123412345") With {.Supplement = "12"})
        ' Start B, "A", "B", "C", Code C, "12", "34", "56", check symbol 23, stop.
        Assert.Equal("211214" & "111323" & "131123" & "131321" & "113141" & "112232" & "131123" & "331121" & "312131" & "2331112", myBars(0))
        ' Guard, 9 A, 0 B, 1 B, 2 A, 3 A, 4 B (parity of the first digit 5), centre guard, 1 2 3 4 5
        ' and the check digit 7 in set C, guard.
        Assert.Equal("111" & "3112" & "1123" & "1222" & "2122" & "1411" & "2311" & "11111" & "2221" & "2122" & "1411" & "1132" & "1231" & "1312" & "111", myBars(1))
        ' A supplement "12" (12 Mod 4 = 0: both digits in set A) follows: guard, 1, separator, 2.
        Assert.StartsWith(myBars(1), myBars(2))
        Assert.EndsWith("112" & "2221" & "11" & "2122", myBars(2))
    End Sub

    <Theory>
    <InlineData("a", "211214" & "121124" & "121421" & "2331112")>
    <InlineData("1", "211412" & "123221" & "123221" & "2331112")>
    <InlineData("xy1234", "211214" & "421211" & "212141" & "113141" & "112232" & "131123" & "221411" & "2331112")>
    Public Sub Code128PicksItsSubsetAndCheckSymbolFromTheData(ByVal Data As String, ByVal Expected As String)
        ' "a" takes subset B, "1" subset A; the check symbol is (start + value) Mod 103. In
        ' "xy1234" four digits switch to subset C: (104 + 88 + 89 * 2 + 99 * 3 + 12 * 4 + 34 * 5)
        ' Mod 103 = 61.
        Assert.Equal(Expected, DrawAndReadBars(New PDFCode128Barcode(Data))(0))
    End Sub

    <Fact>
    Public Sub Code128CEncodesFnc1AndPadsEachOddDigitRun()
        ' FNC1 (ChrW(&HF0)) is its own symbol between the digit pairs; "345" becomes "0345". Check:
        ' (105 + 102 + 12 * 2 + 102 * 3 + 3 * 4 + 45 * 5) Mod 103 = 53.
        Dim myBars As String() = DrawAndReadBars(New PDFCode128CBarcode(ChrW(&HF0) & "12" & ChrW(&HF0) & "345"))
        Assert.Equal("211232" & "411131" & "112232" & "411131" & "121223" & "113123" & "213131" & "2331112", myBars(0))
    End Sub

    <Theory>
    <InlineData("AB123", 110)>
    <InlineData("AB123456", 121)>
    Public Sub Code128SwitchesToSubsetCOnlyForFourDigitsOrMore(ByVal Data As String, ByVal Modules As Integer)
        ' 11 modules a symbol, 13 for the stop and 10 for each quiet zone: "AB123" is start, five
        ' characters and the check symbol; "AB123456" is start, A, B, Code C, 12, 34, 56 and the
        ' check.
        Dim myBarcode As New PDFCode128Barcode(Data)
        Assert.Equal(Modules * myBarcode.XDimension, myBarcode.Width, 3)
    End Sub

    <Theory>
    <InlineData(BarcodeTextLocation.Below)>
    <InlineData(BarcodeTextLocation.Above)>
    Public Sub Code128TextStandsBelowOrAboveItsBars(ByVal Location As BarcodeTextLocation)
        Dim myBarcode As New PDFCode128Barcode("ABC123456")
        myBarcode.DataDisplayLocation = Location
        Dim myFile As String = DrawAndSave(New PDFBarcode() {myBarcode})
        ' Depths below the page's top: the text's baseline, and the bars' top and bottom.
        Dim myText As Match = Regex.Match(myFile, "1 0 0 1 [-\d.]+ ([-\d.]+) Tm\n[-\d.]+ ([-\d.]+) Td\n<414243313233343536> Tj")
        Assert.True(myText.Success)
        Dim myBaseline As Double = -(Double.Parse(myText.Groups(1).Value, CultureInfo.InvariantCulture) + Double.Parse(myText.Groups(2).Value, CultureInfo.InvariantCulture))
        Dim myBar As Match = Regex.Match(myFile, "0 0 0 rg\n[-\d.]+ ([-\d.]+) [-\d.]+ ([-\d.]+) re\nf")
        Dim myBarBottom As Double = -Double.Parse(myBar.Groups(1).Value, CultureInfo.InvariantCulture)
        Dim myBarTop As Double = myBarBottom - Double.Parse(myBar.Groups(2).Value, CultureInfo.InvariantCulture)
        If Location = BarcodeTextLocation.Below Then
            Assert.InRange(myBaseline, myBarBottom + 1, myBarBottom + myBarcode.Font.Size + 1)
        Else
            Assert.InRange(myBaseline, myBarTop - myBarcode.Font.Size, myBarTop)
        End If
    End Sub

    <Fact>
    Public Sub BarcodesRefuseDataTheirSymbologyCannotEncode()
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New PDFEAN13Barcode("59012341234"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New PDFEAN13Barcode("59012341234A"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New PDFCode128Barcode("Grüße"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New PDFCode39Barcode() With {.Data = "abc"})
    End Sub

End Class
