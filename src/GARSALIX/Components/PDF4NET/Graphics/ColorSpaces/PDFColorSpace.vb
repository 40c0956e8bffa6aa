Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	''' <summary>
	''' Base class for the color spaces.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public MustInherit Class PDFColorSpace
		Inherits PDFObject

		Protected m_document As PDFDocument
		''' <summary>
		''' Each instance gets its own "CS_" prefixed ID when it is created. This ID is the resource
		''' name that the CS and cs operators below refer to.
		''' </summary>
		Protected m_uniqueID As String = "CS_" & PDFObject._NewCodeID()

		Public Sub New()
		End Sub

		Friend Property Document() As PDFDocument
			Get
				Return m_document
			End Get
			Set(value As PDFDocument)
				m_document = value
			End Set
		End Property

		Friend ReadOnly Property UniqueID() As String
			Get
				Return m_uniqueID
			End Get
		End Property

		''' <summary>
		''' Empty in the base class. Subclasses return their PDF family name, such as "/CalGray".
		''' </summary>
		Friend Overridable ReadOnly Property ColorSpaceString() As String
			Get
				Return ""
			End Get
		End Property

		''' <summary>
		''' The colour space family as written in PDF, such as "/DeviceRGB" or "/Separation".
		''' </summary>
		Friend Overridable ReadOnly Property ColorSpaceName() As String
			Get
				Return ColorSpaceString
			End Get
		End Property

		Friend Overridable Function StrokingColorSpaceOperator() As String
			Return "/" & m_uniqueID & " CS"
		End Function

		Friend Overridable Function NonStrokingColorSpaceOperator() As String
			Return "/" & m_uniqueID & " cs"
		End Function
	End Class
End Namespace
