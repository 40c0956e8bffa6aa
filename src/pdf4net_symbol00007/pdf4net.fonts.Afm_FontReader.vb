' Parses an AFM text file into a FontInfo in three passes over one StreamReader: header keys up to
' StartCharMetrics, one CharMetric per line up to EndCharMetrics, then a scan for EndFontMetrics.
' Header keys not named in the Select Case are ignored and leave the FontInfo defaults in place.
' SpaceWidth, FirstChar, LastChar and MaxAdvance are derived while the metric lines are read. A
' missing section marker or a malformed number throws, and once the file is open the reader is
' closed on every path.
Imports System.IO
Imports System.Text

Namespace pdf4net_symbol00007
	''' <summary>
	''' Reads font info from AFM (Adobe font metrics) files.
	''' </summary>
	Friend Class Afm_FontReader
		''' <summary>
		''' Reads the specified font file.
		''' </summary>
		''' <param name="fileName">File name of the font to read.</param>
		''' <returns>FontInfo object.</returns>
		''' <exception cref="System.Exception">
		''' File is empty or invalid or some other font reading error.
		''' </exception>
		Friend Shared Function Read(fileName As String) As Global.pdf4net_symbol00009.FontInfo
			If (Not fileName.ToLower().EndsWith(".afm")) Then
				Throw New Exception("The '" + fileName + "' file does not have .afm extension.")
			End If

			Dim fs As FileStream
			Dim sr As StreamReader
			Try
				fs = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
				sr = New StreamReader(fs, Encoding.ASCII)
			Catch exc As Exception
				Throw New Exception("Can not open file '" + fileName + "' for reading. Error: " + exc.Message)
			End Try

			Try
			Dim line As String = sr.ReadLine()
			If line Is Nothing Then
				Throw New Exception("The '" + fileName + "' file is empty.")
			End If

			' Only the very first line is checked for the marker, so a file with a blank or other
			' line before it is rejected.
			If (Not line.StartsWith("StartFontMetrics")) Then
				Throw New Exception("The '" + fileName + "' file is not a valid afm file because it does not starts with StartFontMetrics tag.")
			End If

			Dim info As New Global.pdf4net_symbol00009.FontInfo()
			Dim found As Boolean = False

			Do
				line = sr.ReadLine()
				If line Is Nothing Then
					Exit Do
				End If

				' The first token is the key; each case then pulls as many value tokens as that
				' key needs, for example four for FontBBox.
				Dim tag As New Global.pdf4net_symbol000021.StringTokenizer(line)
				Select Case tag.NextToken()
					Case "FontName"
						info.FontName = tag.NextToken()
					Case "FullName"
						info.FullName = tag.NextToken()
					Case "FamilyName"
						info.FamilyName = tag.NextToken()
					Case "Weight"
						info.Weight = tag.NextToken()

					Case "FontBBox"
						' Numbers are parsed with the invariant culture, so a decimal point is
						' read the same way whatever the system locale.
						info.FontBBox.LLX = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
						info.FontBBox.LLY = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
						info.FontBBox.URX = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
						info.FontBBox.URY = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)

					Case "EncodingScheme"
						info.EncodingScheme = tag.NextToken()
					Case "CharacterSet"
						info.CharacterSet = tag.NextToken()
					Case "CapHeight"
						info.CapHeight = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "XHeight"
						info.XHeight = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "Ascender"
						info.Ascender = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "Descender"
						info.Descender = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "StdHW"
						info.StdHW = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "StdVW"
						info.StdVW = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)

					Case "UnderlinePosition"
						info.UnderlinePosition = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "UnderlineThickness"
						info.UnderlineThickness = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)

					Case "ItalicAngle"
						info.ItalicAngle = Single.Parse(tag.NextToken(), Globalization.CultureInfo.InvariantCulture)
					Case "IsFixedPitch"
						info.IsFixedPitch = Boolean.Parse(tag.NextToken())

					Case "StartCharMetrics"
						found = True
				End Select
			Loop While Not found

			If Not found Then
				Throw New Exception("The StartCharMetrics section is missing in '" + fileName + "' file.")
			End If

			found = False

			' minCode starts at 999 and maxCode at 0, so a file with no encoded glyphs yields
			' FirstChar 999 and LastChar 0.
			Dim spaceWidth As Single = 0F
			Dim maxWidth As Single = 0F
			Dim minCode As Integer = 999
			Dim maxCode As Integer = 0
			Do
				line = sr.ReadLine()
				If line Is Nothing Then
					Exit Do
				End If

				If line.StartsWith("EndCharMetrics") Then
					found = True
					Exit Do
				End If

				Dim metric As New Global.pdf4net_symbol00010.CharMetric()

				' Each line is split on semicolons, and the first three fields are read in fixed
				' order as code, width and name, skipping the leading key token of each: "C 32 ;
				' WX 250 ; N space ;" gives Code 32, Width 250 and Name space.
				Dim fields As New Global.pdf4net_symbol000021.StringTokenizer(line, ";"c)
				Dim tag1 As New Global.pdf4net_symbol000021.StringTokenizer(fields.NextToken())
				tag1.NextToken()
				metric.Code = Integer.Parse(tag1.NextToken())

				tag1 = New Global.pdf4net_symbol000021.StringTokenizer(fields.NextToken())
				tag1.NextToken()
				metric.Width = Single.Parse(tag1.NextToken(), Globalization.CultureInfo.InvariantCulture)

				tag1 = New Global.pdf4net_symbol000021.StringTokenizer(fields.NextToken())
				tag1.NextToken()
				metric.Name = tag1.NextToken()

				' Code -1 marks an unencoded glyph: it is still added to CharMetrics but does not
				' affect the space width, the code range or the maximum width.
				If metric.Code <> -1 Then
					If metric.Code = 32 Then
						spaceWidth = metric.Width
					End If

					If metric.Code < minCode Then
						minCode = metric.Code
					End If

					If metric.Code > maxCode Then
						maxCode = metric.Code
					End If

					If metric.Width > maxWidth Then
						maxWidth = metric.Width
					End If
				End If

				info.CharMetrics.Add(metric)

			Loop While True

			info.SpaceWidth = spaceWidth
			info.FirstChar = minCode
			info.LastChar = maxCode
			info.MaxAdvance = maxWidth

			If Not found Then
				Throw New Exception("The EndCharMetrics section is missing in '" + fileName + "' file.")
			End If

			found = False

			' Any lines between EndCharMetrics and EndFontMetrics, such as kerning data, are
			' skipped without being parsed.
			Do
				line = sr.ReadLine()
				If line Is Nothing Then
					Exit Do
				End If

				If line.StartsWith("EndFontMetrics") Then
					found = True
					Exit Do
				End If

			Loop While True

			If Not found Then
				Throw New Exception("The EndFontMetrics section is missing in '" + fileName + "' file.")
			End If

			Return info
			Finally
				sr.Close()
			End Try
		End Function
	End Class
End Namespace
