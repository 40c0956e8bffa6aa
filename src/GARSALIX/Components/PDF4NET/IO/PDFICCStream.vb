' Writes the stream object that carries an ICC profile: a dictionary with /N, /Alternate, an
' optional /Range and /Length, then the profile bytes between "stream" and "endstream".
' PDFICCColorSpace owns one instance and sets Document on it before calling Save, which reads
' UseCompression and SecurityManager from that document. SaveObject takes both from its doc
' argument instead. A non-device alternate is saved first and referenced by ID, while a device
' alternate is named inline. The first-page, ID and trailer methods forward to the alternate under
' that same condition.
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Namespace GARSALIX.Components.PDF4NET.IO

    ''' <summary>
    ''' The stream that holds the ICC profile of an ICCBased color space.
    ''' </summary>
    Friend Class PDFICCStream
        Inherits PDFObject

#Region "Private fields"

        ''' <summary>
        ''' Shadows the base Document with a separate field, so assigning Document here leaves the
        ''' base object's document untouched. Save reads this field.
        ''' </summary>
        Private _document As PDFDocument

        ''' <summary>
        ''' Raw profile bytes. They pass through PDFUtil.EncryptBytes before being written.
        ''' </summary>
        Private _stream As Byte()

        Private _alternateColorSpace As PDFColorSpace

        Private _colorComponents As Byte

        Private _range As Double()

#End Region

