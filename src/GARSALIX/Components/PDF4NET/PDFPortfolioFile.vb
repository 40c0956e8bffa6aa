' Writes one portfolio file entry as a PDF dictionary of subtype /MCD. The dictionary names the
' file, gives the description as /CT and points through a /D file specification at a
' PDFPortfolioContent object. Every save-time pass forwards to the content when it is present. ID
' assignment and saving run on the content before this object, so the content has its object
' number when this dictionary refers to it. One save path reads the document from the Document
' property. The other takes the document as an argument, skips objects already saved and records a
' cross-reference length.
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET
Friend Class PDFPortfolioFile
    Inherits PDFObject
    ''' <summary>
    ''' This must be set before the stream-and-ID SaveObject runs, because that method reads its
    ''' SecurityManager for every string. The other SaveObject uses its doc argument instead.
    ''' </summary>
    Protected theDocument As PDFDocument
    Protected theContent As PDFPortfolioContent
    Protected theFileName As String = ""
    Protected theDescription As String = ""
    Public Sub New()
        ' A content object exists from construction. Assigning Nothing to PortfolioContent makes
        ' every pass skip it and leaves out the /D entry.
        theContent = New PDFPortfolioContent
    End Sub
    Public Property FileName() As String
        Get
            Return theFileName
        End Get
        Set(ByVal Value As String)
            theFileName = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return theDescription
        End Get
        Set(ByVal Value As String)
            theDescription = Value
        End Set
    End Property
    Public Property Document() As PDFDocument
        Get
            Return theDocument
        End Get
        Set(ByVal Value As PDFDocument)
            theDocument = Value
        End Set
    End Property
    Public Property PortfolioContent() As PDFPortfolioContent
        Get
            Return theContent
        End Get
        Set(ByVal Value As PDFPortfolioContent)
            theContent = Value
        End Set
    End Property

    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        If theContent IsNot Nothing Then
            theContent.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    Friend Overrides Sub CollectReferencedFonts(ByRef resourceObjects As Integer)
        If theContent IsNot Nothing Then
            theContent.CollectReferencedFonts(resourceObjects)
        End If

        MyBase.CollectReferencedFonts(resourceObjects)
    End Sub

    ''' <summary>
    ''' The content takes its ID from the shared ByRef counter before this object's base call does,
    ''' so its ObjectID is ready for the /EF reference written later.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If theContent IsNot Nothing Then
            theContent.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Friend Overrides Sub SaveObject(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
        If theContent IsNot Nothing Then
            theContent.Document = theDocument
            theContent.SaveObject(outputStream, objID)
        End If
        MyBase.SaveObject(outputStream, objID)

        Dim builder As New StringBuilder
        ' For objectID 12 the text starts with "12 0 obj", a newline, "<<", a newline and "/S
        ' /MCD". The generation number is always 0.
        builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/S /MCD" & vbLf, objectID)
        ' The name is encoded as UTF-16 big-endian behind a U+FEFF byte order mark. It is then
        ' passed through the encryptor keyed by this object's number and generation 0. An empty
        ' name leaves out /N.
        If theFileName <> "" Then builder.AppendFormat("/N {0}" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(theDocument.SecurityManager, CInt(objectID), 0, Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & theFileName)))
        ' The description is written as /CT in ASCII, so characters outside that range become
        ' question marks. An empty description is left out.
        If theDescription <> "" Then builder.AppendFormat("/CT {0}" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(theDocument.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(theDescription)))
        ' /P is always written, carrying the fixed text TEMPACCESS as /TF.
        builder.AppendFormat("/P <</TF {0} >>" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(theDocument.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes("TEMPACCESS")))
        ' The file specification repeats the file name, which holds only the byte order mark when
        ' the name is empty. Its /EF /F entry is an indirect reference, such as "13 0 R", to the
        ' content's object.
        If theContent IsNot Nothing Then builder.AppendFormat("/D <</Type /Filespec /F {0} /EF <</F {1} 0 R>> >>" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(theDocument.SecurityManager, CInt(objectID), 0, Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & theFileName)), DirectCast(theContent, PDFBaseObject).ObjectID)
        builder.Append(">>" & vbLf & "endobj" & vbLf)
        writeStringToStream(outputStream, builder.ToString)
    End Sub
    Friend Overrides Sub SaveReferencedResources(ByVal outputStream As System.IO.Stream)
        If theContent IsNot Nothing Then
            theContent.SaveReferencedResources(outputStream)
        End If

        MyBase.SaveReferencedResources(outputStream)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' Returns at once when IsSaved reports true for doc.NextObjectID, leaving both the content
        ' and this dictionary unwritten for this call.
        If IsSaved(doc.NextObjectID) Then Exit Sub

        If theContent IsNot Nothing Then
            theContent.SaveObject(doc, pdfStream)
        End If
        MyBase.SaveObject(doc, pdfStream)

        Dim builder As New StringBuilder
        builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/S /MCD" & vbLf, objectID)
        If theFileName <> "" Then builder.AppendFormat("/N {0}" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & theFileName)))
        If theDescription <> "" Then builder.AppendFormat("/CT {0}" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(theDescription)))
        builder.AppendFormat("/P <</TF {0} >>" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes("TEMPACCESS")))
        If theContent IsNot Nothing Then builder.AppendFormat("/D <</Type /Filespec /F {0} /EF <</F {1} 0 R>> >>" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & theFileName)), DirectCast(theContent, PDFBaseObject).ObjectID)
        builder.Append(">>" & vbLf & "endobj" & vbLf)
        ' The stream positions around the write give the byte count for the cross-reference entry.
        ' For example, 1000 before and 1180 after records 180.
        Dim length1 As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, builder)
        Dim length2 As Long = pdfStream.Position

        doc.AddCrossReferenceEntry(objectID, length2 - length1)
    End Sub
End Class
End Namespace
