Imports System
Imports System.Drawing
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
'''
'''     Represents actions that must be performed when the link area activated.
'''
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFAreaWebLink
    Inherits PDFLink
    '''
    '''     Web address.
    '''
    Private _url As String

    '''
    '''     Default constructor.
    '''
    Public Sub New()
        MyBase.New()

        _url = ""
    End Sub
    '''
    '''     Creates a link area into the PDF file at the specified location and
    '''     size, with the specified border pen in the current
    '''     <see cref="pdf4net.Graphics.PDFCanvas">canvas</see>. Pen and style can be null references.
    '''
    Public Sub New(ByVal url As String, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal borderPen As PDFPen)
        MyBase.New(left, top, width, height, borderPen)

        ' The address is stored as given, Nothing included; only the parameterless constructor
        ' starts from an empty string.
        _url = url
    End Sub
    '''
    '''     Creates a link area into the PDF file at the specified location and
    '''     size, with the specified border pen in the current
    '''     <see cref="pdf4net.Graphics.PDFCanvas">canvas</see>. Pen and style can be null references.
    '''
    Public Sub New(ByVal url As String, ByVal rect As RectangleF, ByVal borderPen As PDFPen)
        MyBase.New(rect, borderPen)

        _url = url
    End Sub
    '''
    '''     Web address.
    '''
    Public Property URL() As String
        Get
            Return _url
        End Get
        Set(ByVal Value As String)
            _url = Value
        End Set
    End Property
    '''
    '''     Generates the Action dictionary. 
    '''     Inherited classes should override this method.
    '''
    Friend Overrides Function CreateLinkDictionary(ByVal contentsEndOffset As Boolean) As String
        Dim _Position As Integer = CInt(MyBase.ObjectID)

        If contentsEndOffset Then _Position += 1

        ' The address passes through the document's security manager together with the position,
        ' as the remote link does for its path.
        Dim _EncodedUrl As String = PDFSpecificationHelper.CreateTextString(OwnerCanvas.Document.SecurityManager, _Position, 0, Me._url)
        Dim _Sb As New StringBuilder(64)

        ' Unlike the remote link's action text, this string ends without a line feed, so whatever
        ' follows it must bring its own separator.
        _Sb.AppendFormat("/S /URI" + vbLf + "/URI {0}", _EncodedUrl)

        Return _Sb.ToString()
    End Function
End Class
End Namespace
