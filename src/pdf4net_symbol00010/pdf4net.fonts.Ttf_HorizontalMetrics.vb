' Builds a FontInfo from a Windows PFM file. Read first parses the fixed header from the start of
' the file, then seeks to the offsets it gives to read the extended metrics, the font name and the
' width table, so the header must be read before any other table. The header and extended metrics
' supply ascent, descent, heights, slant and the code range. The widths become one CharMetric per
' code.
Imports System.IO
Imports System.Text

Namespace pdf4net_symbol00010

	''' <summary>
	''' Reads font info from a printer font metrics (PFM) file.
	''' </summary>
	Friend Class Pfm_FontReader
		''' <summary>
		''' This is the path given to the constructor; it is used to open the file and also as the
		''' source of a fallback font name.
		''' </summary>
		Protected fontFileName As String

		Friend Sub New(fileName As String)
			Me.fontFileName = fileName
		End Sub

		Friend Function Read() As Global.pdf4net_symbol00009.FontInfo
			Dim fs As FileStream
			Dim reader As BinaryReader
			Try
				fs = New FileStream(fontFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
				reader = New BinaryReader(fs, Encoding.ASCII)
			Catch exc As Exception
				Throw New Exception("Can not open file '" + fontFileName + "' for reading. Error: " + exc.Message)
			End Try

			Dim header As Global.pdf4net_symbol00008.Pfm_Header = ReadHeader(reader)

			' read data
			Dim extMetrics As Global.pdf4net_symbol00010.PfmExtendedMetrics = ReadExtMetrics(reader, CLng(header.ExtMetricsOffset))
			Dim fontName As String = ReadFontName(reader, CLng(header.DriverInfo))
			' An empty name falls back to the file name without its folder or extension:
			' C:\fonts\abc.pfm gives abc.
			If fontName = "" Then
				Dim i As Integer = fontFileName.LastIndexOf("\")
				i = (If(i = -1, 0, i + 1))
				Dim j As Integer = fontFileName.LastIndexOf(".")
				j = (If(j = -1, fontFileName.Length, j))
				fontName = fontFileName.Substring(i, j - i)
			End If

			Dim widths As Integer() = ReadWidths(reader, CLng(header.ExtentTable), header.FirstChar, header.LastChar)

			' close file
			fs.Close()

			' creating font-info
			Dim fi As New Global.pdf4net_symbol00009.FontInfo()
			fi.FontName = fontName
			' The low bit of PitchAndFamily is set for a variable-pitch font. Either a clear bit or
			' equal average and maximum widths alone marks the font as fixed pitch.
			fi.IsFixedPitch = (header.PitchAndFamily And 1) = 0 OrElse header.AvgWidth = header.MaxWidth

			fi.Ascender = CSng(header.Ascent)
			fi.CapHeight = CSng(extMetrics.CapHeight)

			fi.Descender = CSng(extMetrics.LowerCaseDescent)
			' This reads IsFixedPitch, which is set above, so these two assignments must stay in
			' this order.
			fi.FontBBox.LLX = If(fi.IsFixedPitch, -20, -100)
			' The box is padded from the metrics: descent 210, Ascent 718 and MaxWidth 1000 give
			' LLY -215, URY 723 and URX 1010.
			fi.FontBBox.LLY = -(extMetrics.LowerCaseDescent + 5)
			fi.FontBBox.URX = header.MaxWidth + 10
			fi.FontBBox.URY = header.Ascent + 5
			' Slant is stored in tenths of a degree, so -120 becomes an ItalicAngle of -12.
			fi.ItalicAngle = extMetrics.Slant / 10.0F
			fi.StdVW = 80.0F
			fi.XHeight = CSng(extMetrics.XHeight)
			fi.FirstChar = CInt(header.FirstChar)
			fi.LastChar = CInt(header.LastChar)

			Dim spaceWidth As Single = 0
			' Widths are indexed from FirstChar, so with FirstChar 32 the width of code 65 sits at
			' index 33.
			For charCode As Integer = header.FirstChar To header.LastChar
				Dim metric As New Global.pdf4net_symbol00010.CharMetric()
				metric.Code = charCode
				metric.Width = widths(charCode - header.FirstChar)
				fi.CharMetrics.Add(metric)
				If charCode = &H20 Then
					spaceWidth = metric.Width
				End If
			Next
			fi.SpaceWidth = spaceWidth

			' returning result 
			Return fi
		End Function

#Region "Tables parsing"

		''' <summary>
		''' Every field is read in file order with no seek, so this relies on the stream still being
		''' at the start of the file.
		''' </summary>
		Private Function ReadHeader(reader As BinaryReader) As Global.pdf4net_symbol00008.Pfm_Header
			Dim h As New Global.pdf4net_symbol00008.Pfm_Header()
			h.Version = reader.ReadUInt16()
			h.Size = reader.ReadUInt32()
			h.Copyright = reader.ReadBytes(60)
			h.FontType = reader.ReadUInt16()
			h.Points = reader.ReadUInt16()
			h.VertRes = reader.ReadUInt16()
			h.HorizRes = reader.ReadUInt16()
			h.Ascent = reader.ReadUInt16()
			h.InternalLeading = reader.ReadUInt16()
			h.ExternalLeading = reader.ReadUInt16()
			h.Italic = reader.ReadByte()
			h.Underline = reader.ReadByte()
			h.StrikeOut = reader.ReadByte()
			h.Weight = reader.ReadUInt16()
			h.CharSet = reader.ReadByte()
			h.PixWidth = reader.ReadUInt16()
			h.PixHeight = reader.ReadUInt16()
			h.PitchAndFamily = reader.ReadByte()
			h.AvgWidth = reader.ReadUInt16()
			h.MaxWidth = reader.ReadUInt16()
			h.FirstChar = reader.ReadByte()
			h.LastChar = reader.ReadByte()
			h.DefaultChar = reader.ReadByte()
			h.BreakChar = reader.ReadByte()
			h.WidthBytes = reader.ReadUInt16()
			h.Device = reader.ReadUInt32()
			h.Face = reader.ReadUInt32()
			h.BitsPointer = reader.ReadUInt32()
			h.BitsOffset = reader.ReadUInt32()
			h.SizeFields = reader.ReadUInt16()
			h.ExtMetricsOffset = reader.ReadUInt32()
			h.ExtentTable = reader.ReadUInt32()
			h.OriginTable = reader.ReadUInt32()
			h.PairKernTable = reader.ReadUInt32()
			h.TrackKernTable = reader.ReadUInt32()
			h.DriverInfo = reader.ReadUInt32()
			Return h
		End Function

		''' <summary>
		''' This seeks to the absolute offset from the header first, so it works whatever the
		''' current stream position is.
		''' </summary>
		Private Function ReadExtMetrics(reader As BinaryReader, offset As Long) As Global.pdf4net_symbol00010.PfmExtendedMetrics
			reader.BaseStream.Seek(offset, SeekOrigin.Begin)
			Dim h As New Global.pdf4net_symbol00010.PfmExtendedMetrics()
			h.Size = reader.ReadUInt16()
			h.ScaleData = reader.ReadBytes(12)
			h.CapHeight = reader.ReadUInt16()
			h.XHeight = reader.ReadUInt16()
			h.LowerCaseAscent = reader.ReadUInt16()
			h.LowerCaseDescent = reader.ReadUInt16()
			h.Slant = reader.ReadInt16()
			h.SuperScript = reader.ReadInt16()
			h.SubScript = reader.ReadInt16()
			h.SuperScriptSize = reader.ReadInt16()
			h.SubScriptSize = reader.ReadInt16()
			h.UnderlineOffset = reader.ReadInt16()
			h.UnderlineWidth = reader.ReadInt16()
			Return h
		End Function

		''' <summary>
		''' Reads up to 256 bytes and cuts the name at the first zero byte; if there is no zero
		''' byte, all 256 bytes are kept.
		''' </summary>
		Private Function ReadFontName(reader As BinaryReader, offset As Long) As String
			reader.BaseStream.Seek(offset, SeekOrigin.Begin)
			Dim arr As Byte() = reader.ReadBytes(256)
			Dim len As Integer = 0
			While len < 256
				If arr(len) = 0 Then
					Exit While
				End If
				len += 1
			End While

			Return Encoding.ASCII.GetString(arr, 0, len)
		End Function

		Private Function ReadWidths(reader As BinaryReader, offset As Long, firstChar As Byte, lastChar As Byte) As Integer()
			' The array has one entry per code from firstChar to lastChar inclusive: codes 32 to
			' 255 give 224 entries, each read as a 16-bit width.
			Dim array As Integer() = New Integer(CInt(lastChar) - CInt(firstChar)) {}
			reader.BaseStream.Seek(offset, SeekOrigin.Begin)
			For i As Integer = 0 To array.Length - 1
				array(i) = reader.ReadUInt16()
			Next
			Return array
		End Function

#End Region
	End Class
End Namespace
