' Writes a portfolio media reference as a PDF dictionary of subtype /MR. The dictionary may name
' itself, points with /C at a PDFPortfolioFile and may carry playback settings under /P /BE. The
' referenced file is handled first in every pass except first-page assignment, where the base call
' runs first. As a result, the file is numbered and written before this dictionary refers to it.
' One save path takes the document from the Document property. The other takes it as an argument,
' skips objects already saved and records a cross-reference length.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET
Friend Class PDFPortfolioReference
    Inherits PDFObject

    Protected theDocument As PDFDocument
    Protected theReferencedObject As PDFPortfolioFile
    Private controllerVisible As Boolean
    ''' <summary>
    ''' This defaults to 0. With the &gt;= 0 test below, /P is written unless the duration is set
    ''' negative and the controller is hidden.
    ''' </summary>
    Private playDuration As Single
    Protected theName As String = ""

    Public Sub New()
        ' A new reference starts with its own empty PDFPortfolioFile. Setting ReferencedObject to
        ' Nothing drops /C and the nested passes.
        theReferencedObject = New PDFPortfolioFile
        controllerVisible = False
    End Sub

    Public Property Name() As String
        Get
            Return theName
        End Get
        Set(ByVal Value As String)
            theName = Value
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
    Public Property ReferencedObject() As PDFPortfolioFile
        Get
            Return theReferencedObject
        End Get
        Set(ByVal Value As PDFPortfolioFile)
            theReferencedObject = Value
        End Set
    End Property
    Public Property ShowController() As Boolean
        Get
            Return controllerVisible
        End Get
        Set(ByVal Value As Boolean)
            controllerVisible = Value
        End Set
    End Property
    Public Property Duration() As Single
        Get
            Return playDuration
        End Get
        Set(ByVal Value As Single)
            playDuration = Value
        End Set
    End Property

    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)

        If theReferencedObject IsNot Nothing Then
            theReferencedObject.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    Friend Overrides Sub CollectReferencedFonts(ByRef resourceObjects As Integer)
        If theReferencedObject IsNot Nothing Then
            theReferencedObject.CollectReferencedFonts(resourceObjects)
        End If

        MyBase.CollectReferencedFonts(resourceObjects)
    End Sub

    Friend Overrides Sub SaveObject(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
        If theReferencedObject IsNot Nothing Then
            ' Hands the document to the referenced file, which in turn hands it to its content.
            ' This way one Document setting reaches the whole chain before any string is
            ' encrypted.
            theReferencedObject.Document = theDocument
            theReferencedObject.SaveObject(outputStream, objID)
        End If
        MyBase.SaveObject(outputStream, objID)

        Dim builder As New StringBuilder
        builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/S /MR" & vbLf, objectID)
        ' Uses the same UTF-16 big-endian, byte-order-marked and encrypted form as the file's /N.
        ' An empty name leaves the entry out.
        If theName <> "" Then builder.AppendFormat("/N {0}" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(theDocument.SecurityManager, CInt(objectID), 0, Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & theName)))
        If theReferencedObject IsNot Nothing Then builder.AppendFormat("/C {0} 0 R" & vbLf, DirectCast(theReferencedObject, PDFBaseObject).ObjectID)
        ' With the controller hidden and Duration 0, the output is "/P <</BE <</D <</S /F>>>>>>".
        ' With the controller shown and Duration -1, /C true is followed by a timed /D with /V -1.
        If controllerVisible OrElse playDuration >= 0.0F Then
            builder.Append("/P <</BE <<")
            If controllerVisible Then builder.Append("/C true")
            If playDuration = 0.0F Then
                builder.Append("/D <</S /F>>")
            Else
                ' InvariantCulture keeps a period as the decimal mark. The 0.#### format rounds to
                ' at most four decimals, so 2.5 prints as 2.5 and 1.23456 prints as 1.2346.
                builder.AppendFormat(CultureInfo.InvariantCulture, "/D <</S /T /T <</S /S /V {0:0.####}>>>>", playDuration)
            End If
            builder.Append(">>>>" & vbLf)
        End If

        builder.Append(">>" & vbLf & "endobj" & vbLf)
        writeStringToStream(outputStream, builder.ToString)
    End Sub

    Friend Overrides Sub SaveReferencedResources(ByVal outputStream As System.IO.Stream)
        If theReferencedObject IsNot Nothing Then
            theReferencedObject.SaveReferencedResources(outputStream)
        End If

        MyBase.SaveReferencedResources(outputStream)
    End Sub

    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        ' The referenced file, and through it its content, take IDs from the shared counter before
        ' this object does.
        If theReferencedObject IsNot Nothing Then
            theReferencedObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' Returns at once when IsSaved reports true for doc.NextObjectID. In this path the
        ' document comes from doc, not from the Document property.
        If IsSaved(doc.NextObjectID) Then Exit Sub

        If theReferencedObject IsNot Nothing Then
            theReferencedObject.SaveObject(doc, pdfStream)
        End If
        MyBase.SaveObject(doc, pdfStream)

        Dim builder As New StringBuilder
        builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/S /MR" & vbLf, objectID)
        If theName <> "" Then builder.AppendFormat("/N {0}" & vbLf, Encryption.PDFStringEncryptor.EncryptBytes(doc.SecurityManager, CInt(objectID), 0, Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & theName)))
        If theReferencedObject IsNot Nothing Then builder.AppendFormat("/C {0} 0 R" & vbLf, DirectCast(theReferencedObject, PDFBaseObject).ObjectID)
        If controllerVisible OrElse playDuration >= 0.0F Then
            builder.Append("/P <</BE <<")
            If controllerVisible Then builder.Append("/C true")
            If playDuration = 0.0F Then
                builder.Append("/D <</S /F>>")
            Else
                builder.AppendFormat(CultureInfo.InvariantCulture, "/D <</S /T /T <</S /S /V {0:0.####}>>>>", playDuration)
            End If
            builder.Append(">>>>" & vbLf)
        End If

        builder.Append(">>" & vbLf & "endobj" & vbLf)
        ' The byte length of the written object, measured from the stream positions, is recorded
        ' against objectID.
        Dim length1 As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, builder)
        Dim length2 As Long = pdfStream.Position

        doc.AddCrossReferenceEntry(objectID, length2 - length1)
    End Sub
End Class
End Namespace
