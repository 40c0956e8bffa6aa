' Describes an image mask whose source is a file name, a stream or an in-memory image. Each
' constructor fills one source and sets the other two to an empty string or Nothing.
Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes.Transparency
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFImageMask
    Inherits PDFBaseImageMask
    ''' <summary>
    ''' These fields are protected so subclasses can read the sources. The setters below never clear
    ''' the other two, so more than one source can be set at once.
    ''' </summary>
    Protected maskFileName As String
    Protected maskStream As System.IO.Stream
    Protected maskImage As Drawing.Image
    Public Sub New(ByVal fileName As String)
        Me.maskFileName = fileName
        Me.maskStream = Nothing
        Me.maskImage = Nothing
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream)
        Me.maskFileName = ""
        Me.maskStream = stream
        Me.maskImage = Nothing
    End Sub

    Public Sub New(ByVal image As Drawing.Image)
        Me.maskFileName = ""
        Me.maskStream = Nothing
        Me.maskImage = image
    End Sub

    Public Property FileName() As String
        Get
            Return maskFileName
        End Get
        Set(ByVal Value As String)
            Me.maskFileName = Value
        End Set
    End Property
    Public Property Stream() As System.IO.Stream
        Get
            Return maskStream
        End Get
        Set(ByVal Value As System.IO.Stream)
            Me.maskStream = Value
        End Set
    End Property
    Public Property Image() As Drawing.Image
        Get
            Return maskImage
        End Get
        Set(ByVal Value As Drawing.Image)
            Me.maskImage = Value
        End Set
    End Property
End Class

End Namespace