#Region " Public constructors "

        ''' <summary>
        ''' Defaults describe a three-component profile with a device RGB alternate.
        ''' </summary>
        Public Sub New()
            _colorComponents = 3
            _alternateColorSpace = New PDFDeviceColorSpace(PDFDeviceColorSpaceType.Rgb)
        End Sub

#End Region

#Region " Properties "

        Friend Shadows Property Document() As PDFDocument
            Get
                Return _document
            End Get
            Set(ByVal value As PDFDocument)
                _document = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the ICC profile data.
        ''' </summary>
        Public Property Stream() As Byte()
            Get
                Return _stream
            End Get
            Set(ByVal value As Byte())
                _stream = value
            End Set
        End Property

        Public Property AlternateColorSpace() As PDFColorSpace
            Get
                Return _alternateColorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                ' Null is refused because both save paths read the alternate's name or save it.
                If value Is Nothing Then Throw New ArgumentNullException("AlternateColorSpace", "AlternateColorSpace cannot be null")
                _alternateColorSpace = value
            End Set
        End Property

        Public Property ColorComponents() As Byte
            Get
                Return _colorComponents
            End Get
            Set(ByVal value As Byte)
                ' Only 1, 3 and 4 are accepted. A matching case returns at once; any other byte
                ' falls through to the exception and leaves the previous value in place.
                Select Case value
                    Case 1, 3, 4
                        _colorComponents = value
                        Return
                End Select
                Throw New ArgumentOutOfRangeException("ColorComponents", value, "ColorComponents must be 1, 3 or 4.")
            End Set
        End Property

        ''' <summary>
        ''' Optional; when it is Nothing or empty, no /Range entry is written.
        ''' </summary>
        Public Property Range() As Double()
            Get
                Return _range
            End Get
            Set(ByVal value As Double())
                _range = value
            End Set
        End Property

#End Region

#Region " Protected methods "

        ''' <summary>
        ''' Saves the current object to the specified output stream.
        ''' </summary>
        ''' <param name="outputStream">The output stream where the object must be saved.</param>
        Friend Overrides Sub Save(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
            Dim alternateColorSpaceString As String = ""

            ' alternate color space
            Dim pdfColorSpace As PDFDeviceColorSpace = TryCast(_alternateColorSpace, PDFDeviceColorSpace)

            ' A non-device alternate is written as its own object before this stream, so its
            ' ObjectID is ready for the /Alternate reference.
            If pdfColorSpace Is Nothing Then
                _alternateColorSpace.Document = _document
                _alternateColorSpace.Save(outputStream, objID)
                _alternateColorSpace.Document = Nothing

                alternateColorSpaceString = String.Format("{0} 0 R", _alternateColorSpace.ObjectID)
            Else
                alternateColorSpaceString = pdfColorSpace.ColorSpaceName
            End If

            MyBase.Save(outputStream, objID)

            Dim endString As String = vbLf & "endstream" & vbLf & "endobj" & vbLf
            Dim sb As New System.Text.StringBuilder
            ' Starts the dictionary. For example, object 4 with N 3 and a device alternate gives
            ' "4 0 obj", "<<", "/N 3" and "/Alternate <name>" on LF-terminated lines.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/N {1}" & vbLf & "/Alternate {2}" & vbLf, Me.ObjectID, _colorComponents, alternateColorSpaceString)

            ' Each bound is written in invariant culture with a trailing space, so {0, 1, 0, 1, 0,
            ' 1} becomes "/Range [0 1 0 1 0 1 ]".
            If _range IsNot Nothing AndAlso _range.Length > 0 Then
                sb.Append("/Range [")
                For i As Integer = 0 To _range.Length - 1
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} ", _range(i))
                Next
                sb.Append("]" & vbLf)
            End If

            Dim streamData As Byte()
            ' The two branches call different EncryptBytes overloads, and only the compressed
            ' branch declares /FlateDecode. /Length always takes the length of the returned bytes,
            ' so it matches what is actually written.
            If _document.UseCompression Then
                streamData = Util.PDFUtil.EncryptBytes(_stream, _document.SecurityManager, CInt(Me.ObjectID))
                sb.AppendFormat("/Length {0}" & vbLf & "/Filter /FlateDecode" & vbLf & ">>" & vbLf & "stream" & vbLf, streamData.Length)
            Else
                streamData = Util.PDFUtil.EncryptBytes(_document.SecurityManager, CInt(Me.ObjectID), 0, _stream)
                sb.AppendFormat("/Length {0}" & vbLf & ">>" & vbLf & "stream" & vbLf, streamData.Length)
            End If

            ' Header, data and end marker are written in that order. endString begins with a line
            ' feed, so "endstream" starts on its own line after the data.
            Me.writeStringToStream(outputStream, sb.ToString())
            outputStream.Write(streamData, 0, streamData.Length)
            Me.writeStringToStream(outputStream, endString)
        End Sub

        Friend Overrides Sub WriteTrailer(ByVal outputStream As System.IO.Stream)
            ' Device alternates are inline and have no object of their own, so only other spaces
            ' get a trailer.
            If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then _alternateColorSpace.WriteTrailer(outputStream)

            MyBase.WriteTrailer(outputStream)
        End Sub

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then
                _alternateColorSpace.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' Assigns a unique ID to the current object.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            Dim assignObject As Boolean

            Select Case assignMode
                Case 0
                    assignObject = True
                Case 1
                    assignObject = IsFirstPageObject(saveSessionID)
                Case 2
                    assignObject = Not IsFirstPageObject(saveSessionID)
            End Select

            ' All four conditions must hold for the alternate to get an ID; the base call runs in
            ' every case.
            If assignObject AndAlso assignSessionID <> saveSessionID AndAlso Not TypeOf _alternateColorSpace Is PDFDeviceColorSpace Then
                _alternateColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            ' Already written in this session of doc, so the object is not emitted twice.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            Dim alternateColorSpaceString As String = ""

            ' alternate color space
            Dim pdfColorSpace As PDFDeviceColorSpace = TryCast(_alternateColorSpace, PDFDeviceColorSpace)

            If pdfColorSpace Is Nothing Then
                ' Saved before the stream so its ID is ready for the /Alternate reference.
                _alternateColorSpace.SaveObject(doc, pdfStream)
                alternateColorSpaceString = String.Format("{0} 0 R", _alternateColorSpace.ObjectID)
            Else
                alternateColorSpaceString = pdfColorSpace.ColorSpaceName
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim endString As String = vbLf & "endstream" & vbLf & "endobj" & vbLf
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/N {1}" & vbLf & "/Alternate {2}" & vbLf, Me.ObjectID, _colorComponents, alternateColorSpaceString)

            Dim i As Integer
            If _range IsNot Nothing AndAlso _range.Length > 0 Then
                sb.Append("/Range [")
                For i = 0 To _range.Length - 1
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} ", _range(i))
                Next
                sb.Append("]" & vbLf)
            End If

            Dim streamData As Byte()
            If doc.UseCompression Then
                streamData = Util.PDFUtil.EncryptBytes(_stream, doc.SecurityManager, CInt(Me.ObjectID))
                ' This path writes the filter as a one-element array, while Save writes the bare
                ' name.
                sb.AppendFormat("/Length {0}" & vbLf & "/Filter [/FlateDecode]" & vbLf & ">>" & vbLf & "stream" & vbLf, streamData.Length)
            Else
                streamData = Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(Me.ObjectID), 0, _stream)
                sb.AppendFormat("/Length {0}" & vbLf & ">>" & vbLf & "stream" & vbLf, streamData.Length)
            End If

            ' pos is taken before the header and newPos after the end marker, so the length passed
            ' to UpdateCrossRefList covers the dictionary, the data and the closing "endstream"
            ' and "endobj".
            Dim pos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            pdfStream.Write(streamData, 0, streamData.Length)
            WriteObjectToStream(pdfStream, endString)
            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(ObjectID, newPos - pos)
        End Sub

#End Region

    End Class

End Namespace
