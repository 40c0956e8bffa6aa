Imports System
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFLabColorSpace
        Inherits PDFColorSpace

        ''' <summary>
        ''' Default white point used when none is set. The setter accepts only three-element arrays,
        ''' so both save paths can index elements 0 to 2 without checks.
        ''' </summary>
        Private _whitePoint As Double() = {0.9505, 1, 1.089}
        ''' <summary>
        ''' Nothing means the /BlackPoint entry is left out of the saved dictionary.
        ''' </summary>
        Private _blackPoint As Double()
        ''' <summary>
        ''' Nothing means the /Range entry is left out of the saved dictionary.
        ''' </summary>
        Private _range As Double()


        '''<summary>
        '''WhitePoint array of of three numbers [Xw Yw Zw] that specify 
        ''' the tristimulus value of the white point 
        '''</summary>
        Public Property WhitePoint() As Double()
            Get
                Return _whitePoint
            End Get
            Set(ByVal value As Double())
                ' Null is rejected here, unlike BlackPoint and Range, because both save paths
                ' always write all three white point values.
                If value Is Nothing Then
                    Throw New ArgumentNullException("WhitePoint", _
                            "WhitePoint array cannot be null.")
                End If

                ' Any length other than three is rejected, with the whole array reported as the
                ' offending value.
                If value.Length <> 3 Then
                    Throw New ArgumentOutOfRangeException("WhitePoint", _
                            value, "WhitePoint array must have 3 values.")
                End If

                _whitePoint = value
            End Set
        End Property

        '''<summary>
        '''An array of three numbers [Xb Yb Zb] that specify the tristimulus 
        ''' value of the black point.
        ''' </summary>
        Public Property BlackPoint() As Double()
            Get
                Return _blackPoint
            End Get
            Set(ByVal value As Double())
                ' Assigning Nothing is allowed and removes the black point from the output. A
                ' non-null array must hold exactly three values.
                If value IsNot Nothing AndAlso value.Length <> 3 Then
                    Throw New ArgumentOutOfRangeException("BlackPoint", _
                           value, "BlackPoint array must have 3 values.")
                End If

                _blackPoint = value
            End Set
        End Property


        '''<summary>
        ''' An array of four numbers [a min a max b min b max] that specify
        ''' the range of valid values for the a* and b* (red-green and yellow-blue) 
        ''' components of the color space. 
        '''</summary>
        Public Property Range() As Double()
            Get
                Return _range
            End Get
            Set(ByVal value As Double())
                ' Assigning Nothing is allowed and removes /Range from the output. A non-null
                ' array must hold exactly four values, in the order a min, a max, b min, b max.
                If value IsNot Nothing AndAlso value.Length <> 4 Then
                    Throw New ArgumentOutOfRangeException("Range", _
                            value, "Range array must have 4 values.")
                End If

                _range = value
            End Set
        End Property

        Friend Overrides ReadOnly Property ColorSpaceName() As String
            Get
                Return "/Lab"
            End Get
        End Property

        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, _
                ByRef offsetOfEndPrecedingObject As Integer)

            ' if object is saved yet
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Return
            End If

            ' Runs the base save before this object's own text is appended to the stream.
            MyBase.Save(pdfStream, offsetOfEndPrecedingObject)

            Dim value As New StringBuilder

            value.AppendFormat("{0} 0 obj" & vbLf & "[/Lab <<" & vbLf, objectID)
            ' With invariant culture and the 0.###### format, the default point {0.9505, 1, 1.089}
            ' is written as "/WhitePoint [0.9505 1 1.089]". The decimal separator is always a dot,
            ' at most six decimals are kept, and trailing zeros are dropped.
            value.AppendFormat(CultureInfo.InvariantCulture, "/WhitePoint [{0:0.######} {1:0.######} {2:0.######}]" & vbLf, _
                        _whitePoint(0), _whitePoint(1), _whitePoint(2))

            If _blackPoint IsNot Nothing Then
                value.AppendFormat(CultureInfo.InvariantCulture, "/BlackPoint [{0:0.######} {1:0.######} {2:0.######}]" & _
                        vbLf, _blackPoint(0), _blackPoint(1), _blackPoint(2))
            End If


            If _range IsNot Nothing Then
                value.AppendFormat(CultureInfo.InvariantCulture, "/Range [{0:0.######} {1:0.######} {2:0.######} {3:0.######}]" & _
                        vbLf, _range(0), _range(1), _range(2), _range(3))
            End If

            ' Closes the dictionary and the enclosing array before ending the indirect object.
            value.Append(">>]" & vbLf & "endobj" & vbLf)

            writeStringToStream(pdfStream, value.ToString())
        End Sub


        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, _
            ByVal pdfStream As Stream)
            ' if object is saved yet
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If
            MyBase.SaveObject(doc, pdfStream)


            Dim value As New StringBuilder

            value.AppendFormat("{0} 0 obj" & vbLf, objectID)
            value.AppendFormat("[/Lab <<" & vbLf)
            value.AppendFormat(CultureInfo.InvariantCulture, "/WhitePoint [{0:0.######} {1:0.######} {2:0.######}]" & vbLf, _
                            _whitePoint(0), _whitePoint(1), _whitePoint(2))

            If _blackPoint IsNot Nothing Then
                value.AppendFormat(CultureInfo.InvariantCulture, "/BlackPoint [{0:0.######} {1:0.######} {2:0.######}]" & _
                        vbLf, _blackPoint(0), _blackPoint(1), _blackPoint(2))
            End If


            If _range IsNot Nothing Then
                value.AppendFormat(CultureInfo.InvariantCulture, "/Range [{0:0.######} {1:0.######} {2:0.######} {3:0.######}]" & _
                       vbLf, _range(0), _range(1), _range(2), _range(3))
            End If

            value.Append(">>]" & vbLf)
            value.Append("endobj" & vbLf)

            ' The stream position is captured before writing, so the difference after the write is
            ' this object's byte length, which is then passed to the document's cross-reference
            ' list.
            Dim objPosition As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, value)

            Dim savedLength As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, savedLength - objPosition)
        End Sub


        ''' <summary>
        ''' Two Lab spaces are equal when their white point, black point and range arrays match, as
        ''' judged by PDFUtil.ArraysEqual.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As PDFLabColorSpace = TryCast(obj, PDFLabColorSpace)

            If other Is Nothing Then
                Return False
            End If

            If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(_whitePoint, other.WhitePoint) Then
                Return False
            End If

            If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(_blackPoint, other.BlackPoint) Then
                Return False
            End If

            If Not Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(_range, other.Range) Then
                Return False
            End If

            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function
    End Class

End Namespace
