' Describes one PDF signature dictionary and writes it as an indirect object of type /Sig, with
' signer details taken from its public properties and a certificate with a private key required at
' save time. Two save paths build the same text in a StringBuilder. pdf4net_symbol00003 writes
' straight to a stream and records offsets as absolute stream positions. SaveObject records them
' relative to the start of the object's text and reports the written length to the cross-reference
' list. Both leave a blank /ByteRange array and a /Contents value built from signatureSize zero
' bytes, record where each lies, and register the object in the document's Signatures.
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Security
    <ComVisible(True)> _
    Public Class PDFDigitalSignature
        Inherits PDFObject

        ''' <summary>
        ''' Parent that pdf4net_symbol00003 uses for its SecurityManager and Signatures; SaveObject
        ''' uses its doc argument instead.
        ''' </summary>
        Protected document As PDFDocument

        ''' <summary>
        ''' Byte count of the zero buffer reserved as /Contents in both save paths; nothing shown
        ''' changes signatureSize from 2048.
        ''' </summary>
        Friend ReadOnly Property SignatureLength() As Integer
            Get
                Return signatureSize
            End Get
        End Property

        Dim signatureSize As Integer = 2048

        Friend Property ParentDocument() As PDFDocument
            Get
                Return document
            End Get
            Set(ByVal Value As PDFDocument)
                document = Value
            End Set
        End Property

        Dim signLocation As String = ""
        ''' <summary>
        ''' The location of the signing.
        ''' </summary>
        Public Property Location() As String
            Get
                Return signLocation
            End Get
            Set(ByVal value As String)
                signLocation = value
            End Set
        End Property

        Dim signReason As String = ""
        ''' <summary>
        ''' The reason of the signing.
        ''' </summary>
        Public Property Reason() As String
            Get
                Return signReason
            End Get
            Set(ByVal value As String)
                signReason = value
            End Set
        End Property

        ''' <summary>
        ''' The Certificate setter also fills this, so a Name set before Certificate is replaced,
        ''' while one set after it stands.
        ''' </summary>
        Dim signName As String = ""
        ''' <summary>
        ''' The name of the signer.
        ''' </summary>
        Public Property Name() As String
            Get
                Return signName
            End Get
            Set(ByVal value As String)
                signName = value
            End Set
        End Property

        Dim signContactInfo As String = ""
        ''' <summary>
        ''' The contact information for the signer.
        ''' </summary>
        Public Property ContactInfo() As String
            Get
                Return signContactInfo
            End Get
            Set(ByVal value As String)
                signContactInfo = value
            End Set
        End Property

        Dim cert As X509Certificate2
        ''' <summary>
        ''' The signer certificate.
        ''' </summary>
        Public Property Certificate() As X509Certificate2
            Get
                Return cert
            End Get
            Set(ByVal value As X509Certificate2)
                cert = value
                ' The certificate's e-mail name overwrites any earlier Name; with no e-mail name
                ' GetNameInfo gives an empty string, which later drops /Name. Setting Nothing
                ' leaves the current name untouched.
                If cert IsNot Nothing Then
                    signName = cert.GetNameInfo(X509NameType.EmailName, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Captured when the object is created, not when it is saved, so /M carries construction
        ''' time however late the save happens.
        ''' </summary>
        Dim signDate As DateTime = DateTime.Now

        Friend ReadOnly Property SigningDate() As DateTime
            Get
                Return signDate
            End Get
        End Property

        Friend Property ObjectStartOffset() As Long
        ''' <summary>
        ''' Filled by both save paths, but measured differently: an absolute stream position in
        ''' pdf4net_symbol00003, a character count from the start of this object's text in
        ''' SaveObject.
        ''' </summary>
        Friend Property ByteRangeOffset() As Long

        Friend Property ContentsStartOffset() As Long
        Friend Property ContentsEndOffset() As Long

        ''' <summary>
        ''' Both certificate checks come before the already-saved test, so even a repeat call on the
        ''' same stream throws if the certificate was cleared or has no private key.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef bytesLength As Integer)
            If cert Is Nothing Then Throw New PDFException("The digital signature's Certificate property can not be null.")
            If cert.PrivateKey Is Nothing Then Throw New PDFException("The certificate used for signing the PDF document does not include a private key.")
            ' Rewriting is skipped only when the last save went to this same stream object; a
            ' different stream gets a full copy.
            If isObjectSaved AndAlso (lastSaveObjectStream Is stream) Then Return

            MyBase.pdf4net_symbol00003(stream, bytesLength)

            Dim BuilderObject As New StringBuilder

            BuilderObject.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf &
                                       "/Type /Sig" & vbLf &
                                       "/Filter /Adobe.PPKMS" & vbLf &
                                       "/SubFilter /adbe.pkcs7.sha1" & vbLf,
                                       objectID)
            ' Taken before the ByteRange text is appended, so it points at the slash of
            ' /ByteRange; adding stream.Position works because this method writes nothing to the
            ' stream until the whole builder is written.
            ByteRangeOffset = stream.Position + BuilderObject.Length

            ' The array is blank spaces of fixed width, so anything put in its place must fit
            ' between the brackets without changing the object's length, or the recorded /Contents
            ' offsets would no longer match.
            BuilderObject.Append("/ByteRange [                                ]" & vbLf)

            Dim sLocation As String

            ' Each optional entry is written only when its text is non-empty; VB compares Nothing
            ' as equal to "", so Nothing also omits it. The text passes through
            ' pdf4net_symbol00001, then dwe with the SecurityManager, this object's ID and 0.
            If signLocation <> "" Then
                sLocation = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signLocation))
                BuilderObject.AppendFormat("/Location {0}" & vbLf, sLocation)
            End If
            Dim sReason As String

            If signReason <> "" Then
                sReason = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signReason))
                BuilderObject.AppendFormat("/Reason {0}" & vbLf, sReason)
            End If
            Dim sName As String
            If signName <> "" Then
                sName = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signName))
                BuilderObject.AppendFormat("/Name {0}" & vbLf, sName)
            End If

            Dim sContactInfo As String
            If signContactInfo <> "" Then
                sContactInfo = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signContactInfo))
                BuilderObject.AppendFormat("/ContactInfo {0}" & vbLf, sContactInfo)
            End If
            ' /M is always written, so document must be set through ParentDocument first;
            ' otherwise document.SecurityManager fails with a NullReferenceException even when
            ' every optional field is empty.
            Dim sDate As String = PdfCore.PdfUtils.FormatPdfDate(signDate)
            sDate = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(sDate))
            BuilderObject.AppendFormat("/M {0}" & vbLf, sDate)

            ' The placeholder is a zero-filled array of signatureSize bytes turned into text by
            ' pdf4net_symbol00001 with False; its length fixes how much room the /Contents value
            ' takes.
            Dim pdfSign As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(New Byte(signatureSize - 1) {}, False)

            BuilderObject.Append("/Contents ")
            ' Start and end bracket exactly the placeholder text: with the stream at 1000 and the
            ' builder at 400 characters after "/Contents ", the start is 1400 and the end is 1400
            ' plus the placeholder's length.
            ContentsStartOffset = stream.Position + BuilderObject.Length
            BuilderObject.AppendFormat("{0}", pdfSign)
            ContentsEndOffset = stream.Position + BuilderObject.Length

            BuilderObject.Append(vbLf + ">>" + vbLf + "endobj" + vbLf)
            writeStringToStream(stream, BuilderObject.ToString)

            ' Registered under its object ID only after the text has been written.
            document.Signatures(objectID) = Me
        End Sub

        ''' <summary>
        ''' Skips cross-reference output only when it already went to this same stream; otherwise
        ''' defers entirely to the base class.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal stream As Stream)
            If isXrefSaved AndAlso (lastSaveXrefStream Is stream) Then Return

            MyBase.pdf4net_symbol00004(stream)
        End Sub

        ''' <summary>
        ''' Session-based save path: same checks and text as pdf4net_symbol00003, but the duplicate
        ''' test uses the document's save session ID and output goes through WriteObjectToStream.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If cert Is Nothing Then Throw New PDFException("The digital signature's Certificate property can not be null.")
            If cert.PrivateKey Is Nothing Then Throw New PDFException("The certificate used for signing the PDF document does not include a private key.")
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub

            MyBase.SaveObject(doc, pdfStream)

            Dim BuilderObject As New StringBuilder

            BuilderObject.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf &
                                       "/Type /Sig" & vbLf &
                                       "/Filter /Adobe.PPKMS" & vbLf &
                                       "/SubFilter /adbe.pkcs7.sha1" & vbLf,
                                       objectID)
            ' No stream position is added here, so this offset and the /Contents offsets count
            ' from the first character of this object's text; the object's start position must be
            ' added to find them in the file.
            ByteRangeOffset = BuilderObject.Length

            BuilderObject.Append("/ByteRange [                                ]" & vbLf)

            Dim sLocation As String

            If signLocation <> "" Then
                sLocation = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signLocation))
                BuilderObject.AppendFormat("/Location {0}" & vbLf, sLocation)
            End If
            Dim sReason As String

            If signReason <> "" Then
                sReason = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signReason))
                BuilderObject.AppendFormat("/Reason {0}" & vbLf, sReason)
            End If
            Dim sName As String
            If signName <> "" Then
                sName = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signName))
                BuilderObject.AppendFormat("/Name {0}" & vbLf, sName)
            End If

            Dim sContactInfo As String
            If signContactInfo <> "" Then
                sContactInfo = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(signContactInfo))
                BuilderObject.AppendFormat("/ContactInfo {0}" & vbLf, sContactInfo)
            End If
            Dim sDate As String = PdfCore.PdfUtils.FormatPdfDate(signDate)

            sDate = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(sDate))
            BuilderObject.AppendFormat("/M {0}" & vbLf, sDate)

            Dim pdfSign As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(New Byte(signatureSize - 1) {}, False)

            BuilderObject.Append("/Contents ")
            ContentsStartOffset = BuilderObject.Length
            BuilderObject.AppendFormat("{0}", pdfSign)
            ContentsEndOffset = BuilderObject.Length

            BuilderObject.Append(vbLf + ">>" + vbLf + "endobj" + vbLf)

            ' The positions before and after writing give the object's written length for
            ' UpdateCrossRefList; for example, 5000 before and 7300 after reports 2300.
            Dim pos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, BuilderObject)

            Dim len As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, len - pos)
            doc.Signatures(objectID) = Me
        End Sub
    End Class
End Namespace
