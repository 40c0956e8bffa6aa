Imports System

#If Not ASPNET Then
Namespace GARSALIX.Components.PDF4NET

	''' <summary>
	''' Represent errors that occur during PDF writing.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFParserException
		Inherits ApplicationException
		''' <summary>
		''' Initializes a new instance of the PDFParserException with a specified error message.
		''' </summary>
		''' <param name="message">The error message that explains the reason for the exception. </param>
		Public Sub New(ByVal message As String)
			' This type is compiled only when ASPNET is not defined, and ComVisible exposes it to
			' COM clients.
			MyBase.New(message)
		End Sub

		''' <summary>
		''' Initializes a new instance of the PDFParserException class with a specified error message and a reference to the inner exception that is the cause of this exception.
		''' </summary>
		''' <param name="message">The error message that explains the reason for the exception. </param>
		''' <param name="innerException">The exception that is the cause of the current exception. If the innerException parameter is not a null reference, the current exception is raised in a catch block that handles the inner exception. </param>
		Public Sub New(ByVal message As String, ByVal innerException As Exception)
			' The inner exception is kept, so callers can still reach the original failure through
			' InnerException.
			MyBase.New(message, innerException)
		End Sub
	End Class

End Namespace
#End If
