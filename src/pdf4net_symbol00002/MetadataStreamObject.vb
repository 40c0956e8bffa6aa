' Writes a metadata stream object into a PDF output stream. The schema collection serialises
' itself into an in-memory buffer, the bytes go through the document's security manager when
' metadata encryption applies, and the result is framed by a header with /Type /Metadata, /Subtype
' /XML and /Length, followed by stream and endstream markers. pdf4net_symbol00003 numbers the
' object by ObjectNumber. SaveObject numbers it by objectID, skips objects already saved in the
' current session and records the written size in the document's cross-reference list.
Namespace pdf4net_symbol00002
Friend Class MetadataStreamObject
    Inherits GARSALIX.Components.PDF4NET.PDFObject
    Private metadataDocument As GARSALIX.Components.PDF4NET.PDFDocument
    Private metadataSchemas As GARSALIX.Components.PDF4NET.PDFMetadataSchemas
    ''' <summary>
    ''' Schemas is built against the document passed here, and assigning Document later does not
    ''' rebuild it.
    ''' </summary>
    Friend Sub New(ByVal document As GARSALIX.Components.PDF4NET.PDFDocument)
        metadataSchemas = New GARSALIX.Components.PDF4NET.PDFMetadataSchemas(document)
        metadataDocument = document
    End Sub

    Friend Property Document() As GARSALIX.Components.PDF4NET.PDFDocument
        Get
            Return metadataDocument
        End Get
        Set(ByVal value As GARSALIX.Components.PDF4NET.PDFDocument)
            metadataDocument = value
        End Set
    End Property

    Public ReadOnly Property Schemas() As GARSALIX.Components.PDF4NET.PDFMetadataSchemas
        Get
            Return metadataSchemas
        End Get
    End Property

    ''' <summary>
    ''' Runs the base implementation first, then emits this object, with schema serialisation
    ''' starting from index -1 where SaveObject starts from 0; this path records no cross-reference
    ''' entry.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As IO.Stream, ByRef objectNumber As Integer)
        Dim schemaIndex As Integer = -1
        MyBase.pdf4net_symbol00003(pdfStream, objectNumber)
        Dim str As New Text.StringBuilder(256)
        Dim metadataStream As New IO.MemoryStream
        Schemas.pdf4net_symbol00003(metadataStream, schemaIndex)
        ' A security manager is passed only when the document has one and its EncryptMetadata is
        ' set; otherwise Nothing is passed.
        Dim securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager = If(
        (Document.SecurityManager Is Nothing OrElse Not Document.SecurityManager.EncryptMetadata), Nothing, Document.SecurityManager)
        Dim data As Byte() =
            GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(
            securityManager,
         CInt(Me.ObjectNumber), 0, metadataStream.ToArray)
        metadataStream.Close()
        metadataStream = Nothing
        ' /Length is taken from data, the bytes after EncryptBytes, so it matches what is actually
        ' written between stream and endstream.
        str.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf &
         "/Type /Metadata" &
         ControlChars.Lf & "/Subtype /XML" & ControlChars.Lf & "/Length {1}" & ">>" & ControlChars.Lf & "stream" &
         ControlChars.Lf,
               Me.ObjectNumber, data.Length)
        writeStringToStream(pdfStream, str.ToString())
        pdfStream.Write(data, 0, data.Length)
        writeStringToStream(pdfStream, ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As IO.Stream)
        ' A second call within the same save session writes nothing.
        If IsSaved(doc.GetSaveSessionID()) Then
            Return
        End If

        MyBase.SaveObject(doc, pdfStream)

        Dim str As New Text.StringBuilder(256)
        Dim metadataStream As New IO.MemoryStream
        Dim schemaIndex As Integer = 0
        Schemas.pdf4net_symbol00003(metadataStream, schemaIndex)
        Dim securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager = If(
        (doc.SecurityManager Is Nothing OrElse Not doc.SecurityManager.EncryptMetadata),
        Nothing, doc.SecurityManager)
        Dim data As Byte() =
            GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(
            securityManager,
         CInt(objectID), 0, metadataStream.ToArray)
        metadataStream.Close()
        metadataStream = Nothing
        str.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<<" & ControlChars.Lf &
                         "/Type /Metadata" &
                         ControlChars.Lf & "/Subtype /XML" & ControlChars.Lf & "/Length {1}" & ">>" & ControlChars.Lf &
                         "stream" & ControlChars.Lf,
                         objectID, data.Length)
        ' startPos and endPos bracket header, body and trailer; for objectID 7 with 1200 data
        ' bytes, the header ending in "/Length 1200>>" and "stream", plus the 1200 bytes, plus the
        ' endstream trailer make up the size handed to UpdateCrossRefList.
        Dim startPos As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, str)
        pdfStream.Write(data, 0, data.Length)
        WriteObjectToStream(pdfStream,
                            ControlChars.Lf & "endstream" & ControlChars.Lf & "endobj" & ControlChars.Lf)
        Dim endPos As Long = pdfStream.Position
        doc.UpdateCrossRefList(objectID, endPos - startPos)
    End Sub
End Class

End Namespace
