' Models an ICCBased color space as a thin wrapper over a PDFICCStream, which holds the profile
' bytes, component count, range and alternate space. Every public property forwards to that
' stream, so checks such as the 1, 3 or 4 component rule live there. On save, the stream object is
' written first, followed by a two-element array "[/ICCBased n 0 R]" that points at it. First-page
' marking, ID assignment and trailers are forwarded to the stream in the same way.
Imports GARSALIX.Components.PDF4NET.IO
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    '''  An ICCColorSpace is a color space that is defined independently of specific output devices so that color specifications can be identical across all devices.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFICCColorSpace
        Inherits PDFColorSpace


#Region "Private fields"

        '''<summary>
        ''' Contains the ICC stream.
        ''' </summary>
        Private _iccStream As PDFICCStream


#End Region

#Region " Public constructors "

        Public Sub New()
            MyBase.New()

            ' Created once here and never replaced; every property of this class reads and writes
            ' through it.
            _iccStream = New PDFICCStream

        End Sub

#End Region

#Region " Public properties "

        ''' <summary>
        ''' Gets or sets the ICC profile data.
        ''' </summary>
        Public Property ProfileData() As Byte()
            Get
                Return _iccStream.Stream
            End Get
            Set(ByVal value As Byte())
                _iccStream.Stream = value
            End Set
        End Property

        Public Property AlternateColorSpace() As PDFColorSpace
            Get
                Return _iccStream.AlternateColorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                _iccStream.AlternateColorSpace = value
            End Set
        End Property

        ''' <summary>
        ''' The setter's check lives in PDFICCStream.ColorComponents, which accepts only 1, 3 or 4
        ''' and throws ArgumentOutOfRangeException otherwise. The default is 3.
        ''' </summary>
        Public Property ColorComponents() As Byte
            Get
                Return _iccStream.ColorComponents
            End Get
            Set(ByVal value As Byte)
                _iccStream.ColorComponents = value
            End Set
        End Property

        Public Property Range() As Double()
            Get
                Return _iccStream.Range
            End Get
            Set(ByVal value As Double())
                _iccStream.Range = value
            End Set
        End Property
#End Region

#Region " Internal methods"

        Friend Overrides ReadOnly Property ColorSpaceName() As String
            Get
                Return "/ICCBased"
            End Get
        End Property

#End Region

#Region " Protected methods "

        ''' <summary>
        ''' Saves the current object to the specified output stream.
        ''' </summary>
        ''' <param name="outputStream">The output stream where the object must be saved.</param>
        Friend Overrides Sub Save(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)
            ' Skips a second write of this space to the same output stream.
            If (isObjectSaved AndAlso (lastSaveObjectStream Is outputStream)) Then Return

            ' save the icc stream
            _iccStream.Document = Me.Document
            ' The document is set on the stream only for this call. PDFICCStream.Save reads
            ' UseCompression and SecurityManager from it and could not run with it unset.
            _iccStream.Save(outputStream, objID)
            _iccStream.Document = Nothing

            MyBase.Save(outputStream, objID)
            Dim sb As New System.Text.StringBuilder
            ' With the stream saved as object 4 and this space as object 5, this produces "5 0
            ' obj", "[/ICCBased 4 0 R]" and "endobj" on LF-terminated lines.
            sb.AppendFormat("{0} 0 obj" & vbLf & "[/ICCBased {1} 0 R]" & vbLf & "endobj" & vbLf, Me.ObjectID, _iccStream.ObjectID)

            Me.writeStringToStream(outputStream, sb.ToString())

        End Sub

        Friend Overrides Sub WriteTrailer(ByVal outputStream As System.IO.Stream)
            ' The profile stream's trailer goes first, then this object's.
            _iccStream.WriteTrailer(outputStream)
            MyBase.WriteTrailer(outputStream)
        End Sub

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            _iccStream.AssignObjectToFirstPage(firstPageID)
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

            ' The stream is numbered only when the mode selects this object and it has not been
            ' assigned in this session yet. The base call always follows.
            If assignObject AndAlso assignSessionID <> saveSessionID Then
                _iccStream.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub



        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            ' save the icc stream
            _iccStream.SaveObject(doc, pdfStream)

            MyBase.SaveObject(doc, pdfStream)
            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("{0} 0 obj" & vbLf & "[/ICCBased {1} 0 R]" & vbLf & "endobj" & vbLf, Me.ObjectID, _iccStream.ObjectID)

            ' The byte length of the array object is passed to UpdateCrossRefList along with
            ' ObjectID.
            Dim pos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(ObjectID, newPos - pos)

        End Sub

#End Region

#Region " Public methods "

        ''' <summary>
        ''' Equality requires the same component count and an equal alternate space. Range and
        ''' profile bytes are compared with PDFUtil.ArraysEqual, and the first mismatch returns
        ''' False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim pdfObj As PDFICCColorSpace = TryCast(obj, PDFICCColorSpace)
            If pdfObj Is Nothing Then Return False

            ' Check the ColorComponents
            If Me.ColorComponents <> pdfObj.ColorComponents Then Return False

            ' check the AlternateColorSpace
            If Not Me.AlternateColorSpace.Equals(pdfObj.AlternateColorSpace) Then Return False

            ' check the range
            If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(Me.Range, pdfObj.Range) Then Return False

            ' Check the ProfileData
            If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(Me.ProfileData, pdfObj.ProfileData) Then Return False

            Return True
        End Function


        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function

#End Region

    End Class
End Namespace
