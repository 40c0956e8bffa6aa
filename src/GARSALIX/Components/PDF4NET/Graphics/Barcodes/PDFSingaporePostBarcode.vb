' A Singapore Post barcode that adds only constructors to PDFRM4SCCBarcode, so its validation,
' encoding and drawing all come from that class.
Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

#Region "PDFSingaporePostBarcode"
    ''' <summary>
    ''' Represents a SingaporePostBarcode
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSingaporePostBarcode
        Inherits PDFRM4SCCBarcode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub

        Public Sub New(ByVal data As String)
            ' Places the barcode at (0, 0).
            Me.New(data, 0F, 0F)
        End Sub
    End Class
#End Region

End Namespace
