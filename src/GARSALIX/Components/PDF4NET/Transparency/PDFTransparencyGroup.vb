' Writes a transparency group dictionary, /Type /Group /S /Transparency, whose /I entry reflects
' IsIsolated. SavePDFObject writes straight to the stream after the base call. SaveObject skips
' objects already saved for the current session and records the written length through
' UpdateCrossRefList.
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Transparency
Friend Class PDFTransparencyGroup
    Inherits PDFObject
    Protected isolated As Boolean = False
    Public Sub New()

    End Sub
    Public Property IsIsolated() As Boolean
        Get
            Return isolated
        End Get
        Set(ByVal Value As Boolean)
            isolated = Value
        End Set
    End Property
    Protected Friend Overrides Sub SavePDFObject(ByVal document As PDFDocument, _
                    ByVal outputStream As Stream, ByRef objID As Integer)
        MyBase.SaveObject(outputStream, objID)
        Dim builder As New StringBuilder
        ' Boolean.ToString gives True or False, which is lowered to the PDF keywords true and
        ' false. For object 7 when isolated, the output is "7 0 obj<</Type /Group /S /Transparency
        ' /I true>>".
        builder.AppendFormat("{0} 0 obj<</Type /Group /S /Transparency /I {1}>>" & vbLf & "endobj" & vbLf, _
                            objectID, isolated.ToString(Globalization.CultureInfo.InvariantCulture).ToLower)

        writeStringToStream(outputStream, builder.ToString)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        If IsSaved(doc.GetSaveSessionID()) Then Exit Sub

        MyBase.SaveObject(doc, pdfStream)

        Dim builder As New StringBuilder
        builder.AppendFormat("{0} 0 obj<</Type /Group /S /Transparency /I {1}>>" & vbLf & "endobj" & vbLf, _
                            objectID, isolated.ToString(Globalization.CultureInfo.InvariantCulture).ToLower)

        ' The byte length between the positions before and after the write goes to
        ' UpdateCrossRefList.
        Dim length1 As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, builder)
        Dim length2 As Long = pdfStream.Position
        doc.UpdateCrossRefList(objectID, length2 - length1)
    End Sub

End Class
End Namespace
