Imports System.Runtime.InteropServices
Imports System.Text
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports ArrayParser = pdf4net_symbol000011.PDFSyntacticParser


Namespace GARSALIX.Components.PDF4NET.Annotations


''' <summary>
''' Describes the border of an annotation.
''' </summary>
<ComVisible(True)> _
Public Class PDFAnnotationBorder
	Inherits PDFBaseObject

#Region "Members"

	Private pWidth As Single

	Private pBorderStyle As BorderStyle

	''' <summary>
	''' Nothing unless set, or read from a dashed border dictionary.
	''' </summary>
	Private pDashPattern As Single()

#End Region

#Region "Constructors"

	''' <summary>
	''' Initializes a new instance of the <see cref="PDFAnnotationBorder" /> class using the default values.
	''' </summary>
	Public Sub New()
		' Defaults are width 1 and the solid style.
		pWidth = 1.0F
		pBorderStyle = GARSALIX.Components.PDF4NET.Annotations.BorderStyle.Solid
	End Sub

	''' <summary>
	''' Initializes a new instance of the <see cref="PDFAnnotationBorder" /> class.
	''' </summary>
	''' <param name="width">The width of the border.</param>
	''' <param name="style">The style of the border.</param>
	Public Sub New(ByVal width As Single, ByVal style As BorderStyle)
		pWidth = width
		pBorderStyle = style
	End Sub

#End Region

#Region "Public properties"

	''' <summary>
	''' Gets or sets the width of the border.
	''' </summary>
	Public Property Width() As Single
		Get
			Return pWidth
		End Get
		Set(ByVal value As Single)
			pWidth = value
		End Set
	End Property

	''' <summary>
	''' Gets or sets the style of the border.
	''' </summary>
	Public Property BorderStyle() As BorderStyle
		Get
			Return pBorderStyle
		End Get
		Set(ByVal value As BorderStyle)
			pBorderStyle = value
		End Set
	End Property

	''' <summary>
	''' Gets or sets the dash pattern of a dashed border.
	''' </summary>
	Public Property DashPattern() As Single()
		Get
			Return pDashPattern
		End Get
		Set(ByVal value As Single())
			pDashPattern = value
		End Set
	End Property

#End Region

#Region "Internal methods"

	''' <exclude/>
	Friend Shared Function Import(ByVal borderStyleDictionary As PDFBorderStyleDictionary) As PDFAnnotationBorder
		' A missing dictionary yields no border, not a default one.
		If borderStyleDictionary Is Nothing Then
			Return Nothing
		End If

		Dim border As New PDFAnnotationBorder()
		border.Width = borderStyleDictionary.Width

		' The style checks are independent. An unrecognised style leaves the Solid default set by
		' the constructor, while the width is still copied.
		If borderStyleDictionary.Style = "/S" Then
			border.BorderStyle = GARSALIX.Components.PDF4NET.Annotations.BorderStyle.Solid
		End If

		If borderStyleDictionary.Style = "/D" Then
			border.BorderStyle = GARSALIX.Components.PDF4NET.Annotations.BorderStyle.Dashed
			' A dash pattern is read only for the dashed style, and only when the array text is
			' non-empty. Otherwise DashPattern stays Nothing.
			If borderStyleDictionary.DashPattern.Length > 0 Then
				border.DashPattern = ArrayParser.ParseFloatArray(Encoding.ASCII.GetBytes(borderStyleDictionary.DashPattern))
			End If
		End If

		If borderStyleDictionary.Style = "/B" Then
			border.BorderStyle = GARSALIX.Components.PDF4NET.Annotations.BorderStyle.Beveled
		End If

		If borderStyleDictionary.Style = "/I" Then
			border.BorderStyle = GARSALIX.Components.PDF4NET.Annotations.BorderStyle.Inset
		End If

		If borderStyleDictionary.Style = "/U" Then
			border.BorderStyle = GARSALIX.Components.PDF4NET.Annotations.BorderStyle.Underline
		End If

		Return border
	End Function

#End Region

End Class

End Namespace
