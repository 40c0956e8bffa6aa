' Defines three types used when writing a PDF: an argument carrier for save-progress events, a
' viewer-preferences dictionary and the document information dictionary. Each dictionary type
' builds its text in a StringBuilder as an 'N 0 obj' header, a '<<…>>' body and 'endobj', then
' writes it to the output stream. In SaveObject, each also reports the object ID and the byte
' count written to the owning PDFDocument through UpdateCrossRefList. The information dictionary
' has two save paths: PrepareForSave uses the document stored at construction and records no
' cross-reference entry. SaveObject uses the document passed in, returns early if the object was
' already saved in the current session, and records its length. Both paths rebuild the producer
' string and pass every value through the document's security manager.
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET

''' <summary>
''' Payload for save-progress notifications; the value is stored exactly as passed, with no range
''' check, so any scale or clamping belongs to the code that raises the event.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class SaveProgressEventArgs
    Inherits EventArgs
    Private m_Progress As Single
    Public Sub New(ByVal progress As Single)
        m_Progress = progress
    End Sub
    Public ReadOnly Property Progress() As Single
        Get
            Return m_Progress
        End Get
    End Property
End Class

''' <summary>
''' Holds viewer flags and layout choices; the constructor is Friend, so instances are created only
''' inside this assembly.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFViewerPreferences
    Inherits PDFBaseObject
    Private m_HideToolbar As Boolean = False
    Private m_HideMenubar As Boolean = False
    Private m_HideWindowUI As Boolean = False
    Private m_FitWindow As Boolean = False
    Private m_CenterWindow As Boolean = False
    Private m_DisplayDocTitle As Boolean = False
    Private m_PageLayout As PageLayout = PageLayout.SinglePage
    Private m_DisplayMode As DisplayMode = DisplayMode.DisplayNone
    ''' <summary>
    ''' Starts True and is cleared by the PageLayout setter, so other code can tell an explicitly
    ''' chosen layout from the SinglePage default.
    ''' </summary>
    Private m_IsDefaultLayout As Boolean = True

    Friend Sub New()
    End Sub

    Public Property HideToolbar() As Boolean
        Get
            Return m_HideToolbar
        End Get
        Set(ByVal value As Boolean)
            m_HideToolbar = value
        End Set
    End Property

    Public Property HideMenubar() As Boolean
        Get
            Return m_HideMenubar
        End Get
        Set(ByVal value As Boolean)
            m_HideMenubar = value
        End Set
    End Property

    Public Property HideWindowUI() As Boolean
        Get
            Return m_HideWindowUI
        End Get
        Set(ByVal value As Boolean)
            m_HideWindowUI = value
        End Set
    End Property

    Public Property FitWindow() As Boolean
        Get
            Return m_FitWindow
        End Get
        Set(ByVal value As Boolean)
            m_FitWindow = value
        End Set
    End Property

    Public Property CenterWindow() As Boolean
        Get
            Return m_CenterWindow
        End Get
        Set(ByVal value As Boolean)
            m_CenterWindow = value
        End Set
    End Property

    Public Property DisplayDocTitle() As Boolean
        Get
            Return m_DisplayDocTitle
        End Get
        Set(ByVal value As Boolean)
            m_DisplayDocTitle = value
        End Set
    End Property

    Public Property IsPageLayoutDefault() As Boolean
        Get
            Return m_IsDefaultLayout
        End Get
        Set(ByVal value As Boolean)
            m_IsDefaultLayout = value
        End Set
    End Property

    Public Property PageLayout() As PageLayout
        Get
            Return m_PageLayout
        End Get
        Set(ByVal value As PageLayout)
            m_PageLayout = value
            ' Any assignment counts as explicit, even of the current value: setting SinglePage on
            ' a fresh object leaves PageLayout unchanged but turns IsPageLayoutDefault from True
            ' to False. It can be set back through IsPageLayoutDefault.
            m_IsDefaultLayout = False
        End Set
    End Property

    Public Property DisplayMode() As DisplayMode
        Get
            Return m_DisplayMode
        End Get
        Set(ByVal value As DisplayMode)
            m_DisplayMode = value
        End Set
    End Property

    ''' <summary>
    ''' Renders only the six boolean flags as PDF name/boolean pairs, each ending in a line feed;
    ''' PageLayout and DisplayMode are not part of this text. With all flags at their defaults the
    ''' result begins '&lt;&lt;/HideToolbar false', because nothing separates the opening delimiter
    ''' from the first key, and it ends with '/DisplayDocTitle false', a line feed, '&gt;&gt;' and a
    ''' line feed.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder(128)
        sb.Append("<<")

        If HideToolbar = True Then
            sb.Append("/HideToolbar true" & ControlChars.Lf)
        Else
            sb.Append("/HideToolbar false" & ControlChars.Lf)
        End If
        If HideMenubar = True Then
            sb.Append("/HideMenubar true" & ControlChars.Lf)
        Else
            sb.Append("/HideMenubar false" & ControlChars.Lf)
        End If
        If HideWindowUI = True Then
            sb.Append("/HideWindowUI true" & ControlChars.Lf)
        Else
            sb.Append("/HideWindowUI false" & ControlChars.Lf)
        End If
        If FitWindow = True Then
            sb.Append("/FitWindow true" & ControlChars.Lf)
        Else
            sb.Append("/FitWindow false" & ControlChars.Lf)
        End If
        If CenterWindow = True Then
            sb.Append("/CenterWindow true" & ControlChars.Lf)
        Else
            sb.Append("/CenterWindow false" & ControlChars.Lf)
        End If
        If DisplayDocTitle = True Then
            sb.Append("/DisplayDocTitle true" & ControlChars.Lf)
        Else
            sb.Append("/DisplayDocTitle false" & ControlChars.Lf)
        End If
        sb.Append(">>" & ControlChars.Lf)
        Return sb.ToString()
    End Function

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        Dim sb As New System.Text.StringBuilder(32)
        ' Produces headers such as '12 0 obj' followed by a line feed; the generation number
        ' written here is always 0.
        sb.AppendFormat("" & "{0}" & " 0 obj" & ControlChars.Lf, objectID)
        sb.Append(ToString())
        sb.Append("endobj" & ControlChars.Lf)
        ' Reading the position before and after the write makes the length passed to
        ' UpdateCrossRefList equal the bytes WriteObjectToStream actually emitted. The stream's
        ' Position must be readable and must advance with each write.
        Dim xPosStart As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        Dim xPosEnd As Long = pdfStream.Position
        doc.UpdateCrossRefList(objectID, xPosEnd - xPosStart)
    End Sub
