Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' Fill and stroke opacity of a graphic state, 0 (transparent) to 1 (opaque).
    ''' </summary>
    Friend Class PDFTransparency

        ''' <summary>
        ''' Both opacities start at 1, so a new instance is fully opaque for fill and stroke until
        ''' they are set.
        ''' </summary>
        Private m_FillOpacity As Single = 1.0F
        Private m_StrokeOpacity As Single = 1.0F

        ''' <summary>
        ''' The setter stores the value as given; nothing here limits it to the 0 to 1 range, and
        ''' StrokeOpacity is the same.
        ''' </summary>
        Friend Property FillOpacity() As Single
            Get
                Return m_FillOpacity
            End Get
            Set(ByVal value As Single)
                m_FillOpacity = value
            End Set
        End Property

        Friend Property StrokeOpacity() As Single
            Get
                Return m_StrokeOpacity
            End Get
            Set(ByVal value As Single)
                m_StrokeOpacity = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Whether a form's content is marked as optional content (BDC ... EMC with the form's
    ''' property resources).
    ''' </summary>
    Friend Class PDFMarkedContent

        ''' <summary>
        ''' Starts False, so a form's content is not marked until Enabled is set.
        ''' </summary>
        Private m_Enabled As Boolean

        Friend Property Enabled() As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The kinds of optional content a resource item stands for.
    ''' </summary>
    Friend Enum PDFResourceTypes
        ''' <summary>
        ''' A page background.
        ''' </summary>
        BG = 0
    End Enum

    ''' <summary>
    ''' An optional content group (ISO 32000-1, 8.11.2): its name and whether it is shown, printed
    ''' and exported.
    ''' </summary>
    Friend Class PDFResourceItem
        Inherits PDFObject

        ''' <summary>
        ''' ID starts at BG, the enum's only member, with value 0; the name starts empty and the
        ''' three usage states start True, which SaveObject writes as /ON.
        ''' </summary>
        Private m_ID As PDFResourceTypes
        Private m_Name As String = ""
        Private m_ViewState As Boolean = True
        Private m_PrintState As Boolean = True
        Private m_ExportState As Boolean = True

        Friend Property ID() As PDFResourceTypes
            Get
                Return m_ID
            End Get
            Set(ByVal value As PDFResourceTypes)
                m_ID = value
            End Set
        End Property

        Friend Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Friend Property ViewState() As Boolean
            Get
                Return m_ViewState
            End Get
            Set(ByVal value As Boolean)
                m_ViewState = value
            End Set
        End Property

        Friend Property PrintState() As Boolean
            Get
                Return m_PrintState
            End Get
            Set(ByVal value As Boolean)
                m_PrintState = value
            End Set
        End Property

        Friend Property ExportState() As Boolean
            Get
                Return m_ExportState
            End Get
            Set(ByVal value As Boolean)
                m_ExportState = value
            End Set
        End Property

        ''' <summary>
        ''' The session check makes a second call in the same save session return without writing,
        ''' so an item shared by several forms is written once; the base SaveObject runs before
        ''' objectID goes into the header.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New StringBuilder
            ' The name is turned into UTF-16 text and passed, with the security manager, this
            ' object's number and generation 0, to build the /Name string.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /OCG" & vbLf & "/Name {1}" & vbLf, objectID, _
                PdfUtils.PdfStringUtil.GetSecureString(doc.SecurityManager, CInt(objectID), 0, DateUtils.DateUtil.ToUTF16String(m_Name)))
            ' Each Boolean becomes a name through OnOff; with ViewState True, PrintState False and
            ' ExportState True this writes /ViewState /ON, /PrintState /OFF and /ExportState /ON.
            sb.AppendFormat("/Usage << /View << /ViewState /{0} >> /Print << /PrintState /{1} >> /Export << /ExportState /{2} >> >>" & vbLf, _
                OnOff(m_ViewState), OnOff(m_PrintState), OnOff(m_ExportState))
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            ' The position before writing is kept so the cross-reference entry receives the number
            ' of bytes this object took in the stream.
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
        End Sub

        Private Shared Function OnOff(ByVal state As Boolean) As String
            If state Then Return "ON"
            Return "OFF"
        End Function

    End Class

    ''' <summary>
    ''' The optional content groups a form's content is marked with.
    ''' </summary>
    Friend Class PDFResourceItemCollection

        ''' <summary>
        ''' The list is untyped: Add takes any item, including Nothing or one already present, and
        ''' the indexer casts back, throwing ArgumentOutOfRangeException for an index outside 0 to
        ''' Count - 1.
        ''' </summary>
        Private m_Items As New ArrayList

        Friend ReadOnly Property Count() As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Friend ReadOnly Property Item(ByVal index As Integer) As PDFResourceItem
            Get
                Return CType(m_Items(index), PDFResourceItem)
            End Get
        End Property

        Friend Sub Add(ByVal item As PDFResourceItem)
            m_Items.Add(item)
        End Sub

    End Class

    ''' <summary>
    ''' The property resources (/Properties) of a form: its optional content groups.
    ''' </summary>
    Friend Class PDFResourceContainer

        ''' <summary>
        ''' Created with the container and exposed read-only, so items are added through Items.Add
        ''' rather than by replacing the collection.
        ''' </summary>
        Private m_Items As New PDFResourceItemCollection

        Friend ReadOnly Property Items() As PDFResourceItemCollection
            Get
                Return m_Items
            End Get
        End Property

    End Class

End Namespace
