Imports System
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
    '''<summary>
    '''Represents custom color defined in PDF <see cref="PDFIndexedColorSpace">IndexedColorSpace</see> 
    '''in the Color Space lookup table. The <see cref="ColorIndex">ColorIndex</see> property is the index
    ''' in the lookup table.
    '''</summary>
    '''<remarks> 
    ''' The Indexed color space specifies a direct correspondence between values of its component in the range 0 
    ''' through 2^bpc - 1 and the color in the underlying base color space. It provides a compact arbitrary 
    ''' mapping from non-negative integers to colors in another color space. Thanks to this property, 
    ''' images can use 1, 2, 4 or 8 bits per component. 
    ''' </remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFIndexedColor
        Inherits PDFExtendedColor

        Private _colorIndex As Byte


        '''<summary>
        '''Creates a new instance of the class
        '''</summary>
        '''<param name="colorSpace">The <see cref="PDFColorSpace">color space</see> in which the color is defined.
        '''</param>
        '''<exception cref="ArgumentNullException">If colorSpace is null.</exception>
        Public Sub New(ByVal colorSpace As PDFIndexedColorSpace)
            ' VB requires the base constructor call first, so the null check can only run after
            ' the base constructor has received colorSpace.
            MyBase.New(colorSpace)

            If colorSpace Is Nothing Then
                Throw New ArgumentNullException("colorSpace", "colorSpace cannot be null")
            End If
        End Sub

        '''<summary>
        '''The index in the <see cref="PDFIndexedColorSpace">IndexedColorSpace</see> lookup table
        '''</summary>
        '''<exception cref="ArgumentOutOfRangeException">If the index is out 
        ''' of the table's range</exception>
        Public Property ColorIndex() As Byte
            Get
                Return _colorIndex
            End Get
            Set(ByVal value As Byte)
                Dim colorSpaceIndexed As PDFIndexedColorSpace = _
                    TryCast(colorSpace, PDFIndexedColorSpace)

                ' Indices 0 through MaxIndex inclusive are accepted. With MaxIndex 3, the values 0
                ' to 3 pass and 4 throws.
                If value > colorSpaceIndexed.MaxIndex Then
                    Throw New ArgumentOutOfRangeException("ColorIndex", value, "ColorIndex cannot be greater than " & _
                            "MaxIndex property of the underlying colorspace.")
                End If

                _colorIndex = value
            End Set
        End Property

        Friend Overrides Function StrokeColorCommand() As String
            ' An indexed color has one operand, the table index, written as an integer. The same
            ' index serves for stroke (SC) and fill (sc).
            Return String.Format("{0} SC", _colorIndex)
        End Function

        Friend Overrides Function FillColorCommand() As String
            Return String.Format("{0} sc", _colorIndex)
        End Function

    End Class


    '''<summary>
    '''Allows using a color space in PDF to represent values of lookup table instead values of 
    '''color-component
    '''</summary>
    '''<remarks>
    ''' The Indexed color space specifies a direct correspondence between values of its component in the range 0 
    ''' through 2^bpc - 1 and the color in the underlying base color space. It provides a compact arbitrary 
    ''' mapping from non-negative integers to colors in another color space. Thanks to this property, 
    ''' images can use 1, 2, 4 or 8 bits per component. 
    ''' </remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFIndexedColorSpace
        Inherits PDFColorSpace

        Private _baseColorSpace As PDFColorSpace
        Private _maxIndex As Byte
        Private _lookupTable As PDFHexStringObject


        ''' <summary>
        ''' A new space starts with a device RGB base, an empty lookup table and MaxIndex 0.
        ''' </summary>
        Public Sub New()
            _baseColorSpace = New PDFDeviceColorSpace(PDFDeviceColorSpaceType.Rgb)
            _lookupTable = New PDFHexStringObject()
        End Sub


        '''<summary>
        '''The base color space in which the color values in the lookup  table are specified
        '''</summary>
        '''<exception cref="ArgumentNullException">If the colorSpace is null.</exception>
        Public Property BaseColorSpace() As PDFColorSpace
            Get
                Return _baseColorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                If value Is Nothing Then
                    Throw New ArgumentNullException("BaseColorSpace", _
                            "BaseColorSpace cannot be null")
                End If

                _baseColorSpace = value
            End Set
        End Property

        '''<summary>
        '''The maximum index value. This value shall be in the range 0 to 255
        '''</summary>
        Public Property MaxIndex() As Byte
            Get
                Return _maxIndex
            End Get
            Set(ByVal value As Byte)
                ' This value is not checked against ColorTable. An RGB base with MaxIndex 3 needs
                ' 3 × (3 + 1) = 12 table bytes.
                _maxIndex = value
            End Set
        End Property

        '''<summary>
        '''255 or fewer bytes. Each byte is used as an index into the color table to specify the 
        ''' color value of the corresponding pixel. 
        '''</summary>
        '''<remarks>It must have m x (maxIndex + 1) bytes because one byte is needed for each
        ''' color component of each of the (maxIndex + 1) colours in the table. 
        ''' </remarks>
        Public Property ColorTable() As Byte()
            Get
                ' The bytes come from the hex string object that is written as the table. Equals
                ' compares tables through this getter.
                Return _lookupTable.GetValueBytes()
            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("ColorTable", _
                             "ColorTable cannot be null")
                End If

                _lookupTable.SetValueBytes(value)
            End Set
        End Property

        Friend Overrides ReadOnly Property ColorSpaceName() As String
            Get
                Return "/Indexed"
            End Get
        End Property

        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, _
                ByRef offsetOfEndPrecedingObject As Integer)

            ' if object is saved yet
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                ' Writing is skipped only when this object was already written to this same
                ' stream. Any other stream gets its own copy.
                Return
            End If

            Dim baseColorSpaceText As String = ""
            Dim dSpace As PDFDeviceColorSpace = TryCast(_baseColorSpace, PDFDeviceColorSpace)

            ' Only a non-device base is a separate object. It is written first so that its ID
            ' exists for the "n 0 R" reference, while a device base is written inline by its name.
            If dSpace Is Nothing Then
                ' The document is attached only for the nested save and cleared right after it.
                _baseColorSpace.Document = document
                _baseColorSpace.Save(pdfStream, offsetOfEndPrecedingObject)
                _baseColorSpace.Document = Nothing
                baseColorSpaceText = _baseColorSpace.ObjectNumber & " 0 R"
            Else
                baseColorSpaceText = dSpace.ColorSpaceName
            End If

            ' The lookup table is its own object, so it must be written before the array that
            ' refers to it by ID.
            Me._lookupTable.Document = document
            Me._lookupTable.Save(pdfStream, offsetOfEndPrecedingObject)
            Me._lookupTable.Document = Nothing

            MyBase.Save(pdfStream, offsetOfEndPrecedingObject)

            Dim value As New StringBuilder

            value.AppendFormat("{0} 0 obj" & vbLf, objectID)
            ' With a base of ID 7, MaxIndex 3 and a table of ID 6, this writes "[/Indexed 7 0 R 3
            ' 6 0 R]".
            value.AppendFormat("[/Indexed {0} {1} {2} 0 R]" _
                    & vbLf, baseColorSpaceText, _maxIndex, _lookupTable.ObjectNumber)
            value.AppendFormat("endobj" & vbLf)

            writeStringToStream(pdfStream, value.ToString())
        End Sub

        Friend Overrides Sub WriteTrailer(ByVal pdfStream As System.IO.Stream)
            ' if base color space is not a device color space
            If Not TypeOf _baseColorSpace Is PDFDeviceColorSpace Then
                _baseColorSpace.WriteTrailer(pdfStream)
            End If

            Me._lookupTable.WriteTrailer(pdfStream)

            MyBase.WriteTrailer(pdfStream)
        End Sub

        '''<summary>
        '''Checks that all objects of the document will be added to first page
        ''' in PDF. Some object in PDF file must present in first page.
        ''' Procedure responsible for this. 
        '''</summary>
        '''<param name="firstPageID">The first page of the document.
        ''' The object should be added to it.</param>
        '''<remarks>This function should assign object to first page
        ''' in no any object was be assigned to first page yet. 
        '''Function should check all dependend objects also will be assigned 
        ''' to first page.
        ''' This function should be overriden in all derived objects which has
        ''' dependend objects. So they rebirect this call to
        '''sub-objects. </remarks>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)


            MyBase.AssignObjectToFirstPage(firstPageID)

            ' if base color space is not a device color space
            If Not TypeOf _baseColorSpace Is PDFDeviceColorSpace Then
                ' First-page assignment goes to the same sub-objects that are saved separately: a
                ' non-device base and the lookup table.
                _baseColorSpace.AssignObjectToFirstPage(firstPageID)
            End If

            Me._lookupTable.AssignObjectToFirstPage(firstPageID)


        End Sub

        '''<summary>
        ''' Assigns object IDs to all indirect objects. See
        '''<seealso cref="PDFObject.AssignObjectID">
        '''PDFObject.AssignObjectID   
        '''</seealso>
        '''</summary>
        ''' <param name="saveSessionID">Internal value to identify the 
        ''' session of saving object. </param>
        ''' <param name="pdfObjectID">PDF object ID, that should be assigned to an object.
        ''' This value automatically increments inside of this function.</param>
        ''' <param name="assignMode">Indicates which type of objects 
        ''' should be assigned</param>
        ''' <remarks>Derives classes should assign object IDs to internal sub-objects
        ''' if it has. </remarks>
        Protected Friend Overrides Sub AssignObjectID( _
            ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, _
            ByVal assignMode As Integer)

            ' determine should we save this object
            Dim saveThis As Boolean
            ' Mode 1 selects first-page objects, mode 2 the others and mode 0 all. Any other value
            ' gives sub-objects no IDs.
            Select Case assignMode
                Case 1 ' only direct page objects
                    saveThis = IsFirstPageObject(saveSessionID)

                Case 2 ' only indirect objects
                    saveThis = Not IsFirstPageObject(saveSessionID)

                Case 0 ' all objects
                    saveThis = True

                Case Else
                    saveThis = False
            End Select

            If saveThis Then
                ' Sub-objects get IDs once per session, and always before the base call assigns
                ' this object's own ID.
                If assignSessionID <> saveSessionID Then

                    If Not TypeOf _baseColorSpace Is PDFDeviceColorSpace Then
                        _baseColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If

                    Me._lookupTable.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If

            End If

            ' This runs whatever saveThis is, so this object always reaches the base assignment.
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        '''<summary>
        '''Saves the object to provided stream. 
        '''</summary>
        '''<param name="doc">Document which is containing the object.</param>
        '''<param name="pdfStream">Stream, where object should be saved.</param>
        '''<remarks>
        '''First at all function
        ''' checks that we need to save an object. If the object already saved
        ''' then the function returns the object ID of saved PDF object.
        ''' </remarks>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, _
         ByVal pdfStream As Stream)


            ' if object is saved yet
            If IsSaved(doc.GetSaveSessionID()) Then
                ' An object already saved in this document session is not written again.
                Return
            End If

            Dim baseColorSpaceText As String = ""
            Dim dSpace As PDFDeviceColorSpace = TryCast(_baseColorSpace, PDFDeviceColorSpace)

            If dSpace Is Nothing Then
                ' The base and the table are saved first, so their IDs are set when the references
                ' are written.
                _baseColorSpace.SaveObject(doc, pdfStream)
                baseColorSpaceText = _baseColorSpace.ObjectNumber & " 0 R"
            Else
                baseColorSpaceText = dSpace.ColorSpaceName
            End If

            Me._lookupTable.SaveObject(doc, pdfStream)


            MyBase.SaveObject(doc, pdfStream)

            Dim value As New StringBuilder

            value.AppendFormat("{0} 0 obj" & vbLf, objectID)
            value.AppendFormat("[/Indexed {0} {1} {2} 0 R]" _
                 & vbLf, baseColorSpaceText, _maxIndex, _lookupTable.ObjectNumber)
            value.AppendFormat("endobj" & vbLf)

            ' The difference between the stream positions after and before the write is the
            ' object's byte length. A start of 1000 and an end of 1064 record 64.
            Dim objPosition As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, value)

            Dim savedLength As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, savedLength - objPosition)
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As PDFIndexedColorSpace = TryCast(obj, PDFIndexedColorSpace)
            If other Is Nothing Then
                Return False
            End If

            ' Equality depends on MaxIndex, the base space and the table bytes. Object IDs play no
            ' part.
            If _maxIndex <> other.MaxIndex Then
                Return False
            End If

            ' _baseColorSpace is never Nothing here, because the constructor sets it and the
            ' setter rejects Nothing.
            If Not _baseColorSpace.Equals(other.BaseColorSpace) Then
                Return False
            End If

            If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(ColorTable, other.ColorTable) Then
                Return False
            End If

            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function
    End Class
End Namespace
