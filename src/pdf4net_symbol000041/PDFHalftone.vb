' Writes a PDF halftone dictionary, starting with /Type /Halftone, as text. Only fields that
' differ from their unset markers are included: -1 for numbers and an empty string for names. The
' spot function, the transfer function and each halftone reached through the colorants list are
' dependents. Numbering, first-page assignment, counting, both write paths and pdf4net_symbol00004
' all visit them, and the write paths emit them before this dictionary, which points to them as "n
' 0 R". One write path is guarded by the saved flag and the target stream, the other by the
' document's save session, which also records the byte length.
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol000041

Friend Class PDFHalftone
    Inherits PDFFile.PDFImportedObject


    Private _data As Byte() = Nothing
    ''' <summary>
    ''' -1 means unset for this field and for every other numeric field in this class; a field equal
    ''' to -1 is left out of the dictionary.
    ''' </summary>
    Private _halftoneType As Integer = -1
    Private _halftoneName As String = ""
    Private _frequency As Single = -1
    Private _angle As Single = -1
    ''' <summary>
    ''' Written verbatim as the /SpotFunction value when not empty. The object form, _spotFunction,
    ''' is written as a reference instead.
    ''' </summary>
    Private _spotFunctionName As String = ""
    ''' <summary>
    ''' Written as a separate indirect object before this dictionary, then referenced by its object
    ''' number.
    ''' </summary>
    Private _spotFunction As Functions.PDFFunction
    ''' <summary>
    ''' Written verbatim, so it must already be PDF syntax; an empty string leaves the key out.
    ''' </summary>
    Private _accurateScreens As String = ""
    Private _transferFunctionName As String = ""
    Private _transferFunction As Functions.PDFFunction
    ''' <summary>
    ''' Each of these six size fields becomes its key (/Width, /Height, /Width2, /Height2, /Xsquare,
    ''' /Ysquare) only when it is not -1.
    ''' </summary>
    Private _width As Integer = -1
    Private _height As Integer = -1
    Private _width2 As Integer = -1
    Private _height2 As Integer = -1
    Private _xsquare As Integer = -1
    Private _ysquare As Integer = -1
    ''' <summary>
    ''' Only referenced by number as /Default. Unlike the functions and the colorants, none of this
    ''' class's traversal methods visits it.
    ''' </summary>
    Private _defaultHalftone As PDFHalftone
    ''' <summary>
    ''' Must not be Nothing, because every traversal reads Count. Each item must be a
    ''' pdf4net_symbol00003 from namespace pdf4net_symbol00005 whose pdf4net_symbol00001() returns a
    ''' PDFHalftone; any other item makes the DirectCast calls throw InvalidCastException.
    ''' </summary>
    Private _colorants As New ArrayList

    Public Property Data() As Byte()
        Get
            Return _data
        End Get
        Set(ByVal value As Byte())
            _data = value
        End Set
    End Property

    Public Property HalftoneType() As Integer
        Get
            Return _halftoneType
        End Get
        Set(ByVal value As Integer)
            _halftoneType = value
        End Set
    End Property

    Public Property HalftoneName() As String
        Get
            Return _halftoneName
        End Get
        Set(ByVal value As String)
            _halftoneName = value
        End Set
    End Property

    Public Property Frequency() As Single
        Get
            Return _frequency
        End Get
        Set(ByVal value As Single)
            _frequency = value
        End Set
    End Property

    Public Property Angle() As Single
        Get
            Return _angle
        End Get
        Set(ByVal value As Single)
            _angle = value
        End Set
    End Property

    Public Property SpotFunctionName() As String
        Get
            Return _spotFunctionName
        End Get
        Set(ByVal value As String)
            _spotFunctionName = value
        End Set
    End Property

    Public Property SpotFunction() As Functions.PDFFunction
        Get
            Return _spotFunction
        End Get
        Set(ByVal value As Functions.PDFFunction)
            _spotFunction = value
        End Set
    End Property

    Public Property AccurateScreens() As String
        Get
            Return _accurateScreens
        End Get
        Set(ByVal value As String)
            _accurateScreens = value
        End Set
    End Property

    Public Property TransferFunctionName() As String
        Get
            Return _transferFunctionName
        End Get
        Set(ByVal value As String)
            _transferFunctionName = value
        End Set
    End Property

    Public Property TransferFunction() As Functions.PDFFunction
        Get
            Return _transferFunction
        End Get
        Set(ByVal value As Functions.PDFFunction)
            _transferFunction = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Width2() As Integer
        Get
            Return _width2
        End Get
        Set(ByVal value As Integer)
            _width2 = value
        End Set
    End Property

    Public Property Height2() As Integer
        Get
            Return _height2
        End Get
        Set(ByVal value As Integer)
            _height2 = value
        End Set
    End Property

    Public Property Xsquare() As Integer
        Get
            Return _xsquare
        End Get
        Set(ByVal value As Integer)
            _xsquare = value
        End Set
    End Property

    Public Property Ysquare() As Integer
        Get
            Return _ysquare
        End Get
        Set(ByVal value As Integer)
            _ysquare = value
        End Set
    End Property

    Public Property DefaultHalftone() As PDFHalftone
        Get
            Return _defaultHalftone
        End Get
        Set(ByVal value As PDFHalftone)
            _defaultHalftone = value
        End Set
    End Property

    Public Property Colorants() As ArrayList
        Get
            Return _colorants
        End Get
        Set(ByVal value As ArrayList)
            _colorants = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the dependents and then the dictionary to outputStream. It returns early when this
    ''' object was already written to this same stream.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As IO.Stream, ByRef counter As Integer)
        If isObjectSaved = True AndAlso lastSaveObjectStream Is outputStream Then
            Exit Sub
        End If

        If Not _spotFunction Is Nothing Then
            ' The function gets this halftone's document only for the length of its own write and
            ' is reset to Nothing afterwards. The transfer function below follows the same
            ' pattern.
            _spotFunction.pdf4net_symbol00001(document)
            _spotFunction.pdf4net_symbol00003(outputStream, counter)
            _spotFunction.pdf4net_symbol00001(CType(Nothing, PDFDocument))
        End If
        If Not _transferFunction Is Nothing Then
            _transferFunction.pdf4net_symbol00001(document)
            _transferFunction.pdf4net_symbol00003(outputStream, counter)
            _transferFunction.pdf4net_symbol00001(CType(Nothing, PDFDocument))
        End If
        If _colorants.Count <> 0 Then
            Dim i As Integer = 0
            While (i < _colorants.Count)
                ' Each colorant item yields its halftone through pdf4net_symbol00001(). That
                ' halftone is attached with pdf4net_symbol00006 for its write and detached
                ' afterwards.
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                p1.pdf4net_symbol00006(document)
                p1.pdf4net_symbol00003(outputStream, counter)
                p1.pdf4net_symbol00006(CType(Nothing, PDFDocument))
                i = i + 1
            End While
        End If
        ' The base step runs only after all dependents have been written.
        MyBase.pdf4net_symbol00003(outputStream, counter)
        Dim s As New System.Text.StringBuilder
        ' For objectID 7, this produces "7 0 obj", "<<" and "/Type /Halftone" as LF-terminated
        ' lines.
        s.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10) & "/Type /Halftone" & ChrW(10), objectID)
        If _halftoneType <> -1 Then
            s.AppendFormat("/HalftoneType {0}" & ChrW(10), _halftoneType)
        End If
        If _halftoneName <> "" Then
            ' The name is first converted by pdf4net_symbol00001, then passed to dwd with the
            ' security manager, the object number and generation 0. The result is written as it
            ' comes back.
            Dim encodedName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(_halftoneName))
            s.AppendFormat("/HalftoneName {0}" & ChrW(10), encodedName)
        End If
        If _frequency <> -1 Then
            ' Invariant culture keeps a decimal point whatever the locale. The 0.#### format
            ' allows up to four decimals with no trailing zeros: 60 gives "60", 45.5 gives "45.5",
            ' and 1.23456 gives "1.2346".
            s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Frequency {0:0.####}" & ChrW(10), _frequency)
        End If
        If _angle <> -1 Then
            s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Angle {0:0.####}" & ChrW(10), _angle)
        End If
        If _spotFunctionName <> "" Then
            s.AppendFormat("/SpotFunction {0}" & ChrW(10), _spotFunctionName)
        End If
        If Not _spotFunction Is Nothing Then
            ' The reference uses the function's object number, read through PDFBaseObject.
            s.AppendFormat("/SpotFunction {0} 0 R" & ChrW(10), DirectCast(_spotFunction, PDFBaseObject).pdf4net_symbol00001())
        End If
        If _transferFunctionName <> "" Then
            s.AppendFormat("/TransferFunction {0}" & ChrW(10), _transferFunctionName)
        End If
        If Not _transferFunction Is Nothing Then
            s.AppendFormat("/TransferFunction {0} 0 R" & ChrW(10), DirectCast(_transferFunction, PDFBaseObject).pdf4net_symbol00001())
        End If
        If _accurateScreens <> "" Then
            s.AppendFormat("/AccurateScreens {0}" & ChrW(10), _accurateScreens)
        End If
        If _width <> -1 Then
            s.AppendFormat("/Width {0}" & ChrW(10), _width)
        End If
        If _height <> -1 Then
            s.AppendFormat("/Height {0}" & ChrW(10), _height)
        End If
        If _width2 <> -1 Then
            s.AppendFormat("/Width2 {0}" & ChrW(10), _width2)
        End If
        If _height2 <> -1 Then
            s.AppendFormat("/Height2 {0}" & ChrW(10), _height2)
        End If
        If _xsquare <> -1 Then
            s.AppendFormat("/Xsquare {0}" & ChrW(10), _xsquare)
        End If
        If _ysquare <> -1 Then
            s.AppendFormat("/Ysquare {0}" & ChrW(10), _ysquare)
        End If
        ' Only the reference is written here; this class never writes the default halftone's body.
        If Not _defaultHalftone Is Nothing Then
            s.AppendFormat("/Default {0} 0 R" & ChrW(10), DirectCast(_defaultHalftone, PDFBaseObject).pdf4net_symbol00001())
        End If
        If _colorants.Count <> 0 Then
            ' Writes one line per colorant. Each line is built from the item's
            ' pdf4net_symbol00001() value and the halftone's object number in "n 0 R" form.
            For i As Integer = 0 To _colorants.Count - 1
                Dim p As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                s.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(p, PDFBaseObject).pdf4net_symbol00001())
            Next
        End If
        ' There is no stream part: the object ends straight after the dictionary.
        s.Append(">>" & ChrW(10) & "endobj" & ChrW(10))
        writeStringToStream(outputStream, s.ToString)
    End Sub

    ''' <summary>
    ''' Visits the same dependents in the same order as the write path, then calls the base.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As IO.Stream)
        If Not _spotFunction Is Nothing Then _spotFunction.pdf4net_symbol00004(outputStream)
        If Not _transferFunction Is Nothing Then _transferFunction.pdf4net_symbol00004(outputStream)
        If _colorants.Count <> 0 Then
            For i As Integer = 0 To _colorants.Count - 1
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                p1.pdf4net_symbol00004(outputStream)
            Next
        End If
        MyBase.pdf4net_symbol00004(outputStream)
    End Sub

    ''' <summary>
    ''' For each dependent whose check returns False (dsc for functions, dua for colorant
    ''' halftones), adds 1 plus that dependent's own count. For example, a spot function and one
    ''' colorant, both unchecked and without dependents of their own, give 2. The base call's result
    ''' is not added.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal guid As Guid) As Integer
        MyBase.pdf4net_symbol00005(guid)
        Dim numberOfObj As Integer = 0
        If Not _spotFunction Is Nothing AndAlso _spotFunction.dsc(guid) = False Then
            numberOfObj += 1 + _spotFunction.pdf4net_symbol00001(guid)
        End If
        If Not _transferFunction Is Nothing AndAlso _transferFunction.dsc(guid) = False Then
            numberOfObj += 1 + _transferFunction.pdf4net_symbol00001(guid)
        End If
        If _colorants.Count <> 0 Then
            For i As Integer = 0 To _colorants.Count - 1
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                If p1.dua(guid) = False Then
                    numberOfObj += 1 + p1.pdf4net_symbol00005(guid)
                End If
            Next
        End If
        isObjectCounted = True
        Return numberOfObj
    End Function


    ''' <summary>
    ''' The base call runs first, then every dependent receives the same first-page id.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)
        If Not _spotFunction Is Nothing Then _spotFunction.AssignObjectToFirstPage(firstPageID)
        If Not _transferFunction Is Nothing Then _transferFunction.AssignObjectToFirstPage(firstPageID)
        If _colorants.Count > 0 Then
            For i As Integer = 0 To _colorants.Count - 1
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                p1.AssignObjectToFirstPage(firstPageID)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dependents receive the shared ByRef counter before this object's base call, in the order
    ''' spot function, transfer function, colorants.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If Not _spotFunction Is Nothing Then _spotFunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If Not _transferFunction Is Nothing Then _transferFunction.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If _colorants.Count <> 0 Then
            For i As Integer = 0 To _colorants.Count - 1
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                p1.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
        End If
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    ''' <summary>
    ''' Session-based write that uses the same order and dictionary text as the other path. Here the
    ''' functions are saved with doc passed directly rather than attached and detached, and the byte
    ''' count written is reported to the document.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
        If Me.IsSaved(doc.pdf4net_symbol00001()) Then
            Exit Sub
        End If

        If Not _spotFunction Is Nothing Then _spotFunction.SaveObject(doc, pdfStream)
        If Not _transferFunction Is Nothing Then _transferFunction.SaveObject(doc, pdfStream)

        If _colorants.Count <> 0 Then
            Dim i As Integer = 0
            While (i < _colorants.Count)
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                p1.SaveObject(doc, pdfStream)
                i = i + 1
            End While
        End If
        MyBase.SaveObject(doc, pdfStream)

        Dim s As New System.Text.StringBuilder
        s.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10) & "/Type /Halftone" & ChrW(10), objectID)
        If _halftoneType <> -1 Then
            s.AppendFormat("/HalftoneType {0}" & ChrW(10), _halftoneType)
        End If
        If _halftoneName <> "" Then
            ' Uses the passed document's security manager rather than Me.document.
            Dim encodedName As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(_halftoneName))
            s.AppendFormat("/HalftoneName {0}" & ChrW(10), encodedName)
        End If
        If _frequency <> -1 Then
            s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Frequency {0:0.####}" & ChrW(10), _frequency)
        End If
        If _angle <> -1 Then
            s.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Angle {0:0.####}" & ChrW(10), _angle)
        End If
        If _spotFunctionName <> "" Then
            s.AppendFormat("/SpotFunction {0}" & ChrW(10), _spotFunctionName)
        End If
        If Not _spotFunction Is Nothing Then
            s.AppendFormat("/SpotFunction {0} 0 R" & ChrW(10), DirectCast(_spotFunction, PDFBaseObject).pdf4net_symbol00001())
        End If
        If _transferFunctionName <> "" Then
            s.AppendFormat("/TransferFunction {0}" & ChrW(10), _transferFunctionName)
        End If
        If Not _transferFunction Is Nothing Then
            s.AppendFormat("/TransferFunction {0} 0 R" & ChrW(10), DirectCast(_transferFunction, PDFBaseObject).pdf4net_symbol00001())
        End If
        If _accurateScreens <> "" Then
            s.AppendFormat("/AccurateScreens {0}" & ChrW(10), _accurateScreens)
        End If
        If _width <> -1 Then
            s.AppendFormat("/Width {0}" & ChrW(10), _width)
        End If
        If _height <> -1 Then
            s.AppendFormat("/Height {0}" & ChrW(10), _height)
        End If
        If _width2 <> -1 Then
            s.AppendFormat("/Width2 {0}" & ChrW(10), _width2)
        End If
        If _height2 <> -1 Then
            s.AppendFormat("/Height2 {0}" & ChrW(10), _height2)
        End If
        If _xsquare <> -1 Then
            s.AppendFormat("/Xsquare {0}" & ChrW(10), _xsquare)
        End If
        If _ysquare <> -1 Then
            s.AppendFormat("/Ysquare {0}" & ChrW(10), _ysquare)
        End If
        If Not _defaultHalftone Is Nothing Then
            s.AppendFormat("/Default {0} 0 R" & ChrW(10), DirectCast(_defaultHalftone, PDFBaseObject).pdf4net_symbol00001())
        End If

        If _colorants.Count <> 0 Then
            Dim i As Integer = 0
            While (i < _colorants.Count)
                Dim p1 As PDFHalftone = DirectCast(DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), PDFHalftone)
                s.AppendFormat("{0} {1} 0 R" & ChrW(10), DirectCast(_colorants.Item(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), DirectCast(p1, PDFBaseObject).pdf4net_symbol00001())
                i = i + 1
            End While
        End If
        s.Append(">>" & ChrW(10) & "endobj" & ChrW(10))
        ' Only the dictionary text lies between the two positions. For example, 1500 before and
        ' 1620 after records 120 bytes for objectID. pdfStream must support Position.
        Dim currentPosition As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, s)
        Dim afterPosition As Long = pdfStream.Position
        doc.pdf4net_symbol00001(objectID, afterPosition - currentPosition)
    End Sub

End Class

End Namespace
