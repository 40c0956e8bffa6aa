' Holds the entries of one PDF annotation dictionary (type /Annot) and writes it out as an
' indirect object, either through pdf4net_symbol00003 or through SaveObject. Plain entries are
' kept as ready-formatted strings and numbers, where "", -1 or 0 means the key is left out. Nested
' objects such as the border style, appearance, actions, popup, sound, movie and file
' specification are held as child objects. Every tree method (pdf4net_symbol00003,
' pdf4net_symbol00004, pdf4net_symbol00005, AssignObjectToFirstPage, AssignObjectID, SaveObject)
' forwards to the same eleven children before or after the base class, so children are numbered
' and written ahead of the dictionary that refers to them as "N 0 R". Text entries pass through
' dwd with the document's SecurityManager and this object's number before they are written.
Imports System.Text
Imports System.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile


Namespace pdf4net_symbol00010
''' <summary>
''' The eleven owned children are the border style, appearance, parent action, popup, sound, movie,
''' widget action, MK, additional actions, file specification and action fields; every tree method
''' visits them in that order. Page, Parent, LinkDestination and InReplyTo are only referred to in
''' the written dictionary and are never numbered, counted or saved from here.
''' </summary>
Friend Class PDFImportedAnnotation
    Inherits PDFImportedObject

    ''' <summary>
    ''' Written as /P. SaveObject emits it as a reference built from the page's
    ''' pdf4net_symbol00001() number, while pdf4net_symbol00003 only tests it for Nothing and writes
    ''' a fixed ten-zero hex string.
    ''' </summary>
    Private pdfPage As PDFPage
    ''' <summary>
    ''' Written as /Parent on the same terms as the page: a real reference in SaveObject, a ten-zero
    ''' hex string in pdf4net_symbol00003.
    ''' </summary>
    Private pdfParent As PDFImportedAnnotation
    ''' <summary>
    ''' Has no initializer, so it starts at 0, which is also the value that makes both writers leave
    ''' /Rotate out.
    ''' </summary>
    Private mnRotation As Integer
    Private pdfBorderStyle As Global.pdf4net_symbol00001.pdf4net_symbol00001
    Private pdfAppearance As Global.pdf4net_symbol00009.q
    ''' <summary>
    ''' The popup is itself a PDFImportedAnnotation, so saving it runs this same class recursively
    ''' before the /Popup reference to it is written.
    ''' </summary>
    Private pdfPopup As PDFImportedAnnotation
    Private pdfAction As Global.pdf4net_symbol00002.p
    Private pdfAdditionalActions As Global.pdf4net_symbol00001.pdf4net_symbol000061
    ''' <summary>
    ''' Bound to a page at write time by searching the document's pages, in both writers.
    ''' </summary>
    Private pdfLinkDestination As Global.pdf4net_symbol000031.pdf4net_symbol000011
    Private pdfParentAction As Global.pdf4net_symbol00002.p
    Private pdfFileSpec As Global.pdf4net_symbol00002.pdf4net_symbol00001
    Private pdfSound As Global.pdf4net_symbol00009.pdf4net_symbol000031
    Private pdfMovie As Global.pdf4net_symbol000021.pdf4net_symbol000051
    Private pdfWidgetAction As Global.pdf4net_symbol00004.pdf4net_symbol00009
    ''' <summary>
    ''' Written by reference under /MK after the child itself has been written.
    ''' </summary>
    Private pdfMK As Global.pdf4net_symbol00005.pdf4net_symbol00009
    ''' <summary>
    ''' Referenced as /IRT only, and ReplyType is written next to it only while this is set.
    ''' </summary>
    Private pdfIRT As PDFImportedAnnotation
    ''' <summary>
    ''' These seven strings have no initializer, so they start as Nothing. VB's &lt;&gt; "" test
    ''' treats Nothing as empty, but .Length needs a real string. rtValue (when InReplyTo is set),
    ''' mszState and mszStateModel are read with .Length in both writers, and SaveObject reads the
    ''' other four that way too, so each must hold a string, even an empty one, before saving.
    ''' </summary>
    Private rtValue As String
    Private mszState As String
    Private mszStateModel As String
    Private mszRichContents As String
    Private mszDefaultStyle As String
    Private mszIntent As String
    Private mszHwepDataType As String
    ''' <summary>
    ''' An outer ArrayList of inner ArrayLists of String; each inner list becomes one bracketed
    ''' group under /HWEP_KV.
    ''' </summary>
    Private mHwepKeyValues As ArrayList
    Private mnNumber As Integer = -1
    ''' <summary>
    ''' The empty-string defaults from here down are what the writers test to decide whether a key
    ''' is emitted at all, so an empty value and a never-set one produce the same output.
    ''' </summary>
    Private mszSubtype As String = ""
    Private mszSubject As String = ""
    Private mszContents As String = ""
    Private mszRectangle As String = ""
    Private mszName As String = ""
    Private mszDate As String = ""
    ''' <summary>
    ''' -1 means unset and keeps /F out; any other value, including 0, is written as a plain
    ''' integer.
    ''' </summary>
    Private mnFlags As Integer = -1
    Private mszBorder As String = ""
    Private mszCurrentAppearance As String = ""
    Private mszColor As String = ""
    ''' <summary>
    ''' The writers compare against -1.0F exactly, so only that value suppresses /CA.
    ''' </summary>
    Private mfAlpha As Single = -1.0F
    Private mszTitle As String = ""
    Private mszOpen As String = ""
    Private mszIconName As String = ""
    Private mszDestination As String = ""
    Private mszNamedDestination As String = ""
    Private mszHighlighting As String = ""
    Private mszDefaultAppearance As String = ""
    ''' <summary>
    ''' -1 means unset; any other value is written after /Q.
    ''' </summary>
    Private mnQuadding As Integer = -1
    Private mszLine As String = ""
    Private mszLineEndings As String = ""
    Private mszInteriorColor As String = ""
    Private mszQuadPoints As String = ""
    Private mszPathList As String = ""
    Private mszFileName As String = ""
    Private mszStampValue As String = ""

    Public Property Number() As Integer
        Get
            Return mnNumber
        End Get
        Set(ByVal value As Integer)
            mnNumber = value
        End Set
    End Property

    Public Property Subtype() As String
        Get
            Return mszSubtype
        End Get
        Set(ByVal value As String)
            mszSubtype = value
        End Set
    End Property

    ''' <summary>
    ''' Only its pdf4net_symbol00001() number is used, and only by SaveObject; pdf4net_symbol00003
    ''' checks it against Nothing and nothing else.
    ''' </summary>
    Public Property Page() As PDFPage
        Get
            Return pdfPage
        End Get
        Set(ByVal value As PDFPage)
            pdfPage = value
        End Set
    End Property

    Public Property Parent() As PDFImportedAnnotation
        Get
            Return pdfParent
        End Get
        Set(ByVal value As PDFImportedAnnotation)
            pdfParent = value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return mszSubject
        End Get
        Set(ByVal value As String)
            mszSubject = value
        End Set
    End Property

    Public Property Contents() As String
        Get
            Return mszContents
        End Get
        Set(ByVal value As String)
            mszContents = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and written verbatim after /Rect, so it must already be in PDF array syntax: "[0 0
    ''' 100 50]" produces "/Rect [0 0 100 50]".
    ''' </summary>
    Public Property Rectangle() As String
        Get
            Return mszRectangle
        End Get
        Set(ByVal value As String)
            mszRectangle = value
        End Set
    End Property

    ''' <summary>
    ''' Any non-zero value, including a negative one, is written as /Rotate; 0 is dropped.
    ''' </summary>
    Public Property Rotation() As Integer
        Get
            Return mnRotation
        End Get
        Set(ByVal value As Integer)
            mnRotation = value
        End Set
    End Property

    Public Property AnnotationName() As String
        Get
            Return mszName
        End Get
        Set(ByVal value As String)
            mszName = value
        End Set
    End Property

    Public Property ModifiedDate() As String
        Get
            Return mszDate
        End Get
        Set(ByVal value As String)
            mszDate = value
        End Set
    End Property

    Public Property Flags() As Integer
        Get
            Return mnFlags
        End Get
        Set(ByVal value As Integer)
            mnFlags = value
        End Set
    End Property

    Public Property BorderStyle() As Global.pdf4net_symbol00001.pdf4net_symbol00001
        Get
            Return pdfBorderStyle
        End Get
        Set(ByVal value As Global.pdf4net_symbol00001.pdf4net_symbol00001)
            pdfBorderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Written verbatim after /Border, with no dwd step, unlike the text entries.
    ''' </summary>
    Public Property Border() As String
        Get
            Return mszBorder
        End Get
        Set(ByVal value As String)
            mszBorder = value
        End Set
    End Property

    Public Property Appearance() As Global.pdf4net_symbol00009.q
        Get
            Return pdfAppearance
        End Get
        Set(ByVal value As Global.pdf4net_symbol00009.q)
            pdfAppearance = value
        End Set
    End Property

    Public Property CurrentAppearance() As String
        Get
            Return mszCurrentAppearance
        End Get
        Set(ByVal value As String)
            mszCurrentAppearance = value
        End Set
    End Property

    ''' <summary>
    ''' Written verbatim after /C, so the caller supplies the whole bracketed array.
    ''' </summary>
    Public Property Color() As String
        Get
            Return mszColor
        End Get
        Set(ByVal value As String)
            mszColor = value
        End Set
    End Property

    ''' <summary>
    ''' Setting -1 again after another value removes /CA from later writes.
    ''' </summary>
    Public Property Alpha() As Single
        Get
            Return mfAlpha
        End Get
        Set(ByVal value As Single)
            mfAlpha = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return mszTitle
        End Get
        Set(ByVal value As String)
            mszTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Setting a popup makes it a child: it is counted, numbered and written before this annotation
    ''' in every tree method.
    ''' </summary>
    Public Property Popup() As PDFImportedAnnotation
        Get
            Return pdfPopup
        End Get
        Set(ByVal value As PDFImportedAnnotation)
            pdfPopup = value
        End Set
    End Property

    Public Property Action() As Global.pdf4net_symbol00002.p
        Get
            Return pdfAction
        End Get
        Set(ByVal value As Global.pdf4net_symbol00002.p)
            pdfAction = value
        End Set
    End Property

    Public Property AdditionalActions() As Global.pdf4net_symbol00001.pdf4net_symbol000061
        Get
            Return pdfAdditionalActions
        End Get
        Set(ByVal value As Global.pdf4net_symbol00001.pdf4net_symbol000061)
            pdfAdditionalActions = value
        End Set
    End Property

    Public Property Open() As String
        Get
            Return mszOpen
        End Get
        Set(ByVal value As String)
            mszOpen = value
        End Set
    End Property

    ''' <summary>
    ''' A value starting with "/" is written as-is as a PDF name; any other value goes through dwd
    ''' like the text entries.
    ''' </summary>
    Public Property IconName() As String
        Get
            Return mszIconName
        End Get
        Set(ByVal value As String)
            mszIconName = value
        End Set
    End Property

    ''' <summary>
    ''' Written verbatim after /Dest, whereas NamedDestination is passed through dwd first.
    ''' </summary>
    Public Property Destination() As String
        Get
            Return mszDestination
        End Get
        Set(ByVal value As String)
            mszDestination = value
        End Set
    End Property

    Public Property NamedDestination() As String
        Get
            Return mszNamedDestination
        End Get
        Set(ByVal value As String)
            mszNamedDestination = value
        End Set
    End Property

    ''' <summary>
    ''' The destination's page binding is set again on every write by the page search in the
    ''' writers.
    ''' </summary>
    Public Property LinkDestination() As Global.pdf4net_symbol000031.pdf4net_symbol000011
        Get
            Return pdfLinkDestination
        End Get
        Set(ByVal value As Global.pdf4net_symbol000031.pdf4net_symbol000011)
            pdfLinkDestination = value
        End Set
    End Property

    Public Property Highlighting() As String
        Get
            Return mszHighlighting
        End Get
        Set(ByVal value As String)
            mszHighlighting = value
        End Set
    End Property

    Public Property ParentAction() As Global.pdf4net_symbol00002.p
        Get
            Return pdfParentAction
        End Get
        Set(ByVal value As Global.pdf4net_symbol00002.p)
            pdfParentAction = value
        End Set
    End Property

    Public Property DefaultAppearance() As String
        Get
            Return mszDefaultAppearance
        End Get
        Set(ByVal value As String)
            mszDefaultAppearance = value
        End Set
    End Property

    Public Property Quadding() As Integer
        Get
            Return mnQuadding
        End Get
        Set(ByVal value As Integer)
            mnQuadding = value
        End Set
    End Property

    Public Property Line() As String
        Get
            Return mszLine
        End Get
        Set(ByVal value As String)
            mszLine = value
        End Set
    End Property

    Public Property LineEndings() As String
        Get
            Return mszLineEndings
        End Get
        Set(ByVal value As String)
            mszLineEndings = value
        End Set
    End Property

    Public Property InteriorColor() As String
        Get
            Return mszInteriorColor
        End Get
        Set(ByVal value As String)
            mszInteriorColor = value
        End Set
    End Property

    Public Property QuadPoints() As String
        Get
            Return mszQuadPoints
        End Get
        Set(ByVal value As String)
            mszQuadPoints = value
        End Set
    End Property

    ''' <summary>
    ''' Written verbatim under the /InkList key.
    ''' </summary>
    Public Property PathList() As String
        Get
            Return mszPathList
        End Get
        Set(ByVal value As String)
            mszPathList = value
        End Set
    End Property

    Public Property FileSpecification() As Global.pdf4net_symbol00002.pdf4net_symbol00001
        Get
            Return pdfFileSpec
        End Get
        Set(ByVal value As Global.pdf4net_symbol00002.pdf4net_symbol00001)
            pdfFileSpec = value
        End Set
    End Property

    ''' <summary>
    ''' Written through dwd under /FS, independently of the FileSpecification child reference.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return mszFileName
        End Get
        Set(ByVal value As String)
            mszFileName = value
        End Set
    End Property

    Public Property Sound() As Global.pdf4net_symbol00009.pdf4net_symbol000031
        Get
            Return pdfSound
        End Get
        Set(ByVal value As Global.pdf4net_symbol00009.pdf4net_symbol000031)
            pdfSound = value
        End Set
    End Property

    Public Property Movie() As Global.pdf4net_symbol000021.pdf4net_symbol000051
        Get
            Return pdfMovie
        End Get
        Set(ByVal value As Global.pdf4net_symbol000021.pdf4net_symbol000051)
            pdfMovie = value
        End Set
    End Property

    Public Property StampValue() As String
        Get
            Return mszStampValue
        End Get
        Set(ByVal value As String)
            mszStampValue = value
        End Set
    End Property

    Public Property WidgetAction() As Global.pdf4net_symbol00004.pdf4net_symbol00009
        Get
            Return pdfWidgetAction
        End Get
        Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol00009)
            pdfWidgetAction = value
        End Set
    End Property

    Public Property AppearanceCharacteristics() As Global.pdf4net_symbol00005.pdf4net_symbol00009
        Get
            Return pdfMK
        End Get
        Set(ByVal value As Global.pdf4net_symbol00005.pdf4net_symbol00009)
            pdfMK = value
        End Set
    End Property

    Friend Property InReplyTo() As PDFImportedAnnotation
        Get
            Return pdfIRT
        End Get
        Set(ByVal value As PDFImportedAnnotation)
            pdfIRT = value
        End Set
    End Property

    ''' <summary>
    ''' Only written when InReplyTo is set, and then only when its length is above zero.
    ''' </summary>
    Friend Property ReplyType() As String
        Get
            Return rtValue
        End Get
        Set(ByVal value As String)
            rtValue = value
        End Set
    End Property

    ''' <summary>
    ''' Both writers read its Length, so it must be a string, not Nothing, when either runs.
    ''' </summary>
    Friend Property State() As String
        Get
            Return mszState
        End Get
        Set(ByVal value As String)
            mszState = value
        End Set
    End Property

    Friend Property StateModel() As String
        Get
            Return mszStateModel
        End Get
        Set(ByVal value As String)
            mszStateModel = value
        End Set
    End Property

    Friend Property RichContents() As String
        Get
            Return mszRichContents
        End Get
        Set(ByVal value As String)
            mszRichContents = value
        End Set
    End Property

    Friend Property DefaultStyle() As String
        Get
            Return mszDefaultStyle
        End Get
        Set(ByVal value As String)
            mszDefaultStyle = value
        End Set
    End Property

    Friend Property Intent() As String
        Get
            Return mszIntent
        End Get
        Set(ByVal value As String)
            mszIntent = value
        End Set
    End Property

    Friend Property HwepDataType() As String
        Get
            Return mszHwepDataType
        End Get
        Set(ByVal value As String)
            mszHwepDataType = value
        End Set
    End Property

    ''' <summary>
    ''' Every element must be an ArrayList whose items are Strings; CType and DirectCast in the
    ''' writers throw InvalidCastException otherwise.
    ''' </summary>
    Friend Property HwepKeyValues() As ArrayList
        Get
            Return mHwepKeyValues
        End Get
        Set(ByVal value As ArrayList)
            mHwepKeyValues = value
        End Set
    End Property

    ''' <summary>
    ''' Writes this annotation and its children into pdfStream. Children go first, then the base
    ''' class, and only then is the dictionary text built and passed to writeStringToStream, so the
    ''' annotation's object follows every child it refers to. objectCount is ByRef and is handed on
    ''' to each child unchanged in type, so all of them update the same running counter.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef objectCount As Integer)
        ' Both conditions must hold: a saved flag left by a write to a different stream does not
        ' stop this write.
        If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then Return
        ' The same three steps repeat for every child: pdf4net_symbol00006(document), the child's
        ' own pdf4net_symbol00003 into the same stream with the same counter, then
        ' pdf4net_symbol00006(Nothing), so the child holds the document only around its own write.
        If pdfBorderStyle IsNot Nothing Then
            pdfBorderStyle.pdf4net_symbol00006(document)
            pdfBorderStyle.pdf4net_symbol00003(pdfStream, objectCount)
            pdfBorderStyle.pdf4net_symbol00006(Nothing)
        End If
        If pdfAppearance IsNot Nothing Then
            pdfAppearance.pdf4net_symbol00006(document)
            pdfAppearance.pdf4net_symbol00003(pdfStream, objectCount)
            pdfAppearance.pdf4net_symbol00006(Nothing)
        End If
        If pdfParentAction IsNot Nothing Then
            pdfParentAction.pdf4net_symbol00006(document)
            pdfParentAction.pdf4net_symbol00003(pdfStream, objectCount)
            pdfParentAction.pdf4net_symbol00006(Nothing)
        End If
        If pdfPopup IsNot Nothing Then
            pdfPopup.pdf4net_symbol00006(document)
            pdfPopup.pdf4net_symbol00003(pdfStream, objectCount)
            pdfPopup.pdf4net_symbol00006(Nothing)
        End If
        If pdfSound IsNot Nothing Then
            pdfSound.pdf4net_symbol00006(document)
            pdfSound.pdf4net_symbol00003(pdfStream, objectCount)
            pdfSound.pdf4net_symbol00006(Nothing)
        End If
        If pdfMovie IsNot Nothing Then
            pdfMovie.pdf4net_symbol00006(document)
            pdfMovie.pdf4net_symbol00003(pdfStream, objectCount)
            pdfMovie.pdf4net_symbol00006(Nothing)
        End If
        If pdfWidgetAction IsNot Nothing Then
            pdfWidgetAction.pdf4net_symbol00006(document)
            pdfWidgetAction.pdf4net_symbol00003(pdfStream, objectCount)
            pdfWidgetAction.pdf4net_symbol00006(Nothing)
        End If
        If pdfMK IsNot Nothing Then
            pdfMK.pdf4net_symbol00006(document)
            pdfMK.pdf4net_symbol00003(pdfStream, objectCount)
            pdfMK.pdf4net_symbol00006(Nothing)
        End If
        If pdfAdditionalActions IsNot Nothing Then
            pdfAdditionalActions.pdf4net_symbol00006(document)
            pdfAdditionalActions.pdf4net_symbol00003(pdfStream, objectCount)
            pdfAdditionalActions.pdf4net_symbol00006(Nothing)
        End If
        If pdfFileSpec IsNot Nothing Then
            pdfFileSpec.pdf4net_symbol00006(document)
            pdfFileSpec.pdf4net_symbol00003(pdfStream, objectCount)
            pdfFileSpec.pdf4net_symbol00006(Nothing)
        End If
        If pdfAction IsNot Nothing Then
            pdfAction.pdf4net_symbol00006(document)
            pdfAction.pdf4net_symbol00003(pdfStream, objectCount)
            pdfAction.pdf4net_symbol00006(Nothing)
        End If
        ' The base call runs only after every child has been handled and before any of this
        ' dictionary is built.
        MyBase.pdf4net_symbol00003(pdfStream, objectCount)
        Dim sb As New StringBuilder()
        Dim encoded As String = ""
        ' Generation is written as 0 here and passed as 0 to every dwd call below, so the two stay
        ' in step.
        sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf, objectID)
        ' Unlike SaveObject, no page or parent number is looked up here; /P and /Parent carry a
        ' fixed hex string of ten zeros.
        If pdfPage IsNot Nothing Then sb.Append("/P <0000000000>" & vbLf)
        If pdfParent IsNot Nothing Then sb.Append("/Parent <0000000000>" & vbLf)
        ' Subtype is written raw, so it must carry its leading slash: "/Text" gives "/Subtype
        ' /Text".
        If mszSubtype <> "" Then sb.AppendFormat("/Subtype {0}" & vbLf, mszSubtype)
        ' Text entries are turned into bytes with Encoding.ASCII, so any character outside 0 to
        ' 127 becomes '?' before dwd sees it; dwd also receives the document's SecurityManager,
        ' this object's number and generation 0.
        If mszContents <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszContents))
            sb.AppendFormat("/Contents {0}" & vbLf, encoded)
        End If
        If mszSubject <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszSubject))
            sb.AppendFormat("/Subj {0}" & vbLf, encoded)
        End If
        ' Rect, Border, AS, C, Open, Dest, H, L, LE, IC, QuadPoints and InkList values are emitted
        ' without dwd, so callers must pass finished PDF syntax.
        If mszRectangle <> "" Then sb.AppendFormat("/Rect {0}" & vbLf, mszRectangle)
        If mszName <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszName))
            sb.AppendFormat("/NM {0}" & vbLf, encoded)
        End If
        If mszDate <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszDate))
            sb.AppendFormat("/M {0}" & vbLf, encoded)
        End If
        If mnFlags <> -1 Then sb.AppendFormat("/F {0}" & vbLf, mnFlags)
        ' Each child reference uses the child's pdf4net_symbol00001() as its object number with
        ' generation 0; that child was already written above.
        If pdfBorderStyle IsNot Nothing Then sb.AppendFormat("/BS {0} 0 R" & vbLf, pdfBorderStyle.pdf4net_symbol00001())
        If mszBorder <> "" Then sb.AppendFormat("/Border {0}" & vbLf, mszBorder)
        ' /AP refers to the appearance child, while /AS on the next line copies the chosen state
        ' name raw.
        If pdfAppearance IsNot Nothing Then sb.AppendFormat("/AP {0} 0 R" & vbLf, pdfAppearance.pdf4net_symbol00001())
        If mszCurrentAppearance <> "" Then sb.AppendFormat("/AS {0}" & vbLf, mszCurrentAppearance)
        If mszColor <> "" Then sb.AppendFormat("/C {0}" & vbLf, mszColor)
        ' -1 is the unset marker. The format "0.####" keeps at most four decimals, so 0.5 prints
        ' as 0.5 and 0.123456 as 0.1235, always with a period as the decimal separator.
        If mfAlpha <> -1.0F Then sb.AppendFormat(CultureInfo.InvariantCulture, "/CA {0:0.####}" & vbLf, mfAlpha)
        If mnRotation <> 0 Then sb.AppendFormat("/Rotate {0}" & vbLf, mnRotation)
        If mszTitle <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszTitle))
            sb.AppendFormat("/T {0}" & vbLf, encoded)
        End If
        If pdfPopup IsNot Nothing Then sb.AppendFormat("/Popup {0} 0 R" & vbLf, pdfPopup.pdf4net_symbol00001())
        If pdfAction IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" & vbLf, pdfAction.pdf4net_symbol00001())
        If pdfAdditionalActions IsNot Nothing Then sb.AppendFormat("/AA {0} 0 R" & vbLf, pdfAdditionalActions.pdf4net_symbol00001())
        If mszOpen <> "" Then sb.AppendFormat("/Open {0}" & vbLf, mszOpen)
        ' A leading slash selects the name form, e.g. "/Comment" is copied as "/Name /Comment";
        ' without it the text is passed through dwd like Contents.
        If mszIconName <> "" Then
            If mszIconName.StartsWith("/") Then
                sb.AppendFormat("/Name {0}" & vbLf, mszIconName)
            Else
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszIconName))
                sb.AppendFormat("/Name {0}" & vbLf, encoded)
            End If
        End If
        If mszDestination <> "" Then sb.AppendFormat("/Dest {0}" & vbLf, mszDestination)
        ' The named form goes through dwd, while Destination above is copied raw.
        If mszNamedDestination <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszNamedDestination))
            sb.AppendFormat("/Dest {0}" & vbLf, encoded)
        End If
        If pdfLinkDestination IsNot Nothing Then
            ' Non-imported pages are skipped by the TypeOf test before TryCast is used. The first
            ' imported page whose pdf4net_symbol00001() equals the destination's is handed to the
            ' destination and the search stops; if none matches, the destination keeps whatever
            ' binding it had.
            For pageIndex As Integer = 0 To document.Pages.Count - 1
                If TypeOf document.Pages(pageIndex) Is PDFImportedPage AndAlso TryCast(document.Pages(pageIndex), PDFImportedPage).pdf4net_symbol00001() = pdfLinkDestination.pdf4net_symbol00001() Then
                    pdfLinkDestination.pdf4net_symbol00001(document.Pages(pageIndex))
                    Exit For
                End If
            Next
            ' The document-level holder and its list are created on first need, so the first
            ' linked annotation written starts the list at zero.
            If document.pdf4net_symbol00001() Is Nothing Then document.pdf4net_symbol00001(New Global.pdf4net_symbol000011.ab(document))
            If document.pdf4net_symbol00001().pdf4net_symbol00005() Is Nothing Then document.pdf4net_symbol00001().pdf4net_symbol00005(New ArrayList())
            ' The name is WWW plus the current list count padded to six digits, taken before the
            ' Add below: with 3 entries already present this destination becomes "WWW000003" and
            ' the list grows to 4. Counts of 1000000 and up print all their digits, e.g.
            ' "WWW1000000".
            pdfLinkDestination.pdf4net_symbol00001(String.Format("WWW{0:000000}", document.pdf4net_symbol00001().pdf4net_symbol00005().Count))
            document.pdf4net_symbol00001().pdf4net_symbol00005().Add(pdfLinkDestination)
            ' /Dest then names the destination by that generated string, passed through dwd like
            ' the other text entries.
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(pdfLinkDestination.pdf4net_symbol00001()))
            sb.AppendFormat("/Dest {0}" & vbLf, encoded)
        End If
        If mszHighlighting <> "" Then sb.AppendFormat("/H {0}" & vbLf, mszHighlighting)
        If pdfParentAction IsNot Nothing Then sb.AppendFormat("/PA {0} 0 R" & vbLf, pdfParentAction.pdf4net_symbol00001())
        ' The default appearance string goes through dwd, unlike the raw /H and /Q entries around
        ' it.
        If mszDefaultAppearance <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszDefaultAppearance))
            sb.AppendFormat("/DA {0}" & vbLf, encoded)
        End If
        If mnQuadding <> -1 Then sb.AppendFormat("/Q {0}" & vbLf, mnQuadding)
        If mszLine <> "" Then sb.AppendFormat("/L {0}" & vbLf, mszLine)
        If mszLineEndings <> "" Then sb.AppendFormat("/LE {0}" & vbLf, mszLineEndings)
        If mszInteriorColor <> "" Then sb.AppendFormat("/IC {0}" & vbLf, mszInteriorColor)
        If mszQuadPoints <> "" Then sb.AppendFormat("/QuadPoints {0}" & vbLf, mszQuadPoints)
        If mszPathList <> "" Then sb.AppendFormat("/InkList {0}" & vbLf, mszPathList)
        If mszFileName <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszFileName))
            sb.AppendFormat("/FS {0}" & vbLf, encoded)
        End If
        ' The FileSpecification child is written by reference, while FileName above is an inline
        ' string form.
        If pdfFileSpec IsNot Nothing Then sb.AppendFormat("/FS {0} 0 R" & vbLf, pdfFileSpec.pdf4net_symbol00001())
        If pdfSound IsNot Nothing Then sb.AppendFormat("/Sound {0} 0 R" & vbLf, pdfSound.pdf4net_symbol00001())
        If pdfMovie IsNot Nothing Then sb.AppendFormat("/Movie {0} 0 R" & vbLf, pdfMovie.pdf4net_symbol00001())
        If pdfWidgetAction IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" & vbLf, pdfWidgetAction.pdf4net_symbol00001())
        If pdfMK IsNot Nothing Then sb.AppendFormat("/MK {0} 0 R" & vbLf, pdfMK.pdf4net_symbol00001())
        ' ReplyType is tested only inside this block, so it is ignored without InReplyTo; when it
        ' is read it must not be Nothing.
        If pdfIRT IsNot Nothing Then
            sb.AppendFormat("/IRT {0} 0 R" & vbLf, pdfIRT.pdf4net_symbol00001())
            If rtValue.Length > 0 Then sb.AppendFormat("/RT {0}" & vbLf, rtValue)
        End If
        If mszState.Length > 0 Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszState))
            sb.AppendFormat("/State {0}" & vbLf, encoded)
        End If
        If mszStateModel.Length > 0 Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszStateModel))
            sb.AppendFormat("/StateModel {0}" & vbLf, encoded)
        End If
        If mszRichContents <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszRichContents))
            sb.AppendFormat("/RC {0}" & vbLf, encoded)
        End If
        If mszDefaultStyle <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszDefaultStyle))
            sb.AppendFormat("/DS {0}" & vbLf, encoded)
        End If
        ' Intent and the HWEP data type are written raw; this path compares them with <> "", so
        ' Nothing is simply skipped here.
        If mszIntent <> "" Then sb.AppendFormat("/IT {0}" & vbLf, mszIntent)
        If mszHwepDataType <> "" Then sb.AppendFormat("/HWEP_DT {0}" & vbLf, mszHwepDataType)
        ' An empty or Nothing list writes no /HWEP_KV key. Each inner list becomes one bracketed
        ' group with its dwd outputs appended back to back and no separator, so inner lists
        ' ["a","b"] and ["c"] yield /HWEP_KV [[XY][Z]], where X, Y and Z stand for the three
        ' outputs; an empty inner list gives [].
        If mHwepKeyValues IsNot Nothing AndAlso mHwepKeyValues.Count > 0 Then
            sb.Append("/HWEP_KV [")
            For i As Integer = 0 To mHwepKeyValues.Count - 1
                sb.Append("[")
                Dim keyValue As ArrayList = CType(mHwepKeyValues(i), ArrayList)
                For j As Integer = 0 To keyValue.Count - 1
                    encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(DirectCast(keyValue(j), String)))
                    sb.AppendFormat("{0}", encoded)
                Next
                sb.Append("]")
            Next
            sb.Append("]" & vbLf)
        End If
        sb.Append(">>" & vbLf & "endobj" & vbLf)
        ' The dictionary goes to the stream in one call, after every child and the base class.
        writeStringToStream(pdfStream, sb.ToString())
    End Sub

    ''' <summary>
    ''' Passes the stream to the same eleven children in the same order as pdf4net_symbol00003, then
    ''' to the base class last.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
        If pdfBorderStyle IsNot Nothing Then pdfBorderStyle.pdf4net_symbol00004(pdfStream)
        If pdfAppearance IsNot Nothing Then pdfAppearance.pdf4net_symbol00004(pdfStream)
        If pdfParentAction IsNot Nothing Then pdfParentAction.pdf4net_symbol00004(pdfStream)
        If pdfPopup IsNot Nothing Then pdfPopup.pdf4net_symbol00004(pdfStream)
        If pdfSound IsNot Nothing Then pdfSound.pdf4net_symbol00004(pdfStream)
        If pdfMovie IsNot Nothing Then pdfMovie.pdf4net_symbol00004(pdfStream)
        If pdfWidgetAction IsNot Nothing Then pdfWidgetAction.pdf4net_symbol00004(pdfStream)
        If pdfMK IsNot Nothing Then pdfMK.pdf4net_symbol00004(pdfStream)
        If pdfAdditionalActions IsNot Nothing Then pdfAdditionalActions.pdf4net_symbol00004(pdfStream)
        If pdfFileSpec IsNot Nothing Then pdfFileSpec.pdf4net_symbol00004(pdfStream)
        If pdfAction IsNot Nothing Then pdfAction.pdf4net_symbol00004(pdfStream)
        MyBase.pdf4net_symbol00004(pdfStream)
    End Sub

    ''' <summary>
    ''' Returns how many objects beneath this annotation still need handling in this session: each
    ''' child for which dua(sessionID) is False adds 1 for itself plus whatever its own
    ''' pdf4net_symbol00005 returns. If only the border style and appearance qualify and they return
    ''' 0 and 2, the result is 1+0+1+2 = 4. The base call runs first but its return value is
    ''' dropped, and the annotation does not count itself.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal sessionID As Guid) As Integer
        MyBase.pdf4net_symbol00005(sessionID)
        Dim count As Integer = 0
        If pdfBorderStyle IsNot Nothing AndAlso Not pdfBorderStyle.dua(sessionID) Then
            count += 1
            count += pdfBorderStyle.pdf4net_symbol00005(sessionID)
        End If
        If pdfAppearance IsNot Nothing AndAlso Not pdfAppearance.dua(sessionID) Then
            count += 1
            count += pdfAppearance.pdf4net_symbol00005(sessionID)
        End If
        If pdfParentAction IsNot Nothing AndAlso Not pdfParentAction.dua(sessionID) Then
            count += 1
            count += pdfParentAction.pdf4net_symbol00005(sessionID)
        End If
        If pdfPopup IsNot Nothing AndAlso Not pdfPopup.dua(sessionID) Then
            count += 1
            count += pdfPopup.pdf4net_symbol00005(sessionID)
        End If
        If pdfSound IsNot Nothing AndAlso Not pdfSound.dua(sessionID) Then
            count += 1
            count += pdfSound.pdf4net_symbol00005(sessionID)
        End If
        If pdfMovie IsNot Nothing AndAlso Not pdfMovie.dua(sessionID) Then
            count += 1
            count += pdfMovie.pdf4net_symbol00005(sessionID)
        End If
        If pdfWidgetAction IsNot Nothing AndAlso Not pdfWidgetAction.dua(sessionID) Then
            count += 1
            count += pdfWidgetAction.pdf4net_symbol00005(sessionID)
        End If
        If pdfMK IsNot Nothing AndAlso Not pdfMK.dua(sessionID) Then
            count += 1
            count += pdfMK.pdf4net_symbol00005(sessionID)
        End If
        If pdfAdditionalActions IsNot Nothing AndAlso Not pdfAdditionalActions.dua(sessionID) Then
            count += 1
            count += pdfAdditionalActions.pdf4net_symbol00005(sessionID)
        End If
        If pdfFileSpec IsNot Nothing AndAlso Not pdfFileSpec.dua(sessionID) Then
            count += 1
            count += pdfFileSpec.pdf4net_symbol00005(sessionID)
        End If
        If pdfAction IsNot Nothing AndAlso Not pdfAction.dua(sessionID) Then
            count += 1
            count += pdfAction.pdf4net_symbol00005(sessionID)
        End If
        ' The flag is set whatever the result, including 0 when no child qualifies.
        isObjectCounted = True
        Return count
    End Function

    ''' <summary>
    ''' The base runs first, then every child receives the same firstPageID, the reverse of
    ''' AssignObjectID, where the children go first.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)
        If pdfBorderStyle IsNot Nothing Then pdfBorderStyle.AssignObjectToFirstPage(firstPageID)
        If pdfAppearance IsNot Nothing Then pdfAppearance.AssignObjectToFirstPage(firstPageID)
        If pdfParentAction IsNot Nothing Then pdfParentAction.AssignObjectToFirstPage(firstPageID)
        If pdfPopup IsNot Nothing Then pdfPopup.AssignObjectToFirstPage(firstPageID)
        If pdfSound IsNot Nothing Then pdfSound.AssignObjectToFirstPage(firstPageID)
        If pdfMovie IsNot Nothing Then pdfMovie.AssignObjectToFirstPage(firstPageID)
        If pdfWidgetAction IsNot Nothing Then pdfWidgetAction.AssignObjectToFirstPage(firstPageID)
        If pdfMK IsNot Nothing Then pdfMK.AssignObjectToFirstPage(firstPageID)
        If pdfAdditionalActions IsNot Nothing Then pdfAdditionalActions.AssignObjectToFirstPage(firstPageID)
        If pdfFileSpec IsNot Nothing Then pdfFileSpec.AssignObjectToFirstPage(firstPageID)
        If pdfAction IsNot Nothing Then pdfAction.AssignObjectToFirstPage(firstPageID)
    End Sub

    ''' <summary>
    ''' Children are numbered before the base call, and pdfObjectID is ByRef, so each child sees the
    ''' value left by the one before it and the base call sees what the last child left. Reordering
    ''' these lines changes which numbers each object receives.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If pdfBorderStyle IsNot Nothing Then pdfBorderStyle.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfAppearance IsNot Nothing Then pdfAppearance.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfParentAction IsNot Nothing Then pdfParentAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfPopup IsNot Nothing Then pdfPopup.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfSound IsNot Nothing Then pdfSound.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfMovie IsNot Nothing Then pdfMovie.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfWidgetAction IsNot Nothing Then pdfWidgetAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfMK IsNot Nothing Then pdfMK.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfAdditionalActions IsNot Nothing Then pdfAdditionalActions.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfFileSpec IsNot Nothing Then pdfFileSpec.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If pdfAction IsNot Nothing Then pdfAction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    ''' <summary>
    ''' The second writer, for a PDFDocument passed in. It returns early when IsSaved reports true
    ''' for the document's pdf4net_symbol00001() value, saves the children and the base first,
    ''' builds the dictionary with real references for /P and /Parent, then records the byte length
    ''' of what it wrote.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
        If IsSaved(doc.pdf4net_symbol00001()) Then Return
        If pdfBorderStyle IsNot Nothing Then pdfBorderStyle.SaveObject(doc, pdfStream)
        If pdfAppearance IsNot Nothing Then pdfAppearance.SaveObject(doc, pdfStream)
        If pdfParentAction IsNot Nothing Then pdfParentAction.SaveObject(doc, pdfStream)
        If pdfPopup IsNot Nothing Then pdfPopup.SaveObject(doc, pdfStream)
        If pdfSound IsNot Nothing Then pdfSound.SaveObject(doc, pdfStream)
        If pdfMovie IsNot Nothing Then pdfMovie.SaveObject(doc, pdfStream)
        If pdfWidgetAction IsNot Nothing Then pdfWidgetAction.SaveObject(doc, pdfStream)
        If pdfMK IsNot Nothing Then pdfMK.SaveObject(doc, pdfStream)
        If pdfAdditionalActions IsNot Nothing Then pdfAdditionalActions.SaveObject(doc, pdfStream)
        If pdfFileSpec IsNot Nothing Then pdfFileSpec.SaveObject(doc, pdfStream)
        If pdfAction IsNot Nothing Then pdfAction.SaveObject(doc, pdfStream)
        MyBase.SaveObject(doc, pdfStream)
        Dim sb As New StringBuilder()
        Dim encoded As String = ""
        sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Annot" & vbLf, objectID)
        ' Here /P and /Parent are full indirect references built from the page's and parent's
        ' pdf4net_symbol00001() numbers, which must therefore already be assigned.
        If pdfPage IsNot Nothing Then sb.AppendFormat("/P {0} 0 R" & vbLf, pdfPage.pdf4net_symbol00001())
        If pdfParent IsNot Nothing Then sb.AppendFormat("/Parent {0} 0 R" & vbLf, pdfParent.pdf4net_symbol00001())
        If mszSubtype <> "" Then sb.AppendFormat("/Subtype {0}" & vbLf, mszSubtype)
        If mszContents <> "" Then
            ' Text entries here use doc.SecurityManager from the parameter rather than the
            ' document field used by pdf4net_symbol00003.
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszContents))
            sb.AppendFormat("/Contents {0}" & vbLf, encoded)
        End If
        If mszSubject <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszSubject))
            sb.AppendFormat("/Subj {0}" & vbLf, encoded)
        End If
        If mszRectangle <> "" Then sb.AppendFormat("/Rect {0}" & vbLf, mszRectangle)
        If mszName <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszName))
            sb.AppendFormat("/NM {0}" & vbLf, encoded)
        End If
        If mszDate <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszDate))
            sb.AppendFormat("/M {0}" & vbLf, encoded)
        End If
        If mnFlags <> -1 Then sb.AppendFormat("/F {0}" & vbLf, mnFlags)
        If pdfBorderStyle IsNot Nothing Then sb.AppendFormat("/BS {0} 0 R" & vbLf, pdfBorderStyle.pdf4net_symbol00001())
        If mszBorder <> "" Then sb.AppendFormat("/Border {0}" & vbLf, mszBorder)
        If pdfAppearance IsNot Nothing Then sb.AppendFormat("/AP {0} 0 R" & vbLf, pdfAppearance.pdf4net_symbol00001())
        If mszCurrentAppearance <> "" Then sb.AppendFormat("/AS {0}" & vbLf, mszCurrentAppearance)
        If mszColor <> "" Then sb.AppendFormat("/C {0}" & vbLf, mszColor)
        If mfAlpha <> -1.0F Then sb.AppendFormat(CultureInfo.InvariantCulture, "/CA {0:0.####}" & vbLf, mfAlpha)
        If mnRotation <> 0 Then sb.AppendFormat("/Rotate {0}" & vbLf, mnRotation)
        If mszTitle <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszTitle))
            sb.AppendFormat("/T {0}" & vbLf, encoded)
        End If
        If pdfPopup IsNot Nothing Then sb.AppendFormat("/Popup {0} 0 R" & vbLf, pdfPopup.pdf4net_symbol00001())
        If pdfAction IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" & vbLf, pdfAction.pdf4net_symbol00001())
        If pdfAdditionalActions IsNot Nothing Then sb.AppendFormat("/AA {0} 0 R" & vbLf, pdfAdditionalActions.pdf4net_symbol00001())
        If mszOpen <> "" Then sb.AppendFormat("/Open {0}" & vbLf, mszOpen)
        If mszIconName <> "" Then
            If mszIconName.StartsWith("/") Then
                sb.AppendFormat("/Name {0}" & vbLf, mszIconName)
            Else
                encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszIconName))
                sb.AppendFormat("/Name {0}" & vbLf, encoded)
            End If
        End If
        If mszDestination <> "" Then sb.AppendFormat("/Dest {0}" & vbLf, mszDestination)
        If mszNamedDestination <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszNamedDestination))
            sb.AppendFormat("/Dest {0}" & vbLf, encoded)
        End If
        Dim pageIndex As Integer
        ' Same page search as in pdf4net_symbol00003, but no generated name is made and nothing is
        ' added to the document's list. /Dest is written from the destination's
        ' pdf4net_symbol00010(), and only when its pdf4net_symbol00001() is not Nothing after the
        ' search.
        If pdfLinkDestination IsNot Nothing Then
            For pageIndex = 0 To doc.Pages.Count - 1
                If TypeOf doc.Pages(pageIndex) Is PDFImportedPage AndAlso TryCast(doc.Pages(pageIndex), PDFImportedPage).pdf4net_symbol00001() = pdfLinkDestination.pdf4net_symbol00001() Then
                    pdfLinkDestination.pdf4net_symbol00001(doc.Pages(pageIndex))
                    Exit For
                End If
            Next
            If pdfLinkDestination.pdf4net_symbol00001() IsNot Nothing Then sb.AppendFormat("/Dest {0}" & vbLf, pdfLinkDestination.pdf4net_symbol00010())
        End If
        If mszHighlighting <> "" Then sb.AppendFormat("/H {0}" & vbLf, mszHighlighting)
        If pdfParentAction IsNot Nothing Then sb.AppendFormat("/PA {0} 0 R" & vbLf, pdfParentAction.pdf4net_symbol00001())
        If mszDefaultAppearance <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszDefaultAppearance))
            sb.AppendFormat("/DA {0}" & vbLf, encoded)
        End If
        If mnQuadding <> -1 Then sb.AppendFormat("/Q {0}" & vbLf, mnQuadding)
        If mszLine <> "" Then sb.AppendFormat("/L {0}" & vbLf, mszLine)
        If mszLineEndings <> "" Then sb.AppendFormat("/LE {0}" & vbLf, mszLineEndings)
        If mszInteriorColor <> "" Then sb.AppendFormat("/IC {0}" & vbLf, mszInteriorColor)
        If mszQuadPoints <> "" Then sb.AppendFormat("/QuadPoints {0}" & vbLf, mszQuadPoints)
        If mszPathList <> "" Then sb.AppendFormat("/InkList {0}" & vbLf, mszPathList)
        If mszFileName <> "" Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszFileName))
            sb.AppendFormat("/FS {0}" & vbLf, encoded)
        End If
        If pdfFileSpec IsNot Nothing Then sb.AppendFormat("/FS {0} 0 R" & vbLf, pdfFileSpec.pdf4net_symbol00001())
        If pdfSound IsNot Nothing Then sb.AppendFormat("/Sound {0} 0 R" & vbLf, pdfSound.pdf4net_symbol00001())
        If pdfMovie IsNot Nothing Then sb.AppendFormat("/Movie {0} 0 R" & vbLf, pdfMovie.pdf4net_symbol00001())
        If pdfWidgetAction IsNot Nothing Then sb.AppendFormat("/A {0} 0 R" & vbLf, pdfWidgetAction.pdf4net_symbol00001())
        If pdfMK IsNot Nothing Then sb.AppendFormat("/MK {0} 0 R" & vbLf, pdfMK.pdf4net_symbol00001())
        If pdfIRT IsNot Nothing Then
            sb.AppendFormat("/IRT {0} 0 R" & vbLf, pdfIRT.pdf4net_symbol00001())
            If rtValue.Length > 0 Then sb.AppendFormat("/RT {0}" & vbLf, rtValue)
        End If
        If mszState.Length > 0 Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszState))
            sb.AppendFormat("/State {0}" & vbLf, encoded)
        End If
        If mszStateModel.Length > 0 Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszStateModel))
            sb.AppendFormat("/StateModel {0}" & vbLf, encoded)
        End If
        ' SaveObject tests these four with .Length, where pdf4net_symbol00003 uses <> ""; only the
        ' latter treats Nothing as empty.
        If mszRichContents.Length > 0 Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszRichContents))
            sb.AppendFormat("/RC {0}" & vbLf, encoded)
        End If
        If mszDefaultStyle.Length > 0 Then
            encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(mszDefaultStyle))
            sb.AppendFormat("/DS {0}" & vbLf, encoded)
        End If
        If mszIntent.Length > 0 Then sb.AppendFormat("/IT {0}" & vbLf, mszIntent)
        If mszHwepDataType.Length > 0 Then sb.AppendFormat("/HWEP_DT {0}" & vbLf, mszHwepDataType)
        Dim i As Integer
        Dim keyValue As ArrayList
        Dim j As Integer
        ' Same /HWEP_KV layout as in pdf4net_symbol00003, with the loop variables declared ahead
        ' of the block.
        If mHwepKeyValues IsNot Nothing AndAlso mHwepKeyValues.Count > 0 Then
            sb.Append("/HWEP_KV [")
            For i = 0 To mHwepKeyValues.Count - 1
                sb.Append("[")
                keyValue = CType(mHwepKeyValues(i), ArrayList)
                For j = 0 To keyValue.Count - 1
                    encoded = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(DirectCast(keyValue(j), String)))
                    sb.AppendFormat("{0}", encoded)
                Next
                sb.Append("]")
            Next
            sb.Append("]" & vbLf)
        End If
        sb.Append(">>" & vbLf & "endobj" & vbLf)
        ' Positions are read around WriteObjectToStream so that the exact byte count of this
        ' object, e.g. 1250 - 1000 = 250, is stored with objectID through doc.pdf4net_symbol00001;
        ' the stream must therefore support Position.
        Dim startPosition As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        Dim endPosition As Long = pdfStream.Position
        doc.pdf4net_symbol00001(objectID, endPosition - startPosition)
    End Sub
End Class
End Namespace
