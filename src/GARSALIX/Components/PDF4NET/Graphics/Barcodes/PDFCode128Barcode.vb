' Encodes text as a Code 128 linear barcode on top of PDFUnidimensionalBarcode. GetDataToEncode
' walks the input and picks a starting table among the A, B and C helper barcodes. It then
' switches tables where digit runs or character sets call for it, and returns the string of symbol
' characters to draw. Along the way it fills the shared barcodeSymbols map and the startSymbol and
' stopSymbol fields from the helpers' symbol tables, so later lookups find every character used.
' GetCheckSumSymbols reruns GetDataToEncode and takes a position-weighted sum modulo 103 to
' produce the single check character.
Imports System.Text
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
	''' <summary>
	''' Represents the class used to generate linear barcode with a
	''' "Code 128" symbology.
	''' </summary>
	<ComVisible(True)>
	Public Class PDFCode128Barcode
		Inherits PDFUnidimensionalBarcode
		''' <summary>
		''' Sets equal quiet zones of 10 on both sides; the other constructors chain here, so every
		''' instance gets them.
		''' </summary>
		Public Sub New()
			MyBase.leftQuietZone = 10
			MyBase.rightQuietZone = MyBase.leftQuietZone
		End Sub

		''' <summary>
		''' Chains to the default constructor first so the quiet zones are set before data and
		''' position are assigned.
		''' </summary>
		Public Sub New(data As String, left As Single, top As Single)
			Me.New()
			MyBase.Data = data
			MyBase.left = left
			MyBase.top = top
		End Sub

		''' <summary>
		''' Places the barcode at the origin (0, 0).
		''' </summary>
		Public Sub New(data As String)
			Me.New(data, 0, 0)
		End Sub

		''' <summary>
		''' Configures symbology defaults: no gap between characters, and a check character that is
		''' computed but not shown in the text.
		''' </summary>
		Protected Overrides Sub Initialize()
			' Initial stop character only; GetDataToEncode overwrites stopSymbol with a helper's
			' stop symbol on every path.
			MyBase.stopSymbol = "ÿ"c
			' Accepts every character code from 0 through 127 plus five further characters beyond
			' ASCII.
			MyBase.allowedSymbols = ChrW(0) & ChrW(1) & ChrW(2) & ChrW(3) & ChrW(4) & ChrW(5) & ChrW(6) & ChrW(7) &
				ChrW(8) & ChrW(9) & ChrW(10) & ChrW(11) & ChrW(12) & ChrW(13) & ChrW(14) & ChrW(15) &
				ChrW(16) & ChrW(17) & ChrW(18) & ChrW(19) & ChrW(20) & ChrW(21) & ChrW(22) & ChrW(23) &
				ChrW(24) & ChrW(25) & ChrW(26) & ChrW(27) & ChrW(28) & ChrW(29) & ChrW(30) & ChrW(31) &
				" !""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~" &
				ChrW(127) & "ðñòóô"
			MyBase.intercharacterGapSize = 0
			MyBase.enableCheckSum = True
			MyBase.displayCheckSum = False
		End Sub

		''' <summary>
		''' Returns a one-element array holding the check character, or Nothing when checksums are
		''' disabled. It calls GetDataToEncode first, which also sets startSymbol and adds to
		''' barcodeSymbols, so the seed and every lookup below depend on that call.
		''' </summary>
		Protected Friend Overrides Function GetCheckSumSymbols() As Char()
			If MyBase.enableCheckSum Then
				Dim encodedData As String = Me.GetDataToEncode(MyBase.data)

				Dim startSymbol As PDFCodeSymbol = DirectCast(MyBase.barcodeSymbols(MyBase.startSymbol), PDFCodeSymbol)
				' The start symbol's value seeds the sum; with empty data it is the whole sum,
				' since the loop does not run.
				Dim checkSumNo As Integer = startSymbol.Value

				Dim i As Integer = 0
				Do While i < encodedData.Length
					Dim symbol As PDFCodeSymbol = DirectCast(MyBase.barcodeSymbols(encodedData(i)), PDFCodeSymbol)
					If symbol IsNot Nothing Then
						' Each encoded character is weighted by its 1-based position, and
						' characters missing from barcodeSymbols are skipped. Example: seed 104
						' and values 17 and 18 give 104 + 17*1 + 18*2 = 157.
						checkSumNo += symbol.Value * (i + 1)
					End If
					i += 1
				Loop

				' Continuing the example, 157 Mod 103 = 54, so for non-negative sums the value
				' stays in 0..102.
				checkSumNo = checkSumNo Mod 103

				' Maps the value back to a character through this instance's own symbol set.
				Dim CheckSumSymbol As Char = Me.GetSymbolByValue(checkSumNo)
				Return New Char(0) {CheckSumSymbol}
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Converts a <see cref="System.String">String</see> to its based 128 equivalent.
		''' </summary>
		''' <param name="originalData">The original data to convert.</param>
		''' <returns>The original data, converted.</returns>
		''' <remarks>
		''' <see cref="System.String">String</see> to its based 128 equivalent.
		''' Also preloads the Code_128 symbols, and the start and stop symbols.
		''' </remarks>
		Protected Overrides Function GetDataToEncode(originalData As String) As String
			' Running checksum: seeded with start value 103, 104 or 105 for tables A, B or C, then
			' increased by each appended symbol's value times its position.
			Dim enc128Index As Integer = 0
			Dim symbolUsed As PDFCodeSymbol = Nothing

			'Determine if it is a 128A,128B or a 128C
			' Create three objects 128A, 128B, 128C
			Dim C128A As PDFCode128ABarcode = New PDFCode128ABarcode()
			' The helpers serve only for their symbol tables, allowed-character sets, start and
			' stop symbols and value lookups; a fresh set is built on each call.
			Dim C128B As PDFCode128BBarcode = New PDFCode128BBarcode()
			Dim C128C As PDFCode128CBarcode = New PDFCode128CBarcode()

			' Empty input still registers start, stop and character 0 from table A, and encodes to
			' an empty string.
			If String.IsNullOrEmpty(originalData) Then
				MyBase.startSymbol = C128A.BarcodeStartSymbol
				MyBase.barcodeSymbols(C128A.BarcodeStartSymbol) = C128A.SymbolTable(C128A.BarcodeStartSymbol)
				MyBase.stopSymbol = C128A.BarcodeStopSymbol
				MyBase.barcodeSymbols(C128A.BarcodeStopSymbol) = C128A.SymbolTable(C128A.BarcodeStopSymbol)
				MyBase.barcodeSymbols(ChrW(0)) = C128A.SymbolTable(ChrW(0))

				Return ""
			ElseIf originalData.Length = 1 Then
				'try A first
				If C128A.AllowedCharacters.IndexOf(originalData.Chars(0)) <> -1 Then
					' A single character uses table A when A allows it, otherwise table B.
					enc128Index = 103
					MyBase.startSymbol = C128A.BarcodeStartSymbol
					MyBase.barcodeSymbols(C128A.BarcodeStartSymbol) = C128A.SymbolTable(C128A.BarcodeStartSymbol)
					MyBase.stopSymbol = C128A.BarcodeStopSymbol
					MyBase.barcodeSymbols(C128A.BarcodeStopSymbol) = C128A.SymbolTable(C128A.BarcodeStopSymbol)
					MyBase.barcodeSymbols(originalData.Chars(0)) = C128A.SymbolTable(originalData.Chars(0))
					symbolUsed = DirectCast(C128A.SymbolTable(originalData.Chars(0)), PDFCodeSymbol)
					' Here the start adds nothing modulo 103: a symbol value of 40 gives 103 + 40
					' = 143, and 143 Mod 103 = 40.
					enc128Index = (enc128Index + symbolUsed.Value) Mod 103

					' The check character is only registered in barcodeSymbols; the text is
					' returned unchanged, because one character needs no table switching.
					Dim checkSumSymbol As Char = C128A.GetSymbolByValue(enc128Index)
					MyBase.barcodeSymbols(checkSumSymbol) = C128A.SymbolTable(checkSumSymbol)
					Return originalData
				Else
					' Same as the A case with start value 104; e.g. 104 + 33 = 137, and 137 Mod
					' 103 = 34.
					enc128Index = 104
					MyBase.startSymbol = C128B.BarcodeStartSymbol
					MyBase.barcodeSymbols(C128B.BarcodeStartSymbol) = C128B.SymbolTable(C128B.BarcodeStartSymbol)
					MyBase.stopSymbol = C128B.BarcodeStopSymbol
					MyBase.barcodeSymbols(C128B.BarcodeStopSymbol) = C128B.SymbolTable(C128B.BarcodeStopSymbol)

					MyBase.barcodeSymbols(originalData.Chars(0)) = C128B.SymbolTable(originalData.Chars(0))
					symbolUsed = DirectCast(C128B.SymbolTable(originalData.Chars(0)), PDFCodeSymbol)
					enc128Index = (enc128Index + symbolUsed.Value) Mod 103

					Dim checkSumSymbol As Char = C128B.GetSymbolByValue(enc128Index)
					MyBase.barcodeSymbols(checkSumSymbol) = C128B.SymbolTable(checkSumSymbol)

					Return originalData
				End If
			End If

			' From here the input has at least two characters, so Chars(1) is valid.
			Dim tableUsed As String = ""

			Dim i As Integer = 0
			Dim resultEncoded As New StringBuilder()
			' usedIdx is the 1-based position weight of the next appended symbol, counting switch
			' markers as well as data characters.
			Dim usedIdx As Integer = 1

			' Check if there we can use C.
			If Char.IsDigit(originalData.Chars(0)) AndAlso Char.IsDigit(originalData.Chars(1)) Then
				tableUsed = "C"
				enc128Index = 105
				MyBase.startSymbol = C128C.BarcodeStartSymbol
				MyBase.barcodeSymbols(C128C.BarcodeStartSymbol) = C128C.SymbolTable(C128C.BarcodeStartSymbol)
				' Two ASCII digits become one character whose code is their two-digit value: "42"
				' gives (52-48)*10 + (50-48) = 42, i.e. ChrW(42), looked up in table C.
				Dim newChar As Char = ChrW((AscW(originalData.Chars(0)) - 48) * 10 + (AscW(originalData.Chars(1)) - 48))
				MyBase.barcodeSymbols(newChar) = C128C.SymbolTable(newChar)
				resultEncoded.Append(newChar)
				i = i + 2
				symbolUsed = DirectCast(C128C.SymbolTable(newChar), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1
				'check if we should try first if the string is B
			ElseIf (C128B.AllowedCharacters.IndexOf(originalData.Chars(0)) <> -1) AndAlso (C128B.AllowedCharacters.IndexOf(originalData.Chars(1)) <> -1) Then
				tableUsed = "B"
				enc128Index = 104
				'try first char B
				MyBase.startSymbol = C128B.BarcodeStartSymbol
				MyBase.barcodeSymbols(C128B.BarcodeStartSymbol) = C128B.SymbolTable(C128B.BarcodeStartSymbol)
				MyBase.barcodeSymbols(originalData.Chars(0)) = C128B.SymbolTable(originalData.Chars(0))
				resultEncoded.Append(originalData.Chars(0))
				MyBase.barcodeSymbols(originalData.Chars(1)) = C128B.SymbolTable(originalData.Chars(1))
				resultEncoded.Append(originalData.Chars(1))
				' Both leading characters are consumed and weighted 1 and 2.
				i = i + 2
				symbolUsed = DirectCast(C128B.SymbolTable(originalData.Chars(0)), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1
				symbolUsed = DirectCast(C128B.SymbolTable(originalData.Chars(1)), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1
			ElseIf (C128A.AllowedCharacters.IndexOf(originalData.Chars(0)) <> -1) AndAlso (C128A.AllowedCharacters.IndexOf(originalData.Chars(1)) <> -1) Then
				'check first char A
				tableUsed = "A"
				enc128Index = 103
				MyBase.startSymbol = C128A.BarcodeStartSymbol
				MyBase.barcodeSymbols(C128A.BarcodeStartSymbol) = C128A.SymbolTable(C128A.BarcodeStartSymbol)
				MyBase.barcodeSymbols(originalData.Chars(0)) = C128A.SymbolTable(originalData.Chars(0))
				MyBase.barcodeSymbols(originalData.Chars(1)) = C128A.SymbolTable(originalData.Chars(1))
				resultEncoded.Append(originalData.Chars(0))
				resultEncoded.Append(originalData.Chars(1))
				i = i + 2
				symbolUsed = DirectCast(C128A.SymbolTable(originalData.Chars(0)), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1
				symbolUsed = DirectCast(C128A.SymbolTable(originalData.Chars(1)), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1
			ElseIf C128B.AllowedCharacters.IndexOf(originalData.Chars(0)) <> -1 Then
				tableUsed = "B"
				enc128Index = 104
				MyBase.startSymbol = C128B.BarcodeStartSymbol
				MyBase.barcodeSymbols(C128B.BarcodeStartSymbol) = C128B.SymbolTable(C128B.BarcodeStartSymbol)
				MyBase.barcodeSymbols(originalData.Chars(0)) = C128B.SymbolTable(originalData.Chars(0))
				resultEncoded.Append(originalData.Chars(0))
				' Only the first character is consumed; the loop handles the second in whichever
				' table is current.
				i += 1
				symbolUsed = DirectCast(C128B.SymbolTable(originalData.Chars(0)), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1
			Else
				tableUsed = "A"
				enc128Index = 103
				MyBase.startSymbol = C128A.BarcodeStartSymbol
				MyBase.barcodeSymbols(C128A.BarcodeStartSymbol) = C128A.SymbolTable(C128A.BarcodeStartSymbol)
				MyBase.barcodeSymbols(originalData.Chars(0)) = C128A.SymbolTable(originalData.Chars(0))
				resultEncoded.Append(originalData.Chars(0))
				i += 1
				symbolUsed = DirectCast(C128A.SymbolTable(originalData.Chars(0)), PDFCodeSymbol)
				enc128Index += (symbolUsed.Value * usedIdx)
				usedIdx = usedIdx + 1

			End If


			' Each pass runs the A, B and C blocks in that order. A switch to a later table is
			' acted on in the same pass; a switch back to an earlier table waits for the next
			' pass.
			Do While i < originalData.Length
				If tableUsed.Equals("A") Then
					Dim numeric As Integer = 0
					' Counts consecutive digits starting at i.
					Do While i + numeric < originalData.Length
						If Not Char.IsDigit(originalData.Chars(i + numeric)) Then
							Exit Do
						End If
						numeric += 1
					Loop

					' Four or more digits switch to table C through the &HFC marker from A's
					' table. i is not advanced, so the C block below then consumes the digit pairs
					' in this same pass.
					If numeric >= 4 Then
						tableUsed = "C"
						resultEncoded.Append(ChrW(&HFC))
						MyBase.barcodeSymbols(ChrW(&HFC)) = C128A.SymbolTable(ChrW(&HFC))
						symbolUsed = DirectCast(C128A.SymbolTable(ChrW(&HFC)), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					ElseIf C128A.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1 Then
						resultEncoded.Append(originalData.Chars(i))
						MyBase.barcodeSymbols(originalData.Chars(i)) = C128A.SymbolTable(originalData.Chars(i))
						symbolUsed = DirectCast(C128A.SymbolTable(originalData.Chars(i)), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
						i += 1
					ElseIf C128B.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1 Then
						'to B
						If i + 1 < originalData.Length AndAlso C128B.AllowedCharacters.IndexOf(originalData.Chars(i + 1)) <> -1 Then
							tableUsed = "B"
							resultEncoded.Append(PDFCode128CBarcode.CodeBSymbol)
							MyBase.barcodeSymbols(PDFCode128CBarcode.CodeBSymbol) = C128A.SymbolTable(PDFCode128CBarcode.CodeBSymbol)
							symbolUsed = DirectCast(C128A.SymbolTable(PDFCode128CBarcode.CodeBSymbol), PDFCodeSymbol)
							enc128Index += (symbolUsed.Value * usedIdx)
							usedIdx += 1
						Else
							' A lone B character becomes the &HF4 marker from A's table followed
							' by that character from B's table, staying in table A; each takes one
							' weight position.
							resultEncoded.Append(ChrW(&HF4))
							MyBase.barcodeSymbols(ChrW(&HF4)) = C128A.SymbolTable(ChrW(&HF4))
							resultEncoded.Append(originalData.Chars(i))
							MyBase.barcodeSymbols(originalData.Chars(i)) = C128B.SymbolTable(originalData.Chars(i))
							symbolUsed = DirectCast(C128A.SymbolTable(ChrW(&HF4)), PDFCodeSymbol)
							enc128Index += (symbolUsed.Value * usedIdx)
							usedIdx += 1
							symbolUsed = DirectCast(C128B.SymbolTable(originalData.Chars(i)), PDFCodeSymbol)
							enc128Index += (symbolUsed.Value * usedIdx)
							usedIdx += 1
							i += 1


						End If

					End If
				End If

				' Mirrors the A block with the roles of A and B exchanged; a switch to A here is
				' handled on the next pass.
				If tableUsed.Equals("B") Then
					Dim numeric As Integer = 0
					Do While i + numeric < originalData.Length
						If Not Char.IsDigit(originalData.Chars(i + numeric)) Then
							Exit Do
						End If
						numeric += 1
					Loop

					' Example: remaining text "12345" gives numeric = 5, so table C is entered.
					If numeric >= 4 Then
						tableUsed = "C"
						resultEncoded.Append(ChrW(&HFC))
						MyBase.barcodeSymbols(ChrW(&HFC)) = C128B.SymbolTable(ChrW(&HFC))
						symbolUsed = DirectCast(C128B.SymbolTable(ChrW(&HFC)), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					ElseIf C128B.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1 Then
						resultEncoded.Append(originalData.Chars(i))
						MyBase.barcodeSymbols(originalData.Chars(i)) = C128B.SymbolTable(originalData.Chars(i))
						symbolUsed = DirectCast(C128B.SymbolTable(originalData.Chars(i)), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
						i += 1

					ElseIf C128A.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1 Then
						'to A
						If (i + 1 < originalData.Length AndAlso C128A.AllowedCharacters.IndexOf(originalData.Chars(i + 1)) <> -1) Then
							tableUsed = "A"
							resultEncoded.Append(PDFCode128CBarcode.CodeASymbol)

							MyBase.barcodeSymbols(PDFCode128CBarcode.CodeASymbol) = C128B.SymbolTable(PDFCode128CBarcode.CodeASymbol)
							symbolUsed = DirectCast(C128B.SymbolTable(PDFCode128CBarcode.CodeASymbol), PDFCodeSymbol)
							enc128Index += (symbolUsed.Value * usedIdx)
							usedIdx += 1
						Else
							' A single A character inside B becomes the &HF4 marker from B's
							' table, then that character from A's table.
							resultEncoded.Append(ChrW(&HF4))
							MyBase.barcodeSymbols(ChrW(&HF4)) = C128B.SymbolTable(ChrW(&HF4))
							resultEncoded.Append(originalData.Chars(i))
							MyBase.barcodeSymbols(originalData.Chars(i)) = C128A.SymbolTable(originalData.Chars(i))
							symbolUsed = DirectCast(C128B.SymbolTable(ChrW(&HF4)), PDFCodeSymbol)
							enc128Index += (symbolUsed.Value * usedIdx)
							usedIdx += 1
							symbolUsed = DirectCast(C128A.SymbolTable(originalData.Chars(i)), PDFCodeSymbol)
							enc128Index += (symbolUsed.Value * usedIdx)
							usedIdx += 1
							i += 1
						End If
					End If



				End If
				' In table C a digit pair is packed as at the start. Otherwise the encoder leaves
				' C for B or A by appending a switch symbol from C's table, without consuming
				' input.
				If tableUsed.Equals("C") Then
					If (i + 1 < originalData.Length) AndAlso Char.IsDigit(originalData.Chars(i)) AndAlso Char.IsDigit(originalData.Chars(i + 1)) Then
						' E.g. the digits '0' and '7' give ChrW(7).
						Dim newChar As Char = ChrW((AscW(originalData.Chars(i)) - 48) * 10 + (AscW(originalData.Chars(i + 1)) - 48))
						MyBase.barcodeSymbols(newChar) = C128C.SymbolTable(newChar)
						resultEncoded.Append(newChar)
						i = i + 2
						symbolUsed = DirectCast(C128C.SymbolTable(newChar), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					ElseIf (i + 1 < originalData.Length) AndAlso (C128B.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1) AndAlso (C128B.AllowedCharacters.IndexOf(originalData.Chars(i + 1)) <> -1) Then
						tableUsed = "B"
						resultEncoded.Append(PDFCode128CBarcode.CodeBSymbol)
						MyBase.barcodeSymbols(PDFCode128CBarcode.CodeBSymbol) = C128C.SymbolTable(PDFCode128CBarcode.CodeBSymbol)
						symbolUsed = DirectCast(C128C.SymbolTable(PDFCode128CBarcode.CodeBSymbol), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					ElseIf (i + 1 < originalData.Length) AndAlso (C128A.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1) AndAlso (C128A.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1) Then
						tableUsed = "A"
						resultEncoded.Append(PDFCode128CBarcode.CodeASymbol)
						MyBase.barcodeSymbols(PDFCode128CBarcode.CodeASymbol) = C128C.SymbolTable(PDFCode128CBarcode.CodeASymbol)
						symbolUsed = DirectCast(C128C.SymbolTable(PDFCode128CBarcode.CodeASymbol), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					ElseIf C128B.AllowedCharacters.IndexOf(originalData.Chars(i)) <> -1 Then
						tableUsed = "B"
						resultEncoded.Append(PDFCode128CBarcode.CodeBSymbol)
						MyBase.barcodeSymbols(PDFCode128CBarcode.CodeBSymbol) = C128C.SymbolTable(PDFCode128CBarcode.CodeBSymbol)
						symbolUsed = DirectCast(C128C.SymbolTable(PDFCode128CBarcode.CodeBSymbol), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					Else
						' Anything else falls back to table A.
						tableUsed = "A"
						resultEncoded.Append(PDFCode128CBarcode.CodeASymbol)
						MyBase.barcodeSymbols(PDFCode128CBarcode.CodeASymbol) = C128C.SymbolTable(PDFCode128CBarcode.CodeASymbol)
						symbolUsed = DirectCast(C128C.SymbolTable(PDFCode128CBarcode.CodeASymbol), PDFCodeSymbol)
						enc128Index += (symbolUsed.Value * usedIdx)
						usedIdx += 1
					End If

				End If


			Loop

			' Wraps the weighted total into 0..102 for the check character.
			enc128Index = enc128Index Mod 103

			' The check character and stop symbol come from A's table here, whatever table the
			' data ended in.
			Dim dataCheckSumSymbol As Char = C128A.GetSymbolByValue(enc128Index)

			MyBase.barcodeSymbols(dataCheckSumSymbol) = C128A.SymbolTable(dataCheckSumSymbol)
			MyBase.stopSymbol = C128A.BarcodeStopSymbol
			MyBase.barcodeSymbols(C128A.BarcodeStopSymbol) = C128A.SymbolTable(C128A.BarcodeStopSymbol)


			' Returns only data characters and switch markers; start and stop are held in
			' startSymbol and stopSymbol, and the check character comes from GetCheckSumSymbols.
			Return resultEncoded.ToString()
		End Function

	End Class
End Namespace
