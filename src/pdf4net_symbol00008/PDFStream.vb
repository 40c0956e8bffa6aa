' Abstract base for stream-writable parts that records where writing started and where the stream
' ended, and offers ASCII string output to subclasses. WriteObject and SetStreamEnd store the
' positions that isObjectStreamStart and isObjectStreamEnd compare against.
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00008
	Friend MustInherit Class PDFStream

		Protected streamStartOffset As Integer
		Protected streamEndOffset As Integer

#Region "Constructor"

		Public Sub New()
		End Sub

#End Region

#Region "Write String and Write Object Methods"
		Protected Sub writeStringToStream(ByVal s As Stream, ByVal str As String)
			' Encoding.ASCII turns any character above 127 into '?'.
			Dim bStr() As Byte = System.Text.Encoding.ASCII.GetBytes(str)
			s.Write(bStr, 0, bStr.Length)
		End Sub
#End Region

#Region "Read Object Properties"
		Protected Function isObjectStreamStart(ByVal npos As Integer) As Boolean
			Return streamStartOffset = npos
		End Function

		Protected Function isObjectStreamEnd(ByVal npos As Integer) As Boolean
			Return streamEndOffset = npos
		End Function
#End Region

		''' <summary>
		''' The base version writes nothing and only records npos as the start offset.
		''' </summary>
		Public Overridable Sub WriteObject(ByVal npos As Integer, ByVal security As PDFSecurityManager, ByVal s As Stream, ByVal length As Int64)
			Me.streamStartOffset = npos
		End Sub
		Public Overridable Sub SetStreamEnd(ByVal npos As Integer, ByVal s As Stream)
			streamEndOffset = npos
		End Sub
		Public Overridable Sub OnEndStreamDetected()
		End Sub

	End Class
End Namespace
