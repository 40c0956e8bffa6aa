Imports System

Namespace GARSALIX.Components.PDF4NET.Forms
	''' <summary>
	''' 	Represents a PDFField's location and size information
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFFieldInfo

		''' <summary>
		''' Position, size and font of a field, set only by the Friend constructor. The public
		''' properties are read-only, but derived classes can still write these Protected fields.
		''' </summary>
		Protected m_left As Single
		Protected m_top As Single
		Protected m_width As Single
		Protected m_height As Single
		Protected m_fontName As String
		Protected m_fontSize As Single

		Friend Sub New(ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal fontName As String, ByVal fontSize As Single)
			Me.m_left = left
			Me.m_top = top
			Me.m_width = width
			Me.m_height = height
			Me.m_fontName = fontName
			Me.m_fontSize = fontSize
		End Sub

		''' <summary>
		''' 	Get the x coordinate of the upper left corner of the PDFField.
		''' </summary>
		Public ReadOnly Property Left() As Single
			Get
				Return Me.m_left
			End Get
		End Property

		''' <summary>
		''' 	Get the y coordinate of the upper left corner of the PDFField.
		''' </summary>
		Public ReadOnly Property Top() As Single
			Get
				Return Me.m_top
			End Get
		End Property

		''' <summary>
		''' 	Get the width of the PDFField.
		''' </summary>
		Public ReadOnly Property Width() As Single
			Get
				Return Me.m_width
			End Get
		End Property

		''' <summary>
		''' 	Get the height of the PDFField.
		''' </summary>
		Public ReadOnly Property Height() As Single
			Get
				Return Me.m_height
			End Get
		End Property

		''' <summary>
		''' 	Get the name of the text font of the field.
		''' </summary>
		Public ReadOnly Property FontName() As String
			Get
				Return Me.m_fontName
			End Get
		End Property

		''' <summary>
		''' 	Get the size of the text font of the field.
		''' </summary>
		Public ReadOnly Property FontSize() As Single
			Get
				Return Me.m_fontSize
			End Get
		End Property

	End Class

End Namespace
