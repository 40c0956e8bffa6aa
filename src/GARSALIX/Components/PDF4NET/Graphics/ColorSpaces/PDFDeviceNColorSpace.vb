' Models a PDF DeviceN color space and writes it as an indirect array object "[/DeviceN [names]
' alternate tint-ref attributes-ref]". The array points at a tint transform function, an alternate
' color space and, when colorants were added, a separate attributes object. Each save-cycle
' override forwards to these owned objects: first-page marking, ID assignment, Save or SaveObject,
' and WriteTrailer. The owned objects are saved before the array text is built, so their complete
' objects come before this one in the output. A device alternate space is never forwarded; it is
' named inline instead.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    ''' The DeviceN color space represents colors with multiple colorants.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFDeviceNColorSpace
        Inherits PDFColorSpace

#Region "Private fields"

        '''<summary>
        ''' Maps tint values to colors.
        ''' </summary>
        Private _tintTransform As Functions.PDFFunction

        ''' <summary>
        ''' Contains the name of the components colorant name.
        ''' </summary>
        Private _colorantNames As New Specialized.StringCollection

        ''' <summary>
        ''' The space a viewer uses in place of the colorants. A device space is written inline by
        ''' name; any other space is saved as its own object and referenced by ID.
        ''' </summary>
        Private _alternateColorSpace As PDFColorSpace

        ''' <summary>
        ''' Attributes object. When its Colorants collection is non-empty, it is saved separately
        ''' and referenced as the array's last element. It also supplies the colorant names when
        ''' ColorantNames is empty.
        ''' </summary>
        Private _colorants As New PDFDeviceNAttributes

#End Region

#Region " Public constructors "

        ''' <summary>
        ''' The default tint transform is a Type 4 function with one input in 0..1 and four outputs.
        ''' "dup dup dup" copies the input three times, so a tint of 0.4 yields 0.4 0.4 0.4 0.4.
        ''' That matches the four components of the default CMYK alternate space set below.
        ''' </summary>
        Public Sub New()
            _tintTransform = New Functions.PDFType4Function
            With _tintTransform
                .Domain = New Single() {0, 1}
                .Range = New Single() {0, 1, 0, 1, 0, 1, 0, 1}
                CType(_tintTransform, Functions.PDFType4Function).Stream = System.Text.Encoding.ASCII.GetBytes("{dup dup dup}")
            End With


            _alternateColorSpace = New PDFDeviceColorSpace(PDFDeviceColorSpaceType.Cmyk)
        End Sub

#End Region

#Region " Public properties "

        ''' <summary>
        ''' Gets or sets the tint transform function.
        ''' </summary>
        ''' <value>Can be a Type0, Type2, Type3 or Type4 function.</value>
        Public Property TintTransform() As Functions.PDFFunction
            Get
                Return _tintTransform
            End Get
            Set(ByVal value As Functions.PDFFunction)
                ' Null is rejected because Save, WriteTrailer and the ID methods use the function
                ' without checking it.
                If value Is Nothing Then Throw New ArgumentNullException("TintTransform", "TintTransform cannot be null")
                _tintTransform = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the collection of colorant names.
        ''' </summary>
        ''' <value>Read only property</value>
        Public ReadOnly Property ColorantNames() As Specialized.StringCollection
            Get
                Return _colorantNames
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the alternate color space.
        ''' </summary>
        ''' <value>Any PDFColorspace</value>
        Public Property AlternateColorSpace() As PDFColorSpace
            Get
                Return _alternateColorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                If value Is Nothing Then Throw New ArgumentNullException("AlternateColorSpace", "AlternateColorSpace cannot be null")
                _alternateColorSpace = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the attributes object's own collection, so adding items here makes Save write
        ''' and reference the attributes object.
        ''' </summary>
        Public ReadOnly Property Colorants() As PDFSeparationColorSpaceCollection
            Get
                Return _colorants.Colorants
            End Get
        End Property

#End Region

#Region " Internal methods"

        Friend Overrides ReadOnly Property ColorSpaceName() As String
            Get
                Return "/DeviceN"
            End Get
        End Property

#End Region

