' Holds a text XFA field value as a string and formats it for display by filling in the
' placeholder characters of the field's picture clause. SetInternalValue gates every write.
' GetFormattedValue relies on ExtractFormatFromPicture to isolate the pattern between braces
' before merging it with the canonical text. XFAPasswordEditField reuses all of this and adds a
' mask character.
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Represents an XFA text edit field.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFATextEditField
        Inherits XFAField

        Private richTextAllowed As Boolean = True
		Protected m_multiline As Boolean
		Protected m_maxLen As Integer

#Region "constructors"
		Friend Sub New()
			Me.contentValueType = XFAContentType.Text
		End Sub
#End Region

        Public Property Text() As String
            Get
                ' An unset field yields Nothing rather than an empty string.
                If Me.internalValue Is Nothing Then
                    Return Nothing
                End If
                Return Me.internalValue.ToString()
            End Get
            Set(ByVal Value As String)
                SetInternalValue(Value)
            End Set
        End Property

        Friend Property AllowRichText() As Boolean
            Get
                Return Me.richTextAllowed
            End Get
            Set(ByVal Value As Boolean)
                Me.richTextAllowed = Value
            End Set
        End Property

		Public Property Multiline() As Boolean
			Get
				Return Me.m_multiline
			End Get
			Friend Set(ByVal Value As Boolean)
				Me.m_multiline = Value
			End Set
		End Property

		''' <summary>
		''' True when the text is aligned to the top of the field (the vAlign of its para).
		''' </summary>
		Friend Property VerticalAlignTop() As Boolean = True

		Public Property MaxLen() As Integer
			Get
				Return Me.m_maxLen
			End Get
			Friend Set(ByVal Value As Integer)
				' Negative lengths are clamped, so -5 is kept as 0.
				Me.m_maxLen = If(Value < 0, 0, Value)
			End Set
		End Property

        ''' <summary>
        ''' Gets the formatted text of the XFA text edit field.
        ''' </summary>
        Protected Friend Overrides Function GetFormattedValue() As String
            Dim formattedValue As String = Me.ExtractFormatFromPicture(picture)
            Dim canonicalValue As String = Me.GetCanonicalValue()

            If formattedValue.Length > 0 Then
                Dim result As New StringBuilder()
                Dim index As Integer = 0

                ' Each A, X, O, 0 or 9 in the pattern takes the next canonical character, and
                ' every other pattern character is copied as is. The loop stops once the canonical
                ' text is used up. So with picture text{999-9999}, 5551234 gives 555-1234, 55512
                ' gives 555-12, and 555123456 drops its last two characters.
                For i As Integer = 0 To formattedValue.Length - 1
					If index >= canonicalValue.Length Then
						Exit For
					End If

					If formattedValue(i) = "A"c OrElse formattedValue(i) = "X"c OrElse formattedValue(i) = "O"c OrElse formattedValue(i) = "0"c OrElse formattedValue(i) = "9"c Then
						result.Append(canonicalValue(index))
                        index += 1
                    Else
                        result.Append(formattedValue(i))
                    End If
                Next

                Return result.ToString()
            Else
                ' Without a pattern, the canonical text is shown unchanged.
                Return canonicalValue
            End If
        End Function

        ''' <summary>
        ''' Extracts the pattern from the picture.
        ''' </summary>
        ''' <param name="picture">The picture containing the pattern.</param>
        ''' <returns>The pattern extracted from the picture.</returns>
        Private Function ExtractFormatFromPicture(ByVal picture As String) As String
            ' Only the text between the first { and the next } is kept, so text{OOO} gives OOO.
            ' With no { the whole picture is returned, with no } everything after the { is
            ' returned, and Nothing gives an empty string.
            If picture IsNot Nothing Then
                Dim startBrace As Integer = picture.IndexOf("{")

                If startBrace <> -1 Then
                    picture = picture.Substring(startBrace + 1)

                    Dim endBrace As Integer = picture.IndexOf("}")

                    If endBrace <> -1 Then
                        picture = picture.Substring(0, endBrace)
                    End If
                End If
            Else
                picture = ""
            End If

            Return picture
        End Function

		''' <summary>
		''' Sets the internal value.
		''' </summary>
		''' <param name="internalValue">The value to set.</param>
		Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
			' Writes to read-only or protected fields are dropped silently.
			If Me.access = XFAContentAccess.ReadOnly OrElse Me.access = XFAContentAccess.Protected Then
				Exit Sub
			End If

			' Only strings or Nothing are stored, and any other type raises ArgumentException.
			If TypeOf internalValue Is String OrElse internalValue Is Nothing Then
				Me.internalValue = internalValue

				Me.UpdateXmlNode()
				Me.SynchronizeAcroFormField()
			Else
				Throw New ArgumentException("The field accepts only string values.", "Value")
			End If
		End Sub
	End Class

	''' <summary>
	''' Represents an XFA password field.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class XFAPasswordEditField
		Inherits XFATextEditField

		Private maskChar As Char = "*"c

#Region "constructors"
		Friend Sub New()
			Me.contentValueType = XFAContentType.Text
		End Sub
#End Region

#Region "public properties"
		''' <summary>
		''' Character used to mask the user's keyboard entry.
		''' </summary>
		Public Property PasswordChar() As Char
			Get
				Return Me.maskChar
			End Get
			Friend Set(ByVal Value As Char)
				Me.maskChar = Value
			End Set
		End Property
#End Region
	End Class
End Namespace
