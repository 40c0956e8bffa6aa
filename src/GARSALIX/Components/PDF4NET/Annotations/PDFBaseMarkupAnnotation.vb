Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Actions
Imports System.Runtime.InteropServices
Imports System.IO


Namespace GARSALIX.Components.PDF4NET.Annotations


''' <summary>
''' The PDFBaseMarkupAnnotation class is the base abstract class
''' for all annotation classes which are derived from PDFAnnotation 
''' and can be associated to a top Popup annotation.
''' </summary>
<ComVisible(True)>
Public MustInherit Class PDFBaseMarkupAnnotation
	Inherits PDFAnnotation
	


#Region "Members"

	Protected replyType As String

	Protected replyToSrcObjectID As Integer = -1

	Protected inReplyTo As PDFBaseMarkupAnnotation

	Friend popupAnnotation As PDFPopupAnnotation

	Protected pPopupRectangle As RectangleF

	Protected pSubject As String = ""

#End Region


#Region "Constructor"

	''' <exclude/>
	Friend Sub New()
	End Sub

#End Region


#Region "Internal properties"

	Friend Property ReplyTypeValue() As String
		Get
			Return replyType
		End Get
		Set(ByVal value As String)
			replyType = value
		End Set
	End Property

	Friend Property ReplyToSourceObjectID() As Integer
		Get
			Return replyToSrcObjectID
		End Get
		Set(ByVal value As Integer)
			replyToSrcObjectID = value
		End Set
	End Property

	Friend Property InReplyToAnnotation() As PDFBaseMarkupAnnotation
		Get
			Return inReplyTo
		End Get
		Set(ByVal value As PDFBaseMarkupAnnotation)
			inReplyTo = value
		End Set
	End Property

	''' <summary>
	''' The number of the page object (/P) in the source file an imported annotation was on, and
	''' that reference as written ("12 0 R").
	''' </summary>
	Friend Property SrcPageObjectID() As Integer
		Get
			Return srcPageObjectIDValue
		End Get
		Set(ByVal value As Integer)
			srcPageObjectIDValue = value
		End Set
	End Property

	Friend Property SourcePageReference() As String
		Get
			Return sourcePageReferenceValue
		End Get
		Set(ByVal value As String)
			sourcePageReferenceValue = value
		End Set
	End Property

	Private srcPageObjectIDValue As Integer = -1
	Private sourcePageReferenceValue As String = ""

	Friend Property Popup() As PDFPopupAnnotation
		Get
			Return popupAnnotation
		End Get
		Set(ByVal value As PDFPopupAnnotation)
			popupAnnotation = value
			If popupAnnotation IsNot Nothing Then
				popupAnnotation.ParentAnnotation = Me
			End If
		End Set
	End Property

#End Region


#Region "Public properties"

	''' <summary>
	''' Set the rectangle for the PopupAnnotation
	''' </summary>
	''' <value>Rectangle for the PopupAnnotation</value>
	Public Property PopupRectangle() As RectangleF
		Get
			Return pPopupRectangle
		End Get
		Set(ByVal value As RectangleF)
			pPopupRectangle = value
			If popupAnnotation Is Nothing Then
				' The popup is created on the first rectangle set and copies the caption and
				' contents current at that moment. Later Caption and Contents sets keep it in
				' step.
				popupAnnotation = New PDFPopupAnnotation(MyBase.caption, MyBase.contents)
			End If

			popupAnnotation.Rectangle = pPopupRectangle
			' The parent link is set on every assignment, even when the popup already existed.
			popupAnnotation.ParentAnnotation = Me
		End Set
	End Property

	''' <summary>
	''' Set the Caption associated with PopupAnnotation
	''' </summary>
	''' <value>Caption for PopupAnnotation</value>
	Public Shadows Property Caption() As String
		Get
			Return MyBase.caption
		End Get
		Set(ByVal value As String)
			MyBase.caption = value
			If popupAnnotation IsNot Nothing Then
				popupAnnotation.Caption = MyBase.caption
			End If
		End Set
	End Property


	''' <summary>
	''' Set the author of Annotation
	''' </summary>
	Public Property Author() As String
		Get
			' Author and Caption read and write the same field, so setting one replaces the other,
			' on the popup too.
			Return MyBase.caption
		End Get
		Set(ByVal value As String)
			MyBase.caption = value
			If popupAnnotation IsNot Nothing Then
				popupAnnotation.Caption = MyBase.caption
			End If
		End Set
	End Property

	''' <summary>
	''' Set the subject of the annotation
	''' </summary>
	Public Property Subject() As String
		Get
			Return pSubject
		End Get
		Set(ByVal value As String)
			pSubject = value
		End Set
	End Property


	''' <summary>
	''' Set the PopupAnnotation Contents; The contents of the PopupAnnotation will be the same as the ParentAnnotation.
	''' </summary>
	Public Shadows Property Contents() As String
		Get
			Return MyBase.contents
		End Get
		Set(ByVal value As String)
			MyBase.contents = value
			If popupAnnotation IsNot Nothing Then
				popupAnnotation.Contents = MyBase.contents
			End If
		End Set
	End Property

#End Region


#Region "Overriding methods"

	''' <exclude/>
	Friend Overrides Sub IncrementObjectCount(ByRef count As Integer)
		' The popup is a separate PDF object, so it is counted in addition to this annotation.
		If popupAnnotation IsNot Nothing Then
			popupAnnotation.IncrementObjectCount(count)
		End If
		MyBase.IncrementObjectCount(count)
	End Sub

	''' <exclude/>
	Friend Overrides Sub savePDFObjectToStream(ByVal fileStream As Stream, ByRef objectCount As Integer)
		' The popup takes this annotation's page at every save, so it follows the parent even if
		' the annotation was moved to another page.
		If popupAnnotation IsNot Nothing Then
			popupAnnotation.AssignPage(page)
			popupAnnotation.savePDFObjectToStream(fileStream, objectCount)
		End If

		MyBase.savePDFObjectToStream(fileStream, objectCount)
	End Sub

	''' <exclude/>
	Friend Overrides Sub saveOffsetsToFile(ByVal fileStream As Stream)
		If popupAnnotation IsNot Nothing Then
			popupAnnotation.saveOffsetsToFile(fileStream)
		End If

		MyBase.saveOffsetsToFile(fileStream)
	End Sub

	''' <exclude/>
	Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
		MyBase.AssignObjectToFirstPage(firstPageID)
		If popupAnnotation IsNot Nothing Then
			popupAnnotation.AssignObjectToFirstPage(firstPageID)
		End If
	End Sub

	''' <exclude/>
	Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
		' The popup receives its object number before the parent. The parent's /Popup reference
		' therefore points at an object that is already numbered.
		If popupAnnotation IsNot Nothing Then
			popupAnnotation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End If
		MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
	End Sub


	''' <exclude/>
	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
		' Both save paths write the popup first, then the annotation that refers to it.
		If popupAnnotation IsNot Nothing Then
			popupAnnotation.AssignPage(page)
			popupAnnotation.SaveObject(doc, pdfStream)
		End If

		MyBase.SaveObject(doc, pdfStream)
	End Sub

#End Region

End Class

End Namespace
