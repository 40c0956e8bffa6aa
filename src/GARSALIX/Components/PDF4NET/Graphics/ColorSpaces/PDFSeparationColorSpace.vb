' Models a Separation color space with a single spot colorant and writes it as "[/Separation /name
' alternate tint-ref]". The tint transform is always saved as its own object. The alternate space
' is named inline when it is a device space, and otherwise saved and referenced by ID. First-page
' marking, ID assignment, Save, SaveObject and WriteTrailer all apply that same split. Owned
' objects are written before the array, so the references carry their IDs from the current save.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    '''  Represents a color space with a single colorant (spot color).
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSeparationColorSpace
        Inherits PDFColorSpace

        '''<summary>
        ''' Maps tint values to colors.
        ''' </summary>
        Private _tintTransform As Functions.PDFFunction

        ''' <summary>
        ''' Colorant name used until one is set. The setter refuses null or empty names, because the
        ''' name is written after a slash in the array.
        ''' </summary>
        Private _colorant As String = "All"

        Private _alternateColorSpace As PDFColorSpace

#Region " Public constructors "

        ''' <summary>
        ''' Same default tint transform as the DeviceN space: one input in 0..1 and four outputs.
        ''' "dup dup dup" duplicates the tint, so 0.7 becomes 0.7 0.7 0.7 0.7, matching the four
        ''' components of the default CMYK alternate.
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
                ' Rejected because the save and ID methods use the function unconditionally.
                If value Is Nothing Then Throw New ArgumentNullException("TintTransform", "TintTransform cannot be null")
                _tintTransform = value
            End Set
        End Property

        Public Property Colorant() As String
            Get
                Return _colorant
            End Get
            Set(ByVal value As String)
                If value Is Nothing OrElse value.Length = 0 Then
                    Throw New ArgumentException("Colorant name cannot be null or empty", "Colorant")
                End If
                _colorant = value
            End Set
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
                ' Null is refused because every save path either reads this space's name or saves
                ' it.
                If value Is Nothing Then Throw New ArgumentNullException("AlternateColorSpace", "AlternateColorSpace cannot be null")
                _alternateColorSpace = value
            End Set
        End Property





#End Region

#Region " Internal methods"

        Friend Overrides ReadOnly Property ColorSpaceName() As String
            Get
                Return "/Separation"
            End Get
        End Property


#End Region

#Region " Protected methods "


        ''' <summary>
        ''' Saves the current object to the specified output stream.
        ''' </summary>
        ''' <param name="outputStream">The output stream where the objet must be saved.</param>
        Friend Overrides Sub Save(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
            ' Returns early when the space was already written to this same stream, so a space
            ' shared between resources is emitted once.
            If (isObjectSaved AndAlso (lastSaveObjectStream Is outputStream)) Then Return

            Dim alternateColorSpaceString As String = ""

            ' alternate color space
            Dim pdfColorSpace As PDFDeviceColorSpace = TryCast(_alternateColorSpace, PDFDeviceColorSpace)

            ''if the AlternateColorSpace is a device colorspace, add the color directly in the Separation object definition
            If pdfColorSpace Is Nothing Then

                ' The document is assigned only around the nested call and cleared afterwards, so
                ' the alternate keeps no reference to it.
                _alternateColorSpace.Document = Me.Document
                _alternateColorSpace.Save(outputStream, objID)
                _alternateColorSpace.Document = Nothing

                alternateColorSpaceString = String.Format("{0} 0 R", _alternateColorSpace.ObjectID)
            Else
                alternateColorSpaceString = pdfColorSpace.ColorSpaceName
            End If

            ' The tint transform is saved whatever the alternate type, so its ObjectID is always
            ' available for the reference below.
            _tintTransform.PDFDocument = Me.Document
            _tintTransform.Save(outputStream, objID)
            _tintTransform.PDFDocument = Nothing

            ' The base save follows the owned objects, right before this object's own text.
            MyBase.Save(outputStream, objID)

            Dim sb As New System.Text.StringBuilder

            ' With tint transform 6 and object 7, this gives "7 0 obj", "[/Separation /<name>
            ' <alternate> 6 0 R]" and "endobj" on separate LF-terminated lines. Here <name> is
            ' GetPDFName's form of the colorant.
            sb.AppendFormat("{0} 0 obj" & vbLf & "[/Separation /{1} {2} {3} 0 R]" & vbLf & "endobj" & vbLf, Me.ObjectID, GetPDFName(_colorant), alternateColorSpaceString, _tintTransform.ObjectID)

            Me.writeStringToStream(outputStream, sb.ToString())
        End Sub

        Friend Overrides Sub WriteTrailer(ByVal outputStream As System.IO.Stream)
            ' Trailer forwarding mirrors Save: the alternate only when it is not a device space,
            ' the tint transform always, and this object's trailer last.
            If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then _alternateColorSpace.WriteTrailer(outputStream)

            _tintTransform.WriteTrailer(outputStream)


            MyBase.WriteTrailer(outputStream)
        End Sub

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            ' The base runs first, then the owned objects under the same conditions used when
            ' saving them.
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then
                _alternateColorSpace.AssignObjectToFirstPage(firstPageID)
            End If

            _tintTransform.AssignObjectToFirstPage(firstPageID)


        End Sub
        ''' <summary>
        ''' Assigns a unique ID to the current object.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            Dim assignObject As Boolean

            ' Mode 0 selects every object, mode 1 only those marked for the first page, and mode 2
            ' only the others. Any other value selects none.
            Select Case assignMode
                Case 0
                    assignObject = True
                Case 1
                    assignObject = IsFirstPageObject(saveSessionID)
                Case 2
                    assignObject = Not IsFirstPageObject(saveSessionID)
            End Select

            ' The session check stops owned objects from being numbered again in the same save
            ' session, while the base call always runs.
            If assignObject AndAlso assignSessionID <> saveSessionID Then
                If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then
                    _alternateColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If

                _tintTransform.AssignObjectID(saveSessionID, pdfObjectID, assignMode)


            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub


        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Already saved in this document's current session, so nothing is written twice.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If
            Dim alternateColorSpaceString As String = ""

            ' alternate color space

            Dim pdfColorSpace As PDFDeviceColorSpace = TryCast(_alternateColorSpace, PDFDeviceColorSpace)

            If pdfColorSpace Is Nothing Then
                _alternateColorSpace.SaveObject(doc, pdfStream)
                alternateColorSpaceString = String.Format("{0} 0 R", _alternateColorSpace.ObjectID)
            Else
                alternateColorSpaceString = pdfColorSpace.ColorSpaceName
            End If

            _tintTransform.SaveObject(doc, pdfStream)

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat("{0} 0 obj" & vbLf & "[/Separation /{1} {2} {3} 0 R]" & vbLf & "endobj" & vbLf, Me.ObjectID, GetPDFName(_colorant), alternateColorSpaceString, _tintTransform.ObjectID)

            ' The position difference is this object's byte length, recorded with its ID in the
            ' cross-reference list.
            Dim pos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)

            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(ObjectID, newPos - pos)

        End Sub

#End Region

#Region " Public methods "

        ''' <summary>
        ''' Compares the alternate space, colorant name and tint transform in that order, stopping
        ''' at the first mismatch. An object of any other type is never equal.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim pdfObj As PDFSeparationColorSpace = TryCast(obj, PDFSeparationColorSpace)
            If pdfObj Is Nothing Then Return False

            If Not _alternateColorSpace.Equals(pdfObj.AlternateColorSpace) Then Return False

            If _colorant <> pdfObj.Colorant Then Return False

            If Not _tintTransform.Equals(pdfObj.TintTransform) Then Return False


            Return True

        End Function

        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function

#End Region



    End Class

End Namespace
