Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol00002
    ''' <summary>
    ''' Represents an image XObject.
    ''' </summary>
    Partial Friend Class pdf4net_symbol000031
        Inherits PDFBaseObject

#Region "properties"


        Private widthValue As Integer
        ''' <summary>
        ''' Width of the image in image space.
        ''' </summary>
        Public Property width() As Integer
            Get
                Return widthValue
            End Get
            Set(ByVal value As Integer)
                widthValue = value
            End Set
        End Property

        Private heightValue As Integer
        ''' <summary>
        ''' Height of the image in image space.
        ''' </summary>
        Public Property height() As Integer
            Get
                Return heightValue
            End Get
            Set(ByVal value As Integer)
                heightValue = value
            End Set
        End Property

        Private bitsPerComponentValue As Integer
        ''' <summary>
        ''' Number of bits per gray component or the bits per color when indexed.
        ''' </summary>
        Public Property bitsPerComponent() As Integer
            Get
                Return bitsPerComponentValue
            End Get
            Set(ByVal value As Integer)
                bitsPerComponentValue = value
            End Set
        End Property

        ''' <summary>
        ''' Represents the filter to encode the image
        ''' </summary>
        Public Property encodeFilter() As String
            Get
                Return encodeFilterValue
            End Get
            Set(ByVal value As String)
                encodeFilterValue = value
            End Set
        End Property

        ''' <summary>
        ''' Represents the decode array for the image samples.
        ''' </summary>
        Public Property decode() As String
            Get
                Return decodeValue
            End Get
            Set(ByVal value As String)
                decodeValue = value
            End Set
        End Property

        ''' <summary>
        ''' Represents the parameters to be used by the decoding filter.
        ''' </summary>
        Public Property decodeParams() As String
            Get
                Return decodeParamsValue
            End Get
            Set(ByVal value As String)
                decodeParamsValue = value
            End Set
        End Property

        ''' <summary>
        ''' Represents the color space in which the image samples are specified.
        ''' </summary>
        Public Property colorSpace() As String
            Get
                Return colorSpaceValue
            End Get
            Set(ByVal value As String)
                colorSpaceValue = value
            End Set
        End Property

        ''' <summary>
        ''' Represents the image mask’s color using an array specifying the color component range.
        ''' </summary>
        Public Property mask() As String
            Get
                Return maskValue
            End Get
            Set(ByVal value As String)
                maskValue = value
            End Set
        End Property

        Private interpolateValue As Boolean
        ''' <summary>
        ''' Represents image interpolation
        ''' </summary>
        Public Property interpolate() As Boolean
            Get
                Return interpolateValue
            End Get
            Set(ByVal value As Boolean)
                interpolateValue = value
            End Set
        End Property

        Private imageMaskValue As Boolean
        ''' <summary>
        ''' Indicates that if it is the image mask
        ''' </summary>
        Public Property imageMask() As Boolean
            Get
                Return imageMaskValue
            End Get
            Set(ByVal value As Boolean)
                imageMaskValue = value
            End Set
        End Property

        ''' <summary>
        ''' Written as its own object just before this one, under number pdfObjectNumber - 1.
        ''' </summary>
        Private sMaskValue As pdf4net_symbol000031
        ''' <summary>
        ''' Represents the transparency mask for image.
        ''' </summary>
        Public Property sMask() As pdf4net_symbol000031
            Get
                Return sMaskValue
            End Get
            Set(ByVal value As pdf4net_symbol000031)
                sMaskValue = value
            End Set
        End Property

        Private xImageDataValue As Byte()
        ''' <summary>
        ''' Represents the image data written into the stream.
        ''' </summary>
        Public Property xImageData() As Byte()
            Get
                Return xImageDataValue
            End Get
            Set(ByVal value As Byte())
                xImageDataValue = value
            End Set
        End Property

#End Region