End Class

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFDocumentInformation
    Inherits PDFObject

    Private m_Title As String = ""
    Private m_Author As String = ""
    Private m_Subject As String = ""
    Private m_Keywords As String = ""
    Private m_Creator As String = ""
    Private m_Producer As String = ""
    Private m_CreationDate As Date
    Private m_ModDate As Date
    ''' <summary>
    ''' Custom entries added by callers. At save time each key and value is cast to String, and the
    ''' keys become PDF names through ConvertName.
    ''' </summary>
    Private m_Metadata As Hashtable = New Hashtable()
    Private doc_ As PDFDocument
    Friend Property Document() As PDFDocument
        Get
            Return doc_
        End Get
        Set(ByVal value As PDFDocument)
            doc_ = value
        End Set
    End Property
    Friend Sub New(ByVal document As PDFDocument)
        Dim PDF4NETVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version()
        Dim Version As String = String.Format("{0}.{1}.{2}.{3}", PDF4NETVersion.Major, PDF4NETVersion.Minor, PDF4NETVersion.Build, PDF4NETVersion.Revision)
        m_Producer = "PDF4NET " & Version & " (http://www.pdfvendor.example/)"
        m_Creator = m_Producer

        Me.Document = document
        m_CreationDate = Date.Now
        m_ModDate = m_CreationDate
    End Sub

    Public Property Author() As String
        Get
            Return m_Author
        End Get
        Set(ByVal value As String)
            m_Author = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return m_Subject
        End Get
        Set(ByVal value As String)
            m_Subject = value
        End Set
    End Property

    Public Property Keywords() As String
        Get
            Return m_Keywords
        End Get
        Set(ByVal value As String)
            m_Keywords = value
        End Set
    End Property

    Public Property Creator() As String
        Get
            Return m_Creator
        End Get
        Set(ByVal value As String)
            m_Creator = value
        End Set
    End Property

    Public ReadOnly Property Producer() As String
        Get
            Return m_Producer
        End Get
    End Property

    ''' <summary>
    ''' A value set here does not reach the output: both PrepareForSave and SaveObject rebuild the
    ''' producer string before writing.
    ''' </summary>
    Friend Sub SetProducer(ByVal value As String)
        m_Producer = value
    End Sub

    Public Property CreationDate() As Date
        Get
            Return m_CreationDate
        End Get
        Set(ByVal value As Date)
            m_CreationDate = value
        End Set
    End Property

    Public Property ModDate() As Date
        Get
            Return m_ModDate
        End Get
        Set(ByVal value As Date)
            m_ModDate = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live table, not a copy, so entries callers add after construction are written at
    ''' the next save.
    ''' </summary>
    Public ReadOnly Property CustomProperties() As Hashtable
        Get
            Return m_Metadata
        End Get
    End Property

    Private xmpInfo As System.Xml.XmlDocument = Nothing
    ''' <summary>
    ''' Stays Nothing until SetXMPMetadata is called; neither save path in this class writes it.
    ''' </summary>
    Public ReadOnly Property XMPMetadata() As System.Xml.XmlDocument
        Get
            Return xmpInfo
        End Get
    End Property

    Friend Sub SetXMPMetadata(ByVal value As System.Xml.XmlDocument)
        xmpInfo = value
    End Sub

    ''' <summary>
    ''' Writes the dictionary using the Document captured at construction, so Document must be
    ''' non-null. The base call runs before any text is built. The text goes out through
    ''' writeStringToStream with no position tracking and no cross-reference update, unlike
    ''' SaveObject.
    ''' </summary>
    Friend Overrides Sub PrepareForSave(ByVal outputStream As System.IO.Stream, ByRef gState As Integer)
        MyBase.PrepareForSave(outputStream, gState)
        Dim PDF4NETVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version()
        Dim Version As String = String.Format("{0}.{1}.{2}.{3}", PDF4NETVersion.Major, PDF4NETVersion.Minor, PDF4NETVersion.Build, PDF4NETVersion.Revision)
        m_Producer = "PDF4NET " & Version & " (http://www.pdfvendor.example/)"
        ' The dates are formatted as PDF date strings and then go through the same UTF-16
        ' conversion and GetSecureString call as the text fields.
        Dim creationDateStr As String = PdfCore.PdfUtils.FormatPdfDate(m_CreationDate)
        Dim modDateStr As String = PdfCore.PdfUtils.FormatPdfDate(m_ModDate)
        Dim sb As New StringBuilder
        sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
        ' Chr(47) is the slash that starts each PDF name. Each value is converted to UTF-16 and
        ' passed to GetSecureString along with the security manager, this object's number and
        ' generation 0. Title, Author, Keywords, Subject, Creator, Producer, CreationDate and
        ' ModDate are always written, even when empty.
        sb.AppendFormat(Chr(47) & "Title {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Title)))
        sb.AppendFormat(Chr(47) & "Author {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Author)))
        sb.AppendFormat(Chr(47) & "Keywords {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Keywords)))
        sb.AppendFormat(Chr(47) & "Subject {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Subject)))
        sb.AppendFormat(Chr(47) & "Creator {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Creator)))
        sb.AppendFormat(Chr(47) & "Producer {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Producer)))
        sb.AppendFormat(Chr(47) & "CreationDate {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(creationDateStr)))
        sb.AppendFormat(Chr(47) & "ModDate {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(modDateStr)))

        ' Schemas are visited in index order, and only those flagged StoreSchemaInDocInfo
        ' contribute. Each of their properties becomes one extra key after the fixed eight.
        For i As Int32 = 0 To Document.MetadataSchemas.Count - 1
            Dim schema As PDFMetadataSchema = Document.MetadataSchemas(i)
            If schema.StoreSchemaInDocInfo Then
                For Each aa As DictionaryEntry In schema.Properties
                    sb.AppendFormat(Chr(47) & "{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(CType(aa.Key, String)), PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(CType(aa.Value, String))))
                Next
            End If
        Next

        ' Custom entries come last. Hashtable enumeration order is unspecified, so their order in
        ' the output can vary. A key that matches a standard or schema key is written again rather
        ' than replacing the earlier entry.
        For Each de As DictionaryEntry In m_Metadata
            sb.AppendFormat(Chr(47) & "{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(CType(de.Key, String)), PdfUtils.PdfStringUtil.GetSecureString(Document.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(CType(de.Value, String))))
        Next
        sb.Append(">>" & vbLf & "endobj" & vbLf)

        writeStringToStream(outputStream, sb.ToString())
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' The session check makes repeated calls within one save write the object once; a later
        ' call returns without touching the stream or the cross-reference list.
        If IsSaved(doc.GetSaveSessionID()) Then
            Return
        End If
        ' The base class runs first. The dictionary is then built with the doc argument's security
        ' manager and metadata schemas rather than those of the stored Document.
        MyBase.SaveObject(doc, pdfStream)
        Dim PDF4NETVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version()
        Dim Version As String = String.Format("{0}.{1}.{2}.{3}", PDF4NETVersion.Major, PDF4NETVersion.Minor, PDF4NETVersion.Build, PDF4NETVersion.Revision)
        m_Producer = "PDF4NET " & Version & " (http://www.pdfvendor.example/)"
        Dim creationDateStr As String = PdfCore.PdfUtils.FormatPdfDate(m_CreationDate)
        Dim modDateStr As String = PdfCore.PdfUtils.FormatPdfDate(m_ModDate)
        Dim sb As New StringBuilder
        sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
        sb.AppendFormat(Chr(47) & "Title {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Title)))
        sb.AppendFormat(Chr(47) & "Author {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Author)))
        sb.AppendFormat(Chr(47) & "Keywords {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Keywords)))
        sb.AppendFormat(Chr(47) & "Subject {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Subject)))
        sb.AppendFormat(Chr(47) & "Creator {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Creator)))
        sb.AppendFormat(Chr(47) & "Producer {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(m_Producer)))
        sb.AppendFormat(Chr(47) & "CreationDate {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(creationDateStr)))
        sb.AppendFormat(Chr(47) & "ModDate {0}" & vbLf, PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(modDateStr)))

        For i As Int32 = 0 To doc.MetadataSchemas.Count - 1
            Dim schema As PDFMetadataSchema = doc.MetadataSchemas(i)
            If schema.StoreSchemaInDocInfo Then
                For Each aa As DictionaryEntry In schema.Properties
                    sb.AppendFormat(Chr(47) & "{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(CType(aa.Key, String)), PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(CType(aa.Value, String))))
                Next
            End If
        Next

        For Each de As DictionaryEntry In m_Metadata
            sb.AppendFormat(Chr(47) & "{0} {1}" & vbLf, PdfUtils.PdfStringUtil.ConvertName(CType(de.Key, String)), PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, ObjectNumber, 0, DateUtils.DateUtil.ToUTF16String(CType(de.Value, String))))
        Next
        sb.Append(">>" & vbLf & "endobj" & vbLf)

        ' This part records the cross-reference table information
        Dim xPosStart As Long = pdfStream.Position
        ' The difference between the two positions is the byte length that UpdateCrossRefList
        ' receives together with objectID.
        WriteObjectToStream(pdfStream, sb)
        Dim xPosEnd As Long = pdfStream.Position
        doc.UpdateCrossRefList(objectID, xPosEnd - xPosStart)
    End Sub

End Class

End Namespace
