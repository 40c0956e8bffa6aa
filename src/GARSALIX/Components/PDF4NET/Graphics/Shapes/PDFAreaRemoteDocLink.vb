Imports System
Imports System.Drawing
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
'''
'''     A remote document link annotation represents a hypertext link to a destination in another PDF file. 
'''     This destination is specified by a page number within the remote document.
'''     The remote document is denoted by a <see cref="DocumentPath">document path</see>.
'''
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFAreaRemoteDocLink
    Inherits PDFLink
    '''
    '''     Filename of the other PDF file.
    '''
    Private _documentPath As String
    '''
    '''     A parameter to be used in conjunction with a filename to specify the remote destination.
    '''
    Protected _openInNewWindow As Boolean
    '''
    '''     Represents destination page number in the other PDF file.
    '''
    Protected _pageNumber As Integer
    '''
    '''     Creates a link area into the PDF file at the specified location and
    '''     size, with the specified border pen in the current
    '''     <see cref="pdf4net.Graphics.PDFCanvas">canvas</see>. Pen and style can be null references.
    '''
    Public Sub New(ByVal documentPath As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen)
        MyBase.New(left, top, width, height, borderPen)

        ' The path is stored as given, Nothing included; only the parameterless constructor starts
        ' from an empty string.
        _documentPath = documentPath
    End Sub
    '''
    '''     Default constructor.
    '''
    Public Sub New()
        MyBase.New()

        _documentPath = ""
    End Sub
    '''
    '''     Creates a link area into the PDF file at the specified location and
    '''     size, with the specified border pen in the current
    '''     <see cref="pdf4net.Graphics.PDFCanvas">canvas</see>. Pen and style can be null references.
    '''
    Public Sub New(ByVal documentPath As String, ByVal rect As RectangleF, ByVal borderPen As PDFPen)
        MyBase.New(rect, borderPen)

        _documentPath = documentPath
    End Sub
    '''
    '''     Filename of the other PDF file.
    '''
    Public Property DocumentPath() As String
        Get
            Return _documentPath
        End Get
        Set(ByVal Value As String)
            _documentPath = Value
        End Set
    End Property
    '''
    '''     A parameter to be used in conjunction with a filename to specify the remote destination.
    '''
    Public Property OpenInNewWindow() As Boolean
        Get
            Return _openInNewWindow
        End Get
        Set(ByVal Value As Boolean)
            _openInNewWindow = Value
        End Set
    End Property
    '''
    '''     Gets or sets page number of the remote document.
    '''
    '''     Remarks:
    '''         If value is less than 0 then PageNumber value is equal to 0.
    '''
    Public Property PageNumber() As Integer
        Get
            Return _pageNumber
        End Get
        Set(ByVal Value As Integer)
            _pageNumber = Value
            If _pageNumber < 0 Then _pageNumber = 0
        End Set
    End Property
    '''
    '''     Generates the Action dictionary. 
    '''     Inherited classes should override this method.
    '''
    Friend Overrides Function CreateLinkDictionary(ByVal contentsEndOffset As Boolean) As String
        Dim _Position As Integer = CInt(MyBase.ObjectID)

        If contentsEndOffset Then _Position += 1

        ' The path passes through the document's security manager together with this position,
        ' instead of being written as a literal string.
        Dim _DocPath As String = PDFSpecificationHelper.CreateTextString(OwnerCanvas.Document.SecurityManager, _Position, 0, Me._documentPath)
        Dim _Sb As New StringBuilder(64)
        ' Placeholders are out of order: {3} is the page number, {0} the top of the view, {2} the
        ' window flag and {1} the encoded path. With a canvas height of 792 the view opens at left
        ' 0, top 795, and the null zoom leaves the reader's zoom unchanged. The page is written as
        ' a plain number, and PageNumber clamps negatives, so 0 is the lowest page that can be
        ' named.
        _Sb.AppendFormat("/S /GoToR" + vbLf + "/D [{3} /XYZ 0 {0}" + _
            " null]" + vbLf + "/NewWindow {2}" + vbLf + "/F <</Type /FileSpec" + vbLf + "/F {1}" + vbLf + ">>" + vbLf, OwnerCanvas.Height + 3, _DocPath, _
            (If(_openInNewWindow, "true", "false")), _pageNumber)

        Return _Sb.ToString()
    End Function
End Class
End Namespace
