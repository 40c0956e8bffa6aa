Imports System.Drawing

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes

    ''' <summary>
    ''' The rectangles and strings link annotations are written with.
    ''' </summary>
    Friend NotInheritable Class PDFSpecificationHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The /Rect of an annotation: rect is in points from the top left corner of the page (y
        ''' downwards); the result is in page space (y upwards) as lower left and upper right
        ''' corners. A rotation of 90, 180 or 270 degrees turns the box with the page.
        ''' </summary>
        Friend Shared Function CreatePDFRect(ByVal rect As RectangleF, ByVal page As PDFPage, ByVal rotation As Integer) As PDFRect
            Dim pageHeight As Single = 842
            Dim pageWidth As Single = 595
            If page IsNot Nothing Then
                pageHeight = page.Height
                pageWidth = page.Width
            End If
            Dim llx As Single = rect.X
            Dim urx As Single = rect.X + rect.Width
            Dim ury As Single = pageHeight - rect.Y
            Dim lly As Single = ury - rect.Height
            Select Case ((rotation Mod 360) + 360) Mod 360
                Case 90
                    Return New PDFRect(pageHeight - ury, llx, pageHeight - lly, urx)
                Case 180
                    Return New PDFRect(pageWidth - urx, pageHeight - ury, pageWidth - llx, pageHeight - lly)
                Case 270
                    Return New PDFRect(lly, pageWidth - urx, ury, pageWidth - llx)
            End Select
            Return New PDFRect(llx, lly, urx, ury)
        End Function

        ''' <summary>
        ''' The text as a PDF string of the object objectID: literal, or hexadecimal and
        ''' encrypted when the document is secured.
        ''' </summary>
        Friend Shared Function CreateTextString(ByVal securityManager As Security.PDFSecurityManager, ByVal objectID As Integer, ByVal generation As Integer, ByVal text As String) As String
            Return PdfUtils.EncryptString(securityManager, objectID, generation, System.Text.Encoding.UTF8.GetBytes(If(text, "")))
        End Function

        ''' <summary>
        ''' The file name of a file specification (/F) as a PDF string of the object objectID.
        ''' </summary>
        Friend Shared Function CreateFileSpecificationDictionary(ByVal securityManager As Security.PDFSecurityManager, ByVal objectID As Integer, ByVal generation As Integer, ByVal fileName As String) As String
            Return CreateTextString(securityManager, objectID, generation, If(fileName, "").Replace("\", "/"))
        End Function
    End Class

End Namespace
