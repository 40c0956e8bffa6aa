Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00010
	''' <summary>
	''' Writes the lowercase true and false keywords that PDF requires. Boolean.ToString would give
	''' "True" and "False".
	''' </summary>
	Friend Class PDFBoolean
		Inherits Global.pdf4net_symbol00005.TokenLangPart
		Private _value As Boolean
#Region "Constructor"
		''' <summary>
		''' The parameterless constructor leaves _value at its default of False, so the object
		''' writes "false" until Value is set.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(ByVal value As Boolean)
			_value = value
		End Sub
#End Region

#Region "Properties"
		Public Property Value() As Boolean
			Get
				Return _value
			End Get
			Set(ByVal value As Boolean)
				_value = value
			End Set
		End Property
#End Region

#Region "Overriden methods"

		''' <summary>
		''' WriteObject writes this result, so the lowercase keyword returned here is what goes into
		''' the output.
		''' </summary>
		Public Overrides Function ToString() As String
			If (_value = False) Then
				Return "false"
			End If

			Return "true"
		End Function

		''' <summary>
		''' npos, security and length are not used here; only the keyword text from ToString is
		''' passed to writeStringToStream.
		''' </summary>
		Public Overrides Sub WriteObject(ByVal npos As Integer, ByVal security As PDFSecurityManager, ByVal s As Stream, ByVal length As Int64)
			writeStringToStream(s, ToString())
		End Sub
#End Region

	End Class
End Namespace
