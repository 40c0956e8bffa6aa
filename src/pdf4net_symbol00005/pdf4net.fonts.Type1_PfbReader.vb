' Loads a PFB file into a memory stream that holds its three segments back to back without their
' 6-byte headers. Each segment's length is returned through lengths so callers can tell the
' segments apart.
Imports System.IO
Imports System.Text

Namespace pdf4net_symbol00005

	''' <summary>
	''' Reads Type 1 font programs from PFB files.
	''' </summary>
	Friend Class Type1_PfbReader

		Friend Sub New()
		End Sub

		Friend Shared Function Read(fname As String, ByRef lengths As Integer()) As MemoryStream
			If Not fname.ToLower().EndsWith(".pfb") Then
				Throw New Exception("The '" + fname + "' file does not have .pfb extension.")
			End If
			Dim fs As FileStream
			Dim br As BinaryReader
			Try
				fs = New FileStream(fname, FileMode.Open, FileAccess.Read, FileShare.Read)
				br = New BinaryReader(fs, Encoding.ASCII)
			Catch exc As Exception
				Throw New Exception("Can not open file '" + fname + "' for reading. Error: " + exc.Message)
			End Try

			' Each of the three segment headers is 6 bytes, and together they account for the 18
			' bytes subtracted here and below.
			Dim fileLen As Integer = CInt(fs.Length)
			Dim length As Integer = 0

			lengths = New Integer(2) {}
			' Segment types must come in the order 1, 2, then 1 again; any other type byte throws.
			Dim types As Byte() = New Byte() {1, 2, 1}

			Try
				Dim stream As New MemoryStream(fileLen - 18)

				For i As Integer = 0 To 2
					If br.ReadByte() <> &H80 Then
						Throw New Exception("Section " & i & " identifier is invalid in file '" & fname & "'")
					End If
					If br.ReadByte() <> types(i) Then
						Throw New Exception("Section " & i & " type is onvalid in file '" & fname & "'")
					End If

					' The length is little-endian: bytes 10 27 00 00 hex give 0x2710, that is
					' 10000.
					length = br.ReadByte()
					length += CInt(br.ReadByte()) << 8
					length += CInt(br.ReadByte()) << 16
					length += CInt(br.ReadByte()) << 24

					lengths(i) = length

					Dim toread As Integer = length
					' The last segment's size is whatever remains of the file, not its header
					' value, though lengths(2) still keeps the header value: a 1000-byte file with
					' lengths 300 and 500 reads 182 bytes here.
					If i = 2 Then
						toread = fileLen - 18 - lengths(0) - lengths(1)
					End If
					Dim buf As Byte() = br.ReadBytes(toread)

					' writing data to stream
					stream.Write(buf, 0, toread)
				Next

				fs.Close()

				' The segments are returned as they are: a PDF Type 1 font program keeps its
				' encrypted portion binary (its length is lengths(1)).
				stream.Position = 0
				Return stream
			Catch exc As Exception
				Throw New Exception(exc.Message)
			Finally
				' This also runs after the Close above, and any error from closing again is
				' swallowed.
				Try
					fs.Close()
				Catch
				End Try
			End Try
		End Function
	End Class
End Namespace
