' Reads big-endian binary values from either an open file stream or an in-memory byte array; every
' method checks for the array first. The typed readers are built on the single-byte Read, which
' gives -1 at the end, and turn that into an "EOF" exception, while ReadFully loops over the block
' Read until the buffer is full. The stream tracks the position for files and the position field
' tracks it for arrays, so Seek, FilePointer, SkipBytes and ReOpen each branch on the source in
' use.
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.IO

	''' <summary>
	''' Reads binary font data from a file or from a byte array
	''' </summary>
	Friend Class FontDataReader

		Private fileStream As System.IO.FileStream

		Private fileName As String

		Private data As Byte()

		Private position As Integer

		Friend Sub New(ByVal filename As String)
			Me.fileName = filename
			Me.fileStream = New System.IO.FileStream(filename, FileMode.Open, FileAccess.Read)
		End Sub

		Friend Sub New(ByVal arrayIn As Byte())
			Me.data = arrayIn
		End Sub

		''' <summary>
		''' Takes the name and the array but no stream, starting at position 0; a copy of a
		''' file-based reader has neither an array nor an open stream until ReOpen opens the file
		''' again.
		''' </summary>
		Friend Sub New(ByVal file As FontDataReader)
			Me.fileName = file.fileName
			Me.data = file.data
		End Sub

		''' <summary>
		''' Masks to 0 to 255 and returns -1 at the end of the array, matching FileStream.ReadByte
		''' at the end of a file.
		''' </summary>
		Public Function Read() As Integer
			If data Is Nothing Then
				Return fileStream.ReadByte()
			End If
			If position >= data.Length Then
				Return -1
			End If
			Dim b As Integer = position
			position = b + 1
			Return data(b) And 255
		End Function

		''' <summary>
		''' For arrays a request past the end is cut to the bytes left, and -1 comes only when none
		''' are left: len 5 at position 8 of 10 copies 2 and returns 2. For files the stream's count
		''' is returned, which is 0 at the end.
		''' </summary>
		Public Function Read(ByVal b As Byte(), ByVal off As Integer, ByVal len As Integer) As Integer
			If data Is Nothing Then
				Return fileStream.Read(b, off, len)
			End If
			If len = 0 Then
				Return 0
			End If
			If position >= data.Length Then
				Return -1
			End If
			If position + len > data.Length Then
				len = data.Length - position
			End If
			Array.Copy(data, position, b, off, len)
			position += len
			Return len
		End Function

		Public Function Read(ByVal b As Byte()) As Integer
			Return Me.Read(b, 0, b.Length)
		End Function

		Public Sub ReadFully(ByVal b As Byte())
			ReadFully(b, 0, b.Length)
		End Sub

		Public Sub ReadFully(ByVal b As Byte(), ByVal off As Integer, ByVal len As Integer)
			Dim n As Integer = 0
			' Repeats until len bytes have arrived, because a single Read may return fewer. A
			' negative count, or no bytes while some are still wanted, means the source ended early.
			Do
				Dim count As Integer = Me.Read(b, off + n, len - n)
				If count < 0 OrElse (count = 0 AndAlso n < len) Then
					Throw New Exception("EOF")
				End If
				n += count
			Loop While n < len
		End Sub

		''' <summary>
		''' Clamps to the length, so skipping 10 from position 95 of 100 moves to 100 and returns 5;
		''' zero or a negative n does nothing.
		''' </summary>
		Public Function SkipBytes(ByVal n As Integer) As Integer
			If n <= 0 Then
				Return 0
			End If
			Dim pos As Integer = Me.FilePointer
			Dim len As Integer = Me.Length
			Dim newPos As Integer = pos + n
			If newPos > len Then
				newPos = len
			End If
			Seek(newPos)
			Return newPos - pos
		End Function

		''' <summary>
		''' A reader with a file name reopens the file at its start; one built from an array only
		''' rewinds.
		''' </summary>
		Friend Sub ReOpen()
			If fileName IsNot Nothing Then
				Close()
				fileStream = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
				Return
			End If
			position = 0
		End Sub

		Public Sub Close()
			If fileStream IsNot Nothing Then
				fileStream.Close()
				fileStream = Nothing
			End If
		End Sub

		Public ReadOnly Property Length() As Integer
			Get
				If data Is Nothing Then
					Return CInt(fileStream.Length)
				End If
				Return data.Length
			End Get
		End Property

		''' <summary>
		''' For arrays the position is not checked; one at or past the end makes the next Read
		''' return -1.
		''' </summary>
		Public Sub Seek(ByVal pos As Integer)
			If data Is Nothing Then
				fileStream.Seek(CLng(pos), SeekOrigin.Begin)
				Return
			End If
			position = pos
		End Sub

		Public ReadOnly Property FilePointer() As Integer
			Get
				If data Is Nothing Then
					Return CInt(fileStream.Position)
				End If
				Return position
			End Get
		End Property

		Public Function ReadBoolean() As Boolean
			Dim b As Integer = Me.Read()
			If b < 0 Then
				Throw New Exception("EOF")
			End If
			Return b <> 0
		End Function

		Public Function ReadByte() As Byte
			Dim b As Integer = Me.Read()
			If b < 0 Then
				Throw New Exception("EOF")
			End If
			Return CByte(b)
		End Function

		Public Function ReadUnsignedByte() As Integer
			Dim b As Integer = Me.Read()
			If b < 0 Then
				Throw New Exception("EOF")
			End If
			Return b
		End Function

		''' <summary>
		''' (b Or c) is negative when either read hit the end, since -1 has the sign bit set. Values
		''' above 32767 wrap, so bytes FF FE give 65534 - 65536 = -2.
		''' </summary>
		Public Function ReadShort() As Short
			Dim b As Integer = Me.Read()
			Dim c As Integer = Me.Read()
			If (b Or c) < 0 Then
				Throw New Exception("EOF")
			End If
			Dim v As Integer = (b << 8) + c
			If v > 32767 Then
				v -= 65536
			End If
			Return CShort(v)
		End Function

		Public Function ReadUnsignedShort() As Integer
			Dim b As Integer = Me.Read()
			Dim c As Integer = Me.Read()
			If (b Or c) < 0 Then
				Throw New Exception("EOF")
			End If
			Return (b << 8) + c
		End Function

		Public Function ReadChar() As Char
			Dim b As Integer = Me.Read()
			Dim c As Integer = Me.Read()
			If (b Or c) < 0 Then
				Throw New Exception("EOF")
			End If
			Return ChrW((b << 8) + c)
		End Function

		''' <summary>
		''' A first byte of 128 or more shifted by 24 lands in the sign bit, so the result is
		''' negative.
		''' </summary>
		Public Function ReadInt() As Integer
			Dim b As Integer = Me.Read()
			Dim c As Integer = Me.Read()
			Dim e As Integer = Me.Read()
			Dim g As Integer = Me.Read()
			If (b Or c Or e Or g) < 0 Then
				Throw New Exception("EOF")
			End If
			Return (b << 24) + (c << 16) + (e << 8) + g
		End Function

		''' <summary>
		''' The high word is read first; the low word is masked to its unsigned 32 bits so a
		''' negative low half does not subtract from the high half.
		''' </summary>
		Public Function ReadLong() As Long
			Return (CLng(Me.ReadInt()) << 32) + (Me.ReadInt() And 4294967295L)
		End Function

		Public Function ReadFloat() As Single
			' Reinterprets the integer's bit pattern as an IEEE single.
			Return BitConverter.ToSingle(BitConverter.GetBytes(Me.ReadInt()), 0)
		End Function

		Public Function ReadDouble() As Double
			Return BitConverter.Int64BitsToDouble(ReadLong())
		End Function

		''' <summary>
		''' Ends at LF, CR, CR LF or the end of data; after a CR it peeks one byte and seeks back
		''' unless it is LF. Each byte becomes one character without decoding, and Nothing comes
		''' back only when the end is hit before any character, so an empty line gives "".
		''' </summary>
		Public Function ReadLine() As String
			Dim input As New StringBuilder()
			Dim c As Integer = -1
			Dim eol As Boolean = False
			While Not eol
				c = Me.Read()
				Select Case c
					Case -1, 10
						eol = True
					Case 13
						eol = True
						Dim cur As Integer = Me.FilePointer
						If Me.Read() <> 10 Then
							Seek(cur)
						End If
					Case Else
						input.Append(ChrW(c))
				End Select
			End While
			If c = -1 AndAlso input.Length = 0 Then
				Return Nothing
			End If
			Return input.ToString()
		End Function

		Public Function ReadUTF() As String
			Throw New Exception("not implemented")
		End Function

	End Class
End Namespace