#Region " Private methods "

        ''' <summary>
        ''' Builds the name list placed inside the inner brackets, each entry prefixed with a slash
        ''' and passed through GetPDFName. ColorantNames takes precedence; the Colorant values of
        ''' the attributes collection are used only when it is empty. When both are empty the result
        ''' is an empty string, producing "[]". Every entry ends with a space, so two names that
        ''' GetPDFName leaves unchanged, A and B, give "/A /B ".
        ''' </summary>
        Private Function GetColorants() As String
            Dim sb As New System.Text.StringBuilder

            If _colorantNames.Count > 0 Then
                For i As Integer = 0 To _colorantNames.Count - 1
                    sb.Append("/" & GetPDFName(_colorantNames(i)) & " ")
                Next
            Else
                For i As Integer = 0 To _colorants.Colorants.Count - 1
                    sb.Append("/" & GetPDFName(_colorants.Colorants(i).Colorant) & " ")
                Next
            End If

            Return sb.ToString
        End Function

#End Region

#Region " Protected methods "

        ''' <summary>
        ''' Saves the current object to the specified output stream.
        ''' </summary>
        ''' <param name="outputStream">The output stream where the objet must be saved.</param>
        Friend Overrides Sub Save(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
            ' A repeated Save to the same stream returns at once, so a space shared by several
            ' resources is written only once per output stream.
            If (isObjectSaved AndAlso (lastSaveObjectStream Is outputStream)) Then Return

            Dim alternateColorSpaceString As String = ""

            ' alternate color space
            Dim pdfColorSpace As PDFDeviceColorSpace = TryCast(_alternateColorSpace, PDFDeviceColorSpace)

            ''If the AlternateColorSpace is a device colorspace, add the color directly in the DeviceN object definition
            If pdfColorSpace Is Nothing Then

                ' The document is set only for the nested save and cleared afterwards, so the
                ' alternate space keeps no lasting link to it.
                _alternateColorSpace.Document = Me.Document
                _alternateColorSpace.Save(outputStream, objID)
                _alternateColorSpace.Document = Nothing

                ' Read after the nested Save, so the reference carries the ID the alternate space
                ' was written under.
                alternateColorSpaceString = String.Format("{0} 0 R", _alternateColorSpace.ObjectID)
            Else
                alternateColorSpaceString = pdfColorSpace.ColorSpaceName
            End If

            ' The tint transform is always written as its own object, whatever kind of alternate
            ' space is used.
            _tintTransform.PDFDocument = Me.Document
            _tintTransform.Save(outputStream, objID)
            _tintTransform.PDFDocument = Nothing

            Dim colorantsObjectString As String = ""

            ' With no colorants the attributes reference stays an empty string, so the array ends
            ' with the tint reference followed by a space.
            If _colorants.Colorants.Count > 0 Then
                _colorants.Document = Me.Document
                _colorants.Save(outputStream, objID)
                _colorants.Document = Nothing
                colorantsObjectString = String.Format(" {0} 0 R", _colorants.ObjectID)
            End If

            Dim names As String = Me.GetColorants

            ' The base save runs only after every referenced object has been written, just before
            ' this object's own text.
            MyBase.Save(outputStream, objID)

            Dim sb As New System.Text.StringBuilder

            ' Example: object 9 with names "/A /B ", a device alternate and tint transform 7
            ' yields "9 0 obj", then "[/DeviceN [/A /B ] <alternate name> 7 0 R ]", then "endobj",
            ' each on its own LF-terminated line. With attributes object 8, the array instead ends
            ' "7 0 R  8 0 R]".
            sb.AppendFormat("{0} 0 obj" & vbLf & "[/DeviceN [{1}] {2} {3} 0 R {4}]" & vbLf & "endobj" & vbLf, Me.ObjectID, names, alternateColorSpaceString, _tintTransform.ObjectID, colorantsObjectString)

            Me.writeStringToStream(outputStream, sb.ToString())
        End Sub

        ''' <summary>
        ''' Trailers follow the same conditions as saving: the alternate only when it is not a
        ''' device space, the attributes only when colorants exist, and the base trailer last.
        ''' </summary>
        Friend Overrides Sub WriteTrailer(ByVal outputStream As System.IO.Stream)
            If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then _alternateColorSpace.WriteTrailer(outputStream)

            _tintTransform.WriteTrailer(outputStream)

            If _colorants.Colorants.Count > 0 Then
                _colorants.WriteTrailer(outputStream)
            End If


            MyBase.WriteTrailer(outputStream)
        End Sub
        ''' <summary>
        ''' Assigns the current object on the first page of the document. This object will be saved with the first page.
        ''' This prevents the object to be stored in the last xref section which makes the pdf read faster.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            ' Marks the owned objects for the first page together with this one, under the same
            ' conditions Save uses to write them, so they all land in the first page's section.
            MyBase.AssignObjectToFirstPage(firstPageID)

            If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then
                _alternateColorSpace.AssignObjectToFirstPage(firstPageID)
            End If

            _tintTransform.AssignObjectToFirstPage(firstPageID)

            If _colorants.Colorants.Count > 0 Then
                _colorants.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub
        ''' <summary>
        ''' Assigns a unique ID to the current object.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            Dim assignObject As Boolean

            ' Mode 0 assigns unconditionally, mode 1 only to objects marked for the first page,
            ' and mode 2 only to the others. Any other mode leaves assignObject False, so no owned
            ' object gets an ID.
            Select Case assignMode
                Case 0
                    assignObject = True
                Case 1
                    assignObject = IsFirstPageObject(saveSessionID)
                Case 2
                    assignObject = Not IsFirstPageObject(saveSessionID)
            End Select

            ' Comparing assignSessionID with the current session keeps owned objects from being
            ' numbered twice in one save session. The base call below runs in every case.
            If assignObject AndAlso assignSessionID <> saveSessionID Then
                If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then
                    _alternateColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If

                _tintTransform.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

                If _colorants.Colorants.Count > 0 Then
                    _colorants.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' The object was already written in this document's current session, so returning
            ' avoids a duplicate entry.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If
            ' alternate color space
            Dim alternateColorSpaceString As String = ""

            Dim pdfColorSpace As PDFDeviceColorSpace = TryCast(_alternateColorSpace, PDFDeviceColorSpace)

            If pdfColorSpace Is Nothing Then

                _alternateColorSpace.SaveObject(doc, pdfStream)

                alternateColorSpaceString = String.Format("{0} 0 R", _alternateColorSpace.ObjectID)
            Else
                alternateColorSpaceString = pdfColorSpace.ColorSpaceName
            End If

            _tintTransform.SaveObject(doc, pdfStream)

            Dim colorantsObjectString As String = ""

            If _colorants.Colorants.Count > 0 Then
                _colorants.SaveObject(doc, pdfStream)
                colorantsObjectString = String.Format(" {0} 0 R", _colorants.ObjectID)
            End If

            Dim names As String = Me.GetColorants


            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat("{0} 0 obj" & vbLf & "[/DeviceN [{1}] {2} {3} 0 R {4}]" & vbLf & "endobj" & vbLf, Me.ObjectID, names, alternateColorSpaceString, _tintTransform.ObjectID, colorantsObjectString)

            ' The positions before and after writing give the object's byte length, which
            ' UpdateCrossRefList records against ObjectID.
            Dim pos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(ObjectID, newPos - pos)

        End Sub
#End Region

#Region " Public methods "

        ''' <summary>
        ''' Two DeviceN spaces are equal only when their tint transforms, alternate spaces, colorant
        ''' attributes and colorant names all match. The last two are compared element by element in
        ''' order, so the same names in another order are unequal.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim pdfObj As PDFDeviceNColorSpace = TryCast(obj, PDFDeviceNColorSpace)
            If pdfObj Is Nothing Then Return False

            ' Check the tint transform
            If Not _tintTransform.Equals(pdfObj._tintTransform) Then Return False

            If Not _alternateColorSpace.Equals(pdfObj.AlternateColorSpace) Then Return False

            If _colorants.Colorants.Count <> pdfObj.Colorants.Count Then Return False

            For i As Integer = 0 To _colorants.Colorants.Count - 1
                If Not _colorants.Colorants(i).Equals(pdfObj.Colorants(i)) Then Return False
            Next

            If _colorantNames.Count <> pdfObj.ColorantNames.Count Then Return False

            For i As Integer = 0 To _colorantNames.Count - 1
                If _colorantNames(i) <> pdfObj.ColorantNames(i) Then Return False
            Next

            Return True

        End Function

    
        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function

#End Region

    End Class
End Namespace
