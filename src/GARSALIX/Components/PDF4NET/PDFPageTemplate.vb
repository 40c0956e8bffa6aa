Imports System.IO

Namespace GARSALIX.Components.PDF4NET
''' <summary>
''' Class used for underlay and overlay document pages.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFPageTemplate
    Inherits PDFPage
    ''' <summary>
    ''' A page whose content is placed under or over other pages, either drawn on its canvas or
    ''' imported from a page of another PDF file.
    ''' </summary>
    Protected importedContent As PDFFile.PDFImportedContent
    Private templatePage As PDFPage

    ''' <summary>
    ''' Initializes a new instance of the <see cref="PDFPageTemplate" /> class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="PDFPageTemplate" /> class.
    ''' </summary>
    ''' <param name="fileName">Name of the file.</param>
    ''' <param name="pageNumber">The page number.</param>
    ''' <param name="left">The X-coordinate of the upper-left corner of the template.</param>
    ''' <param name="top">The Y-coordinate of the upper-left corner of the template.</param>
    ''' <param name="width">The width.</param>
    ''' <param name="height">The height.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal fileName As String, ByVal pageNumber As Integer, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
        ' The source file is closed as soon as the page content is extracted; the template keeps
        ' only the extracted content.
        Dim importedDocument As PDFFile.PDFFile = PDFFile.PDFFile.FromFile(fileName)
        Try
            Me.importedContent = importedDocument.ExtractPageContent(pageNumber)
        Finally
            importedDocument.Close()
        End Try
        MyBase.Canvas.DrawImportedContent(Me.importedContent, left, top, width, height)
    End Sub

    Friend Property Page() As PDFPage
        Get
            Return Me.templatePage
        End Get

        Set(ByVal Value As PDFPage)
            ' Orientation and size are copied from the given page. For non-portrait pages they are
            ' stored swapped, because the Width and Height getters swap them back. For example, a
            ' landscape page with Width 792 and Height 612 stores pageHeight=792, and Width then
            ' returns 792.
            Me.templatePage = Value
            If Not Me.templatePage Is Nothing Then
                MyBase.orientation = Me.templatePage.Orientation
                If MyBase.orientation = PageOrientation.Portrait Then
                    MyBase.pageWidth = Me.templatePage.Width
                    MyBase.pageHeight = Me.templatePage.Height
                Else
                    MyBase.pageHeight = Me.templatePage.Width
                    MyBase.pageWidth = Me.templatePage.Height
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' These base members do not apply to a template. They are hidden, return fixed values and
    ''' ignore what is assigned.
    ''' </summary>
    ''' <summary>
    ''' The page the template is applied to (Page, under the name PDFPage uses).
    ''' </summary>
    Friend Property ParentPage() As PDFPage
        Get
            Return Page
        End Get
        Set(ByVal Value As PDFPage)
            Page = Value
        End Set
    End Property

    Private Shadows Property PageNumber() As PageNumber
        Get
            Return Nothing
        End Get

        Set(ByVal Value As PageNumber)
        End Set
    End Property

    Private Shadows Property Display() As Boolean
        Get
            Return False
        End Get

        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private Shadows Property Overlay() As PDFPageTemplate
        Get
            Return Nothing
        End Get

        Set(ByVal Value As PDFPageTemplate)
        End Set
    End Property

    Private Shadows Property Transition() As PDFPageTransition
        Get
            Return Nothing
        End Get

        Set(ByVal Value As PDFPageTransition)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the page width.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend Shadows Property Width() As Single
        Get
            ' In non-portrait orientation, Width and Height map to the swapped fields. The setters
            ' mirror the getters, so a value that is set reads back unchanged.
            If Me.Orientation = PageOrientation.Portrait Then
                Return MyBase.pageWidth
            Else
                Return MyBase.pageHeight
            End If
        End Get

        Set(ByVal Value As Single)
            If Me.Orientation = PageOrientation.Portrait Then
                MyBase.pageWidth = Value
            Else
                MyBase.pageHeight = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the page height.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend Shadows Property Height() As Single
        Get
            If Me.Orientation = PageOrientation.Portrait Then
                Return MyBase.pageHeight
            Else
                Return MyBase.pageWidth
            End If
        End Get

        Set(ByVal Value As Single)
            If Me.Orientation = PageOrientation.Portrait Then
                MyBase.pageHeight = Value
            Else
                MyBase.pageWidth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the page orientation.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend Shadows Property Orientation() As PageOrientation
        Get
            Return MyBase.orientation
        End Get

        Set(ByVal Value As PageOrientation)
            MyBase.orientation = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the size of the page enumeration.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Private Shadows Property PageSizeEnumeration() As PageSize
        Get
            Return PageSize.Letter
        End Get

        Set(ByVal Value As PageSize)
        End Set
    End Property

#Region "SaveObject"
    ''' <summary>
    ''' Saves the current object in the specified PDF file
    ''' </summary>
    ''' <param name="pdfStream">The PDF stream.</param>
    ''' <param name="previousLength">Length of the previous.</param>
    ''' <remarks></remarks>
    Friend Overrides Sub SaveObject(ByVal pdfStream As System.IO.Stream, ByRef previousLength As Integer)
        ' A non-zero objectID means the template has already been written. A template shared by
        ' several pages is saved only once.
        If MyBase.objectID <> 0 Then
            Return
        Else
            ' canvas.SaveObject advances previousLength ByRef. The difference is added to the
            ' document size, and the new value becomes this template's objectID.
            Dim canvasLength As Integer = previousLength
            MyBase.canvas.SaveObject(pdfStream, previousLength)
            MyBase.ownerDocument.NextObjectID += (previousLength - canvasLength)
            MyBase.objectID = previousLength
        End If
    End Sub

    ''' <summary>
    ''' Ensures the form content is committed to the stream only once, however many pages use the
    ''' template.
    ''' </summary>
    Private savedEnding As Boolean

    Friend Overrides Sub CommitFormContentToFile(ByVal pdfStream As Stream)
        If Me.savedEnding Then
            Return
        End If
        MyBase.canvas.CommitFormContentToFile(pdfStream)
        Me.savedEnding = True
    End Sub
#End Region

End Class
End Namespace