#Region "methods"

        ''' <summary>
        ''' Writes this image XObject as object pdfObjectNumber. With an sMask, the mask is written
        ''' first as object pdfObjectNumber - 1, so the caller must reserve that number; a mask
        ''' nested inside it would take pdfObjectNumber - 2. A positive fathersMaskNumber or
        ''' softMaskNumber adds a reference to an object written elsewhere; 0 omits it.
        ''' </summary>
        Friend Sub dump(ByVal pdfObjectNumber As Integer, ByVal fathersMaskNumber As Integer, ByVal softMaskNumber As Integer, ByVal doc As PDFDocument, ByVal ms As Stream)
            If sMaskValue IsNot Nothing Then
                'Write the transparency mask with the preceding PDF object number
                sMaskValue.dump(pdfObjectNumber - 1, 0, 0, doc, ms)
            End If
            ' Encrypted before the dictionary is built because /Length must give the byte count
            ' actually written. The object number and generation 0 are passed because the PDF
            ' standard security handler derives a per-object key from them.
            Dim encryptedContent As Byte() = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, pdfObjectNumber, 0, xImageDataValue)
            Dim objectContent As StringBuilder = New StringBuilder(64)
            objectContent.AppendFormat("{0} 0 obj" + vbLf & "<</Type /XObject" + vbLf & "/Subtype /Image" + vbLf & "/Width {1}" + vbLf & "/Height {2}" + vbLf & "/BitsPerComponent {3}" + vbLf & "/Length {4}" + vbLf, pdfObjectNumber, Me.widthValue, Me.heightValue, Me.bitsPerComponentValue, encryptedContent.Length)
            ' Each string field defaults to "" and an empty value omits its key. None may be set
            ' to Nothing, since .Length is read on each.
            If encodeFilterValue.Length > 0 Then objectContent.AppendFormat("/Filter {0}" + vbLf, encodeFilterValue)
            If decodeValue.Length > 0 Then objectContent.AppendFormat("/Decode {0}" + vbLf, decodeValue)
            If interpolateValue Then objectContent.Append("/Interpolate true" + vbLf)
            If imageMaskValue Then objectContent.Append("/ImageMask true" + vbLf)
            If decodeParamsValue.Length > 0 Then objectContent.AppendFormat("/DecodeParms {0}" + vbLf, decodeParamsValue)
            If colorSpaceValue.Length > 0 Then objectContent.AppendFormat("/ColorSpace {0}" + vbLf, colorSpaceValue)
            If maskValue.Length > 0 Then objectContent.AppendFormat("/Mask {0}" + vbLf, maskValue)
            If fathersMaskNumber > 0 Then objectContent.AppendFormat("/Mask {0} 0 R" + vbLf, fathersMaskNumber)
            If softMaskNumber > 0 Then objectContent.AppendFormat("/SMask {0} 0 R" + vbLf, softMaskNumber)
            If sMaskValue IsNot Nothing Then
                'Reference for transparency mask
                objectContent.AppendFormat("/SMask {0} 0 R" + vbLf, pdfObjectNumber - 1)
            End If
            ' The stream keyword is followed by a single line feed, as PDF requires before stream
            ' data.
            objectContent.Append(">>" + vbLf & "stream" + vbLf)
            ' ms must support Position. The recorded size spans the dictionary, the data and
            ' endobj, not the data alone.
            Dim startStreamOffset As Long = ms.Position
            WriteObjectToStream(ms, objectContent)
            ms.Write(encryptedContent, 0, encryptedContent.Length)
            ' The line feed before endstream ends the data and is not counted in /Length.
            WriteObjectToStream(ms, vbLf & "endstream" + vbLf & "endobj" + vbLf)
            Dim endStreamOffset As Long = ms.Position
            'register this object for cross-reference and trailer
            doc.UpdateCrossRefList(pdfObjectNumber, endStreamOffset - startStreamOffset)
        End Sub

        ''' <summary>
        ''' "" means the key is left out of the dictionary.
        ''' </summary>
        Private encodeFilterValue As String = ""
        Private decodeValue As String = ""
        Private maskValue As String = ""
        Private colorSpaceValue As String = ""
        Private decodeParamsValue As String = ""

#End Region


    End Class
End Namespace
