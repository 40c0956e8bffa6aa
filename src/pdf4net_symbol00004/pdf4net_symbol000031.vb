' Holds the graphics-state parameters of an imported PDF and writes them out as a /Type /ExtGState
' dictionary object. Scalar entries use a sentinel for "absent": -1 for numbers and the empty
' string for text. An entry is emitted only when its field differs from that sentinel. Referenced
' objects are function objects, lists that may hold functions, a halftone of type t and a soft
' mask of type pdf4net_symbol000011. Each pass (ID assignment, counting, first-page assignment,
' saving) visits these children as well as this object, so that each child's objectID exists
' before this dictionary writes it as "N 0 R". There are two save paths,
' SaveImportedPDFObjectToStream and SaveObject, and they build the same dictionary text. Only
' SaveObject records the written length in the document's cross-reference table.
Imports System.IO

Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Functions

Imports System.Text
Imports System.Globalization
Imports pdf4net_symbol000041
Imports pdf4net_symbol00007

Namespace pdf4net_symbol00004
''' <summary>
''' Imported graphic params
''' </summary>
Friend Class pdf4net_symbol000031
    Inherits PDFFile.PDFImportedObject

#Region "Private Members"

    ''' <summary>
    ''' Only reached through ExtGStateName. Neither save method writes this value into the
    ''' dictionary text.
    ''' </summary>
    Private mExtGStateName As String = ""
    ''' <summary>
    ''' A value of -1 means "not set". Both save methods emit /LW only when the value differs from
    ''' -1, using three decimals in the invariant culture, so 1.5 becomes "/LW 1.500" and 0.25
    ''' becomes "/LW 0.250". A genuine value of -1 therefore cannot be expressed through this field.
    ''' </summary>
    Private mLW As Single = -1
    ''' <summary>
    ''' A value of -1 means "not set". Any other value is written as a plain integer with no decimal
    ''' format, so 2 gives "/LC 2".
    ''' </summary>
    Private mLC As Integer = -1
    ''' <summary>
    ''' Same sentinel rule as mLC. The value is emitted as "/LJ n" with no decimal formatting.
    ''' </summary>
    Private mLJ As Integer = -1
    ''' <summary>
    ''' Same sentinel and three-decimal invariant formatting as mLW, so 10 is written as "/ML
    ''' 10.000".
    ''' </summary>
    Private mML As Single = -1
    ''' <summary>
    ''' An empty string means "not set". Otherwise the text is copied after "/D " without brackets
    ''' or escaping, so the caller must already hold complete PDF syntax, for example "[3 2] 0".
    ''' </summary>
    Private mD As String = ""
    ''' <summary>
    ''' Copied verbatim after "/RI ". A leading slash or any other PDF syntax must already be part
    ''' of the string.
    ''' </summary>
    Private mRI As String = ""
    ''' <summary>
    ''' Kept as text rather than Boolean so that "not set" (empty) stays distinct from a written
    ''' "false". The text is emitted verbatim under /OP.
    ''' </summary>
    Private mOP As String = ""
    ''' <summary>
    ''' Stroking and non-stroking overprint are separate fields. This one is emitted under the
    ''' lowercase key /op, with the same empty-means-absent rule as mOP.
    ''' </summary>
    Private mOPNonStroking As String = ""
    ''' <summary>
    ''' A value of -1 means "not set". Any other integer is emitted as "/OPM n".
    ''' </summary>
    Private mOPM As Integer = -1
    ''' <summary>
    ''' No save, count or ID method in this class reads this list. It is only exposed through
    ''' ImportedArray.
    ''' </summary>
    Private mImportedArray As ArrayList
    ''' <summary>
    ''' Literal text for /BG, emitted verbatim when not empty. It is checked independently of
    ''' mBGFunction, and each of the two produces its own /BG line when set.
    ''' </summary>
    Private mBG As String = ""
    Private mBG2 As String = ""
    ''' <summary>
    ''' When set, this function is saved as its own object before the dictionary. The dictionary
    ''' then refers to it as "/BG id 0 R", so an objectID of 17 is written as "/BG 17 0 R".
    ''' </summary>
    Private mBGFunction As PDFFunction
    Private mBG2Function As PDFFunction
    ''' <summary>
    ''' Literal /UCR text. It follows the same pairing with mUCRFunction as mBG does with
    ''' mBGFunction.
    ''' </summary>
    Private mUCR As String = ""
    Private mUCR2 As String = ""
    Private mUCRFunction As PDFFunction
    Private mUCR2Function As PDFFunction
    ''' <summary>
    ''' Literal /TR text. The save methods check it independently of mTRFunction and mTRArray, and
    ''' each one that is set adds its own /TR line.
    ''' </summary>
    Private mTR As String = ""
    Private mTR2 As String = ""
    Private mTRFunction As PDFFunction
    Private mTR2Function As PDFFunction
    ''' <summary>
    ''' A mixed list for /TR. Elements that cast to PDFFunction are saved as objects and written as
    ''' references, and every other element is written through ToString. For example, a function
    ''' with objectID 12 followed by the string "/Identity" gives "/TR [12 0 R /Identity ]".
    ''' </summary>
    Private mTRArray As ArrayList
    ''' <summary>
    ''' Same mixed-list handling as mTRArray, emitted under /TR2.
    ''' </summary>
    Private mTR2Array As ArrayList
    ''' <summary>
    ''' Literal /HT text. It is written verbatim and separately from mHTImported.
    ''' </summary>
    Private mHT As String = ""
    ''' <summary>
    ''' When set, this object is saved before the dictionary and written as "/HT id 0 R" using its
    ''' objectID.
    ''' </summary>
    Private mHTImported As t
    ''' <summary>
    ''' Same -1 sentinel and three-decimal invariant formatting as mLW, emitted under /FL.
    ''' </summary>
    Private mFL As Single = -1
    ''' <summary>
    ''' Same -1 sentinel and three-decimal invariant formatting as mLW, emitted under /SM.
    ''' </summary>
    Private mSM As Single = -1
    Private mSA As String = ""
    Private mBM As String = ""
    ''' <summary>
    ''' Literal /SMask text, for example a name. It is written independently of mSMaskImported.
    ''' </summary>
    Private msMask As String = ""
    ''' <summary>
    ''' When set, this soft-mask object is saved before the dictionary and referenced as "/SMask id
    ''' 0 R".
    ''' </summary>
    Private mSMaskImported As pdf4net_symbol000011
    ''' <summary>
    ''' A value of -1 means "not set". Otherwise the value is written with three decimals in the
    ''' invariant culture, so 0.5 gives "/CA 0.500".
    ''' </summary>
    Private mCA As Single = -1
    ''' <summary>
    ''' The non-stroking counterpart of mCA, emitted under the lowercase key /ca with the same
    ''' formatting.
    ''' </summary>
    Private mCANonStroking As Single = -1
    ''' <summary>
    ''' Stored as text so that empty can mean "absent". The value is written verbatim under /AIS.
    ''' </summary>
    Private mAIS As String = ""
    ''' <summary>
    ''' Stored as text so that empty can mean "absent". The value is written verbatim under /TK.
    ''' </summary>
    Private mTK As String = ""

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Read and written only by callers. Neither save method puts this name into the output.
    ''' </summary>
    Public Property ExtGStateName() As String
        Get
            Return mExtGStateName
        End Get
        Set(ByVal Value As String)
            mExtGStateName = Value
        End Set
    End Property

    '/LW number              number
    Public Property LW() As Single
        Get
            Return mLW
        End Get
        Set(ByVal Value As Single)
            mLW = Value
        End Set
    End Property

    '/LC integer             integer
    Public Property LC() As Integer
        Get
            Return mLC
        End Get
        Set(ByVal Value As Integer)
            mLC = Value
        End Set
    End Property

    '/LJ integer             integer
    Public Property LJ() As Integer
        Get
            Return mLJ
        End Get
        Set(ByVal Value As Integer)
            mLJ = Value
        End Set
    End Property

    '/ML number              number
    Public Property ML() As Single
        Get
            Return mML
        End Get
        Set(ByVal Value As Single)
            mML = Value
        End Set
    End Property

    '/D array                array
    Public Property D() As String
        Get
            ' The returned text is emitted unchanged, so any value set here must already be valid
            ' PDF array syntax.
            Return mD
        End Get
        Set(ByVal Value As String)
            mD = Value
        End Set
    End Property

    '/RI name                name
    Public Property RI() As String
        Get
            Return mRI
        End Get
        Set(ByVal Value As String)
            mRI = Value
        End Set
    End Property

    '/OP boolean             boolean
    Public Property OP() As String
        Get
            Return mOP
        End Get
        Set(ByVal Value As String)
            mOP = Value
        End Set
    End Property

    '/op boolean             boolean
    Public Property OPNonStroking() As String
        Get
            Return mOPNonStroking
        End Get
        Set(ByVal Value As String)
            mOPNonStroking = Value
        End Set
    End Property

    '/OPM integer            integer
    Public Property OPM() As Integer
        Get
            Return mOPM
        End Get
        Set(ByVal Value As Integer)
            mOPM = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes a list that none of this class's save, count or ID methods visit.
    ''' </summary>
    Public Property ImportedArray() As ArrayList
        Get
            Return mImportedArray
        End Get
        Set(ByVal Value As ArrayList)
            mImportedArray = Value
        End Set
    End Property

    '/BG function           function dictionary
    Public Property BG() As String
        Get
            Return mBG
        End Get
        Set(ByVal Value As String)
            mBG = Value
        End Set
    End Property

    '/BG function           function dictionary
    Public Property BGFunction() As PDFFunction
        Get
            Return mBGFunction
        End Get
        Set(ByVal Value As PDFFunction)
            mBGFunction = Value
        End Set
    End Property

    '/BG2 function          function; name; or
    '                          dictionary or array
    Public Property BG2() As String
        Get
            Return mBG2
        End Get
        Set(ByVal Value As String)
            mBG2 = Value
        End Set
    End Property

    '/BG2 function          function; name; or
    '                          dictionary or array
    Public Property BG2Function() As PDFFunction
        Get
            Return mBG2Function
        End Get
        Set(ByVal Value As PDFFunction)
            mBG2Function = Value
        End Set
    End Property

    '/UCR function          function dictionary
    Public Property UCR() As String
        Get
            Return mUCR
        End Get
        Set(ByVal Value As String)
            mUCR = Value
        End Set
    End Property

    '/UCR function          function dictionary
    Public Property UCRFunction() As PDFFunction
        Get
            Return mUCRFunction
        End Get
        Set(ByVal Value As PDFFunction)
            mUCRFunction = Value
        End Set
    End Property

    '/UCR2 function          function; name; or
    '                          dictionary or array
    Public Property UCR2() As String
        Get
            Return mUCR2
        End Get
        Set(ByVal Value As String)
            mUCR2 = Value
        End Set
    End Property

    ''' <summary>
    ''' When not Nothing, this function is saved, counted and given an ID together with the other
    ''' children, and it is referenced under /UCR2.
    ''' </summary>
    Public Property UCR2Function() As PDFFunction
        Get
            Return mUCR2Function
        End Get
        Set(ByVal Value As PDFFunction)
            mUCR2Function = Value
        End Set
    End Property

    '/TR function            function; name; or
    '                         array or dictionary
    Public Property TR() As String
        Get
            Return mTR
        End Get
        Set(ByVal Value As String)
            mTR = Value
        End Set
    End Property

    '/TR function            function; name; or
    '                         array or dictionary
    Public Property TRFunction() As PDFFunction
        Get
            Return mTRFunction
        End Get
        Set(ByVal Value As PDFFunction)
            mTRFunction = Value
        End Set
    End Property

    '/TR function            function; name; or
    '                         array or dictionary
    Public Property TRArray() As ArrayList
        Get
            ' The list's elements may be PDFFunction objects or any other values. Only the
            ' functions are visited by the child passes, while every element is written into the
            ' /TR array.
            Return mTRArray
        End Get
        Set(ByVal Value As ArrayList)
            mTRArray = Value
        End Set
    End Property

    '/TR2 function            function; name; or
    '                         array or dictionary
    Public Property TR2() As String
        Get
            Return mTR2
        End Get
        Set(ByVal Value As String)
            mTR2 = Value
        End Set
    End Property

    '/TR2 function            function; name; or
    '                         array or dictionary
    Public Property TR2Function() As PDFFunction
        Get
            Return mTR2Function
        End Get
        Set(ByVal Value As PDFFunction)
            mTR2Function = Value
        End Set
    End Property

    '/TR2 function            function; name; or
    '                         array or dictionary
    Public Property TR2Array() As ArrayList
        Get
            Return mTR2Array
        End Get
        Set(ByVal Value As ArrayList)
            mTR2Array = Value
        End Set
    End Property

    '/HT function           function, stream or name
    Public Property HT() As String
        Get
            Return mHT
        End Get
        Set(ByVal Value As String)
            mHT = Value
        End Set
    End Property

    '/HT function           function, stream or name
    Public Property HTImported() As t
        Get
            ' Setting this includes the object in every child pass: ID assignment, counting,
            ' first-page assignment, deletion and saving.
            Return mHTImported
        End Get
        Set(ByVal Value As t)
            mHTImported = Value
        End Set
    End Property

    '/FL number              number
    Public Property FL() As Single
        Get
            Return mFL
        End Get
        Set(ByVal Value As Single)
            mFL = Value
        End Set
    End Property

    '/SM number              number
    Public Property SM() As Single
        Get
            Return mSM
        End Get
        Set(ByVal Value As Single)
            mSM = Value
        End Set
    End Property

    '/SA boolean             boolean
    Public Property SA() As String
        Get
            Return mSA
        End Get
        Set(ByVal Value As String)
            mSA = Value
        End Set
    End Property

    '/BM name or array       name or array
    Public Property BM() As String
        Get
            Return mBM
        End Get
        Set(ByVal Value As String)
            mBM = Value
        End Set
    End Property

    '/SMask (see
    '    Transparency)
    '            dictionary or name
    Public Property SMask() As String
        Get
            Return msMask
        End Get
        Set(ByVal Value As String)
            msMask = Value
        End Set
    End Property

    Public Property SMaskImported() As pdf4net_symbol000011
        Get
            ' Setting this includes the soft-mask object in every child pass, and it is referenced
            ' under /SMask.
            Return mSMaskImported
        End Get
        Set(ByVal Value As pdf4net_symbol000011)
            mSMaskImported = Value
        End Set
    End Property

    '/CA number              number
    Public Property CA() As Single
        Get
            Return mCA
        End Get
        Set(ByVal Value As Single)
            mCA = Value
        End Set
    End Property

    '/ca number              number
    Public Property CANonStroking() As Single
        Get
            Return mCANonStroking
        End Get
        Set(ByVal Value As Single)
            mCANonStroking = Value
        End Set
    End Property

    '/AIS boolean            boolean
    Public Property AIS() As String
        Get
            Return mAIS
        End Get
        Set(ByVal Value As String)
            mAIS = Value
        End Set
    End Property

    '/TK ’gs_alpha’ boolean  boolean
    Public Property TK() As String
        Get
            Return mTK
        End Get
        Set(ByVal Value As String)
            mTK = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Writes every child object first, then calls the base, then builds and writes this object's
    ''' dictionary text. The children must come first so that their objectID values are known when
    ''' the references are formatted. The offset parameter is passed by reference to each child call
    ''' and to the base call, in that order.
    ''' </summary>
    Friend Overrides Sub SaveImportedPDFObjectToStream(ByVal pdfStream As Stream, ByRef offset As Integer)

        ' The object is skipped only when it has already been saved and the last save went to this
        ' same stream instance. A save to a different stream writes everything again.
        If Me.isObjectSaved = True Then
            If Me.lastSaveObjectStream Is pdfStream Then Return
        End If

        If mBGFunction IsNot Nothing Then
            ' The child is given this object's document only for the duration of its own save. It
            ' is detached right afterwards, so the child holds no document reference between
            ' saves.
            mBGFunction.document = Me.document
            mBGFunction.SaveImportedPDFObjectToStream(pdfStream, offset)
            mBGFunction.document = Nothing
        End If

        If mBG2Function IsNot Nothing Then
            mBG2Function.document = Me.document
            mBG2Function.SaveImportedPDFObjectToStream(pdfStream, offset)
            mBG2Function.document = Nothing
        End If

        If mUCRFunction IsNot Nothing Then
            mUCRFunction.document = Me.document
            mUCRFunction.SaveImportedPDFObjectToStream(pdfStream, offset)
            mUCRFunction.document = Nothing
        End If

        If mUCR2Function IsNot Nothing Then
            mUCR2Function.document = Me.document
            mUCR2Function.SaveImportedPDFObjectToStream(pdfStream, offset)
            mUCR2Function.document = Nothing
        End If

        If mTRFunction IsNot Nothing Then
            mTRFunction.document = Me.document
            mTRFunction.SaveImportedPDFObjectToStream(pdfStream, offset)
            mTRFunction.document = Nothing
        End If

        ' Only PDFFunction elements are saved as separate objects. Non-function elements have no
        ' object of their own and appear only inline in the /TR array written further down.
        If mTRArray IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                ' TryCast yields Nothing for elements of other types instead of throwing, so mixed
                ' lists are walked safely.
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.document = Me.document
                    tfunction.SaveImportedPDFObjectToStream(pdfStream, offset)
                    tfunction.document = Nothing
                End If
                tcount += 1
            End While
        End If

        If mTR2Function IsNot Nothing Then
            mTR2Function.document = Me.document
            mTR2Function.SaveImportedPDFObjectToStream(pdfStream, offset)
            mTR2Function.document = Nothing
        End If

        ' The same element-by-element handling as the /TR list, applied to the /TR2 list.
        If mTR2Array IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.document = Me.document
                    tfunction.SaveImportedPDFObjectToStream(pdfStream, offset)
                    tfunction.document = Nothing
                End If
                tcount += 1
            End While
        End If

        ' The halftone object is saved through the same document attach-and-detach sequence used
        ' for the functions.
        If mHTImported IsNot Nothing Then
            mHTImported.document = Me.document
            mHTImported.SaveImportedPDFObjectToStream(pdfStream, offset)
            mHTImported.document = Nothing
        End If

        ' The soft mask is the last child written before the base call and the dictionary itself.
        If mSMaskImported IsNot Nothing Then
            mSMaskImported.document = Me.document
            mSMaskImported.SaveImportedPDFObjectToStream(pdfStream, offset)
            mSMaskImported.document = Nothing
        End If

        ' This runs after all children have been written and before this object's own text is
        ' built.
        MyBase.SaveImportedPDFObjectToStream(pdfStream, offset)

        Dim tobjString As New StringBuilder
        ' The object header uses generation 0, so objectID 42 produces "42 0 obj".
        tobjString.AppendFormat("{0} 0 obj" & ControlChars.Lf, objectID)
        tobjString.Append("<<" & ControlChars.Lf)

        tobjString.Append("/Type /ExtGState" & ControlChars.Lf)

        ' Numeric entries are tested against the -1 sentinel. Text entries further down are tested
        ' against the empty string.
        If mLW <> -1 Then
            ' The invariant culture forces a dot as the decimal separator regardless of the
            ' machine's locale, so 1.5 is written as "1.500" and not "1,500".
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/LW {0:0.000}" & ControlChars.Lf, mLW)
        End If

        If mLC <> -1 Then
            tobjString.AppendFormat("/LC {0}" & ControlChars.Lf, mLC)
        End If

        If mLJ <> -1 Then
            tobjString.AppendFormat("/LJ {0}" & ControlChars.Lf, mLJ)
        End If

        If mML <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/ML {0:0.000}" & ControlChars.Lf, mML)
        End If

        ' Text entries are appended verbatim with no quoting or escaping.
        If mD <> "" Then
            tobjString.AppendFormat("/D {0}" & ControlChars.Lf, mD)
        End If

        If mRI <> "" Then
            tobjString.AppendFormat("/RI {0}" & ControlChars.Lf, mRI)
        End If

        If mOP <> "" Then
            tobjString.AppendFormat("/OP {0}" & ControlChars.Lf, mOP)
        End If

        If mOPNonStroking <> "" Then
            tobjString.AppendFormat("/op {0}" & ControlChars.Lf, mOPNonStroking)
        End If

        If mOPM <> -1 Then
            tobjString.AppendFormat("/OPM {0}" & ControlChars.Lf, mOPM)
        End If

        If mBG <> "" Then
            tobjString.AppendFormat("/BG {0}" & ControlChars.Lf, mBG)
        End If

        ' A function child is written as an indirect reference built from the objectID that it
        ' received during ID assignment.
        If mBGFunction IsNot Nothing Then
            tobjString.AppendFormat("/BG {0} 0 R" & ControlChars.Lf, mBGFunction.objectID)
        End If

        If mBG2 <> "" Then
            tobjString.AppendFormat("/BG2 {0}" & ControlChars.Lf, mBG2)
        End If

        If mBG2Function IsNot Nothing Then
            tobjString.AppendFormat("/BG2 {0} 0 R" & ControlChars.Lf, mBG2Function.objectID)
        End If

        If mUCR <> "" Then
            tobjString.AppendFormat("/UCR {0}" & ControlChars.Lf, mUCR)
        End If

        If mUCRFunction IsNot Nothing Then
            tobjString.AppendFormat("/UCR {0} 0 R" & ControlChars.Lf, mUCRFunction.objectID)
        End If

        If mUCR2 <> "" Then
            tobjString.AppendFormat("/UCR2 {0}" & ControlChars.Lf, mUCR2)
        End If

        If mUCR2Function IsNot Nothing Then
            tobjString.AppendFormat("/UCR2 {0} 0 R" & ControlChars.Lf, mUCR2Function.objectID)
        End If

        If mTR <> "" Then
            tobjString.AppendFormat("/TR {0}" & ControlChars.Lf, mTR)
        End If

        If mTRFunction IsNot Nothing Then
            tobjString.AppendFormat("/TR {0} 0 R" & ControlChars.Lf, mTRFunction.objectID)
        End If

        ' The array is opened even when the list is empty, so an empty list produces "/TR []".
        If mTRArray IsNot Nothing Then
            tobjString.Append("/TR [")
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    ' Function elements become references such as "12 0 R " with a trailing space.
                    ' The space separates items, so a trailing space remains before the closing
                    ' bracket.
                    tobjString.AppendFormat("{0} 0 R ", tfunction.objectID)
                Else
                    ' Non-function elements are written through ToString, so they must already be
                    ' in PDF form, for example a name with its slash.
                    tobjString.AppendFormat("{0} ", mTRArray(tcount).ToString)
                End If
                tcount += 1
            End While
            tobjString.Append("]" & ControlChars.Lf)
        End If

        If mTR2 <> "" Then
            tobjString.AppendFormat("/TR2 {0}" & ControlChars.Lf, mTR2)
        End If

        If mTR2Function IsNot Nothing Then
            tobjString.AppendFormat("/TR2 {0} 0 R" & ControlChars.Lf, mTR2Function.objectID)
        End If

        ' The same array construction as for /TR, emitted under /TR2.
        If mTR2Array IsNot Nothing Then
            tobjString.Append("/TR2 [")
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tobjString.AppendFormat("{0} 0 R ", tfunction.objectID)
                Else
                    tobjString.AppendFormat("{0} ", mTR2Array(tcount).ToString)
                End If
                tcount += 1
            End While
            tobjString.Append("]" & ControlChars.Lf)
        End If

        If mHT <> "" Then
            tobjString.AppendFormat("/HT {0}" & ControlChars.Lf, mHT)
        End If

        ' The halftone child is referenced by its objectID in the same "N 0 R" form as the
        ' function references.
        If mHTImported IsNot Nothing Then
            tobjString.AppendFormat("/HT {0} 0 R" & ControlChars.Lf, mHTImported.objectID)
        End If

        If mFL <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/FL {0:0.000}" & ControlChars.Lf, mFL)
        End If

        If mSM <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/SM {0:0.000}" & ControlChars.Lf, mSM)
        End If

        If mSA <> "" Then
            tobjString.AppendFormat("/SA {0}" & ControlChars.Lf, mSA)
        End If

        If mBM <> "" Then
            tobjString.AppendFormat("/BM {0}" & ControlChars.Lf, mBM)
        End If

        If msMask <> "" Then
            tobjString.AppendFormat("/SMask {0}" & ControlChars.Lf, msMask)
        End If

        ' The soft-mask child is referenced by its objectID.
        If mSMaskImported IsNot Nothing Then
            tobjString.AppendFormat("/SMask {0} 0 R" & ControlChars.Lf, mSMaskImported.objectID)
        End If

        If mCA <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/CA {0:0.000}" & ControlChars.Lf, mCA)
        End If

        ' The lowercase /ca key takes its value from mCANonStroking, while the uppercase /CA key
        ' above takes its value from mCA.
        If mCANonStroking <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/ca {0:0.000}" & ControlChars.Lf, mCANonStroking)
        End If

        If mAIS <> "" Then
            tobjString.AppendFormat("/AIS {0}" & ControlChars.Lf, mAIS)
        End If

        If mTK <> "" Then
            tobjString.AppendFormat("/TK {0}" & ControlChars.Lf, mTK)
        End If

        ' Closes the dictionary and the indirect object, each on its own line ending in a line
        ' feed.
        tobjString.Append(">>" & ControlChars.Lf)
        tobjString.Append("endobj" & ControlChars.Lf)

        ' This path writes the text without touching the cross-reference table. SaveObject, by
        ' contrast, records the written length.
        WriteStringToStream(pdfStream, tobjString.ToString)
    End Sub

    ''' <summary>
    ''' Forwards the delete request to each single child object that is set, in field order, and
    ''' finally to the base.
    ''' </summary>
    Friend Overrides Sub DeleteImportedPDFObjects(ByVal pdfStream As Stream)

        'functions
        If mBGFunction IsNot Nothing Then
            mBGFunction.DeleteImportedPDFObjects(pdfStream)
        End If

        'background 2 function
        If mBG2Function IsNot Nothing Then
            mBG2Function.DeleteImportedPDFObjects(pdfStream)
        End If

        'ucr function
        If mUCRFunction IsNot Nothing Then
            mUCRFunction.DeleteImportedPDFObjects(pdfStream)
        End If

        'ucr2 function
        If mUCR2Function IsNot Nothing Then
            mUCR2Function.DeleteImportedPDFObjects(pdfStream)
        End If

        'transfer function
        If mTRFunction IsNot Nothing Then
            mTRFunction.DeleteImportedPDFObjects(pdfStream)
        End If

        'transfer function 2
        If mTR2Function IsNot Nothing Then
            mTR2Function.DeleteImportedPDFObjects(pdfStream)
        End If

        'halftone
        If mHTImported IsNot Nothing Then
            mHTImported.DeleteImportedPDFObjects(pdfStream)
        End If

        'soft mask
        If mSMaskImported IsNot Nothing Then
            mSMaskImported.DeleteImportedPDFObjects(pdfStream)
        End If

        MyBase.DeleteImportedPDFObjects(pdfStream)
    End Sub

    ''' <summary>
    ''' Returns how many indirect objects are reachable through this object's children. Each child
    ''' that passes its check adds 1 for itself plus whatever its own CountPDFObjects returns. For
    ''' example, a /BG function with no children plus a soft mask whose count returns 2 gives 1 + 0
    ''' + 1 + 2 = 4. This object itself is not included in the total, because the holder adds it,
    ''' just as this method adds 1 for each of its own children.
    ''' </summary>
    Friend Overrides Function CountPDFObjects(ByVal recursivePDFObjId As Guid) As Integer

        ' Runs before any child is counted.
        MyBase.CountPDFObjects(recursivePDFObjId)

        ' Counting starts at zero for this object, and only the children's totals are added below.
        Dim pdfObjCount As Integer = 0

        'functions
        If mBGFunction IsNot Nothing Then
            ' A function child contributes nothing when dsc returns True for the Guid. The same
            ' Guid is passed down unchanged, so every nested call checks against the same value.
            If Not mBGFunction.dsc(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mBGFunction.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'background 2 function
        If mBG2Function IsNot Nothing Then
            If Not mBG2Function.dsc(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mBG2Function.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'ucr function
        If mUCRFunction IsNot Nothing Then
            If Not mUCRFunction.dsc(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mUCRFunction.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'ucr2 function
        If mUCR2Function IsNot Nothing Then
            If Not mUCR2Function.dsc(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mUCR2Function.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'transfer function
        If mTRFunction IsNot Nothing Then
            If Not mTRFunction.dsc(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mTRFunction.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'transfer function array
        If mTRArray IsNot Nothing Then
            ' Only list elements that are PDFFunction are counted. Other values are inline text
            ' and add no object.
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                ' AndAlso short-circuits, so dsc is called only on elements that cast to
                ' PDFFunction.
                If tfunction IsNot Nothing AndAlso Not tfunction.dsc(recursivePDFObjId) Then
                    pdfObjCount += 1
                    pdfObjCount += tfunction.CountPDFObjects(recursivePDFObjId)
                End If
                tcount += 1
            End While
        End If

        'transfer function 2
        If mTR2Function IsNot Nothing Then
            If Not mTR2Function.dsc(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mTR2Function.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'transfer function 2 array
        If mTR2Array IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing AndAlso Not tfunction.dsc(recursivePDFObjId) Then
                    pdfObjCount += 1
                    pdfObjCount += tfunction.CountPDFObjects(recursivePDFObjId)
                End If
                tcount += 1
            End While
        End If

        'halftone
        If mHTImported IsNot Nothing Then
            ' The halftone and soft-mask children are checked with dua rather than dsc. Either
            ' child adds 1 plus its own count only when that call returns False.
            If Not mHTImported.dua(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mHTImported.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'soft mask
        If mSMaskImported IsNot Nothing Then
            If Not mSMaskImported.dua(recursivePDFObjId) Then
                pdfObjCount += 1
                pdfObjCount += mSMaskImported.CountPDFObjects(recursivePDFObjId)
            End If
        End If

        'set the flag to indicate that all object referenced by this object were counted
        Me.isObjectCounted = True

        ' The returned value holds the children's totals only, and the flag set above is left True
        ' afterwards.
        Return pdfObjCount

    End Function

    ''' <summary>
    ''' Passes the same first-page ID to the base first and then to every child, including the
    ''' function elements inside both transfer lists.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)

        MyBase.AssignObjectToFirstPage(firstPageID)

        If mBGFunction IsNot Nothing Then
            mBGFunction.AssignObjectToFirstPage(firstPageID)
        End If

        If mBG2Function IsNot Nothing Then
            mBG2Function.AssignObjectToFirstPage(firstPageID)
        End If

        If mUCRFunction IsNot Nothing Then
            mUCRFunction.AssignObjectToFirstPage(firstPageID)
        End If

        If mUCR2Function IsNot Nothing Then
            mUCR2Function.AssignObjectToFirstPage(firstPageID)
        End If

        If mTRFunction IsNot Nothing Then
            mTRFunction.AssignObjectToFirstPage(firstPageID)
        End If

        ' Non-function elements of the list are skipped here because they have no object to
        ' assign.
        If mTRArray IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.AssignObjectToFirstPage(firstPageID)
                End If
                tcount += 1
            End While
        End If

        If mTR2Function IsNot Nothing Then
            mTR2Function.AssignObjectToFirstPage(firstPageID)
        End If

        If mTR2Array IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.AssignObjectToFirstPage(firstPageID)
                End If
                tcount += 1
            End While
        End If

        If mHTImported IsNot Nothing Then
            mHTImported.AssignObjectToFirstPage(firstPageID)
        End If

        If mSMaskImported IsNot Nothing Then
            mSMaskImported.AssignObjectToFirstPage(firstPageID)
        End If

    End Sub

    ''' <summary>
    ''' Assigns IDs to every child before this object, threading the same pdfObjectID through each
    ''' call by reference. The order of these calls is the order in which the children draw from
    ''' that shared counter, and this object's own base call draws last.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)

        'functions
        If mBGFunction IsNot Nothing Then
            mBGFunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        'background 2 function
        If mBG2Function IsNot Nothing Then
            mBG2Function.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        'ucr function
        If mUCRFunction IsNot Nothing Then
            mUCRFunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        'ucr2 function
        If mUCR2Function IsNot Nothing Then
            mUCR2Function.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        'transfer function
        If mTRFunction IsNot Nothing Then
            mTRFunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        'transfer function
        If mTRArray IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
                tcount += 1
            End While
        End If

        'transfer function 2
        If mTR2Function IsNot Nothing Then
            mTR2Function.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        If mTR2Array IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
                tcount += 1
            End While
        End If

        'halftone
        If mHTImported IsNot Nothing Then
            mHTImported.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        'soft mask
        If mSMaskImported IsNot Nothing Then
            mSMaskImported.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        ' Runs only after every child has been visited.
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

    End Sub

    ''' <summary>
    ''' Saves the children first and then writes this dictionary for the given document. It returns
    ''' immediately when IsSaved reports that this object was already saved in the document's
    ''' current session, so repeated references within one save write it only once.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

        ' The session ID comes from the document, so a later save with a different session ID
        ' passes this check again.
        If (IsSaved(doc.PDFDocSessionID)) Then
            Return
        End If

        'functions
        If mBGFunction IsNot Nothing Then
            ' Each child gets the same document and stream, so its output lands before this
            ' dictionary in the same file.
            mBGFunction.SaveObject(doc, pdfStream)
        End If

        'background 2 function
        If mBG2Function IsNot Nothing Then
            mBG2Function.SaveObject(doc, pdfStream)
        End If

        'ucr function
        If mUCRFunction IsNot Nothing Then
            mUCRFunction.SaveObject(doc, pdfStream)
        End If

        'ucr2 function
        If mUCR2Function IsNot Nothing Then
            mUCR2Function.SaveObject(doc, pdfStream)
        End If

        'transfer function
        If mTRFunction IsNot Nothing Then
            mTRFunction.SaveObject(doc, pdfStream)
        End If

        'transfer function
        If mTRArray IsNot Nothing Then
            ' As in the other passes, only PDFFunction elements are saved. Other values appear
            ' inline in the /TR array text.
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.SaveObject(doc, pdfStream)
                End If
                tcount += 1
            End While
        End If

        'transfer function 2
        If mTR2Function IsNot Nothing Then
            mTR2Function.SaveObject(doc, pdfStream)
        End If

        If mTR2Array IsNot Nothing Then
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tfunction.SaveObject(doc, pdfStream)
                End If
                tcount += 1
            End While
        End If

        'halftone
        If mHTImported IsNot Nothing Then
            mHTImported.SaveObject(doc, pdfStream)
        End If

        'soft mask
        If mSMaskImported IsNot Nothing Then
            mSMaskImported.SaveObject(doc, pdfStream)
        End If

        ' Called after every child has been saved and before this object's text is assembled.
        MyBase.SaveObject(doc, pdfStream)

        Dim tobjString As New StringBuilder
        ' The header and every entry below follow the same sentinel and formatting rules as
        ' SaveImportedPDFObjectToStream, so both paths produce the same dictionary text for the
        ' same field values.
        tobjString.AppendFormat("{0} 0 obj" & ControlChars.Lf, objectID)
        tobjString.Append("<<" & ControlChars.Lf)

        tobjString.Append("/Type /ExtGState" & ControlChars.Lf)

        ' A -1 value omits the entry, and any other value is written with three decimals in the
        ' invariant culture.
        If mLW <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/LW {0:0.000}" & ControlChars.Lf, mLW)
        End If

        If mLC <> -1 Then
            tobjString.AppendFormat("/LC {0}" & ControlChars.Lf, mLC)
        End If

        If mLJ <> -1 Then
            tobjString.AppendFormat("/LJ {0}" & ControlChars.Lf, mLJ)
        End If

        If mML <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/ML {0:0.000}" & ControlChars.Lf, mML)
        End If

        If mD <> "" Then
            tobjString.AppendFormat("/D {0}" & ControlChars.Lf, mD)
        End If

        If mRI <> "" Then
            tobjString.AppendFormat("/RI {0}" & ControlChars.Lf, mRI)
        End If

        If mOP <> "" Then
            tobjString.AppendFormat("/OP {0}" & ControlChars.Lf, mOP)
        End If

        If mOPNonStroking <> "" Then
            tobjString.AppendFormat("/op {0}" & ControlChars.Lf, mOPNonStroking)
        End If

        If mOPM <> -1 Then
            tobjString.AppendFormat("/OPM {0}" & ControlChars.Lf, mOPM)
        End If

        If mBG <> "" Then
            tobjString.AppendFormat("/BG {0}" & ControlChars.Lf, mBG)
        End If

        ' Each function child that is set is referenced by the objectID it received in
        ' AssignObjectID.
        If mBGFunction IsNot Nothing Then
            tobjString.AppendFormat("/BG {0} 0 R" & ControlChars.Lf, mBGFunction.objectID)
        End If

        If mBG2 <> "" Then
            tobjString.AppendFormat("/BG2 {0}" & ControlChars.Lf, mBG2)
        End If

        If mBG2Function IsNot Nothing Then
            tobjString.AppendFormat("/BG2 {0} 0 R" & ControlChars.Lf, mBG2Function.objectID)
        End If

        If mUCR <> "" Then
            tobjString.AppendFormat("/UCR {0}" & ControlChars.Lf, mUCR)
        End If

        If mUCRFunction IsNot Nothing Then
            tobjString.AppendFormat("/UCR {0} 0 R" & ControlChars.Lf, mUCRFunction.objectID)
        End If

        If mUCR2 <> "" Then
            tobjString.AppendFormat("/UCR2 {0}" & ControlChars.Lf, mUCR2)
        End If

        If mUCR2Function IsNot Nothing Then
            tobjString.AppendFormat("/UCR2 {0} 0 R" & ControlChars.Lf, mUCR2Function.objectID)
        End If

        If mTR <> "" Then
            tobjString.AppendFormat("/TR {0}" & ControlChars.Lf, mTR)
        End If

        If mTRFunction IsNot Nothing Then
            tobjString.AppendFormat("/TR {0} 0 R" & ControlChars.Lf, mTRFunction.objectID)
        End If

        ' The list becomes a bracketed array that mixes "N 0 R" references and ToString text in
        ' list order.
        If mTRArray IsNot Nothing Then
            tobjString.Append("/TR [")
            Dim tcount As Integer = 0
            While tcount < mTRArray.Count
                Dim tfunction As PDFFunction = TryCast(mTRArray(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tobjString.AppendFormat("{0} 0 R ", tfunction.objectID)
                Else
                    tobjString.AppendFormat("{0} ", mTRArray(tcount).ToString)
                End If
                tcount += 1
            End While
            tobjString.Append("]" & ControlChars.Lf)
        End If

        If mTR2 <> "" Then
            tobjString.AppendFormat("/TR2 {0}" & ControlChars.Lf, mTR2)
        End If

        If mTR2Function IsNot Nothing Then
            tobjString.AppendFormat("/TR2 {0} 0 R" & ControlChars.Lf, mTR2Function.objectID)
        End If

        ' The /TR2 array is built in the same way, and an empty list still writes "/TR2 []".
        If mTR2Array IsNot Nothing Then
            tobjString.Append("/TR2 [")
            Dim tcount As Integer = 0
            While tcount < mTR2Array.Count
                Dim tfunction As PDFFunction = TryCast(mTR2Array(tcount), PDFFunction)
                If tfunction IsNot Nothing Then
                    tobjString.AppendFormat("{0} 0 R ", tfunction.objectID)
                Else
                    tobjString.AppendFormat("{0} ", mTR2Array(tcount).ToString)
                End If
                tcount += 1
            End While
            tobjString.Append("]" & ControlChars.Lf)
        End If


        If mHT <> "" Then
            tobjString.AppendFormat("/HT {0}" & ControlChars.Lf, mHT)
        End If

        ' The halftone reference uses the child's objectID in "N 0 R" form.
        If mHTImported IsNot Nothing Then
            tobjString.AppendFormat("/HT {0} 0 R" & ControlChars.Lf, mHTImported.objectID)
        End If

        If mFL <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/FL {0:0.000}" & ControlChars.Lf, mFL)
        End If

        If mSM <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/SM {0:0.000}" & ControlChars.Lf, mSM)
        End If

        If mSA <> "" Then
            tobjString.AppendFormat("/SA {0}" & ControlChars.Lf, mSA)
        End If

        If mBM <> "" Then
            tobjString.AppendFormat("/BM {0}" & ControlChars.Lf, mBM)
        End If

        If msMask <> "" Then
            tobjString.AppendFormat("/SMask {0}" & ControlChars.Lf, msMask)
        End If

        ' The soft-mask reference uses the child's objectID.
        If mSMaskImported IsNot Nothing Then
            tobjString.AppendFormat("/SMask {0} 0 R" & ControlChars.Lf, mSMaskImported.objectID)
        End If

        If mCA <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/CA {0:0.000}" & ControlChars.Lf, mCA)
        End If

        If mCANonStroking <> -1 Then
            tobjString.AppendFormat(CultureInfo.InvariantCulture, "/ca {0:0.000}" & ControlChars.Lf, mCANonStroking)
        End If

        If mAIS <> "" Then
            tobjString.AppendFormat("/AIS {0}" & ControlChars.Lf, mAIS)
        End If

        If mTK <> "" Then
            tobjString.AppendFormat("/TK {0}" & ControlChars.Lf, mTK)
        End If

        ' Closes the dictionary and the object before the whole text is handed to
        ' WriteObjectToStream.
        tobjString.Append(">>" & ControlChars.Lf)
        tobjString.Append("endobj" & ControlChars.Lf)

        'write object to stream
        Dim start As Long = pdfStream.Position
        ' start was taken just before this write and endPosition is taken right after it, so their
        ' difference is the byte length of the object. For example, start 1000 and end 1184 record
        ' a length of 184 for objectID.
        WriteObjectToStream(pdfStream, tobjString)
        Dim endPosition As Long = pdfStream.Position

        'update cross reference table for the current save
        doc.UpdateCrossReferenceTableEntry(objectID, endPosition - start)

    End Sub

#End Region


End Class
End Namespace
