Imports System.IO
Imports System.Text
Imports System.Globalization

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' A PDF object value: number, name, string, array, dictionary entry or stream.
    ''' </summary>
    Friend MustInherit Class PDFItem
        Inherits PDFObject

        ''' <summary>
        ''' The value as it is written in a PDF file.
        ''' </summary>
        Friend MustOverride ReadOnly Property ObjString() As String

        Public Overrides Function ToString() As String
            Return Me.ObjString
        End Function
    End Class

    ''' <summary>
    ''' A PDF number.
    ''' </summary>
    Friend Class PDFNumber
        Inherits PDFItem

        Private m_value As Double

        Friend Sub New(ByVal value As Double)
            m_value = value
        End Sub

        Friend Property Value() As Double
            Get
                Return m_value
            End Get
            Set(ByVal v As Double)
                m_value = v
            End Set
        End Property

        Friend Overrides ReadOnly Property ObjString() As String
            Get
                Return m_value.ToString("0.######", CultureInfo.InvariantCulture)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A PDF array of items.
    ''' </summary>
    Friend Class PDFArray
        Inherits PDFItem

        Friend _objects As New ArrayList

        Friend Sub New()
        End Sub

        Friend ReadOnly Property Items() As ArrayList
            Get
                Return _objects
            End Get
        End Property

        Default Friend ReadOnly Property Item(ByVal index As Integer) As PDFItem
            Get
                Return CType(_objects(index), PDFItem)
            End Get
        End Property

        Friend ReadOnly Property Count() As Integer
            Get
                Return _objects.Count
            End Get
        End Property

        ''' <summary>
        ''' The numbers of the array; an item that is not a number reads as 0.
        ''' </summary>
        Friend Function ToFloatArray() As Single()
            Dim result(_objects.Count - 1) As Single
            For i As Integer = 0 To _objects.Count - 1
                Dim n As PDFNumber = TryCast(_objects(i), PDFNumber)
                If n IsNot Nothing Then
                    result(i) = CSng(n.Value)
                Else
                    Single.TryParse(CType(_objects(i), PDFItem).ObjString, NumberStyles.Float, CultureInfo.InvariantCulture, result(i))
                End If
            Next
            Return result
        End Function

        Friend Function ToInt32Array() As Integer()
            Dim values As Single() = ToFloatArray()
            Dim result(values.Length - 1) As Integer
            For i As Integer = 0 To values.Length - 1
                result(i) = CInt(values(i))
            Next
            Return result
        End Function

        Friend Overrides ReadOnly Property ObjString() As String
            Get
                Dim sb As New StringBuilder("[")
                For i As Integer = 0 To _objects.Count - 1
                    If i > 0 Then sb.Append(" ")
                    sb.Append(CType(_objects(i), PDFItem).ObjString)
                Next
                sb.Append("]")
                Return sb.ToString()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A key and its value in a resource or other dictionary.
    ''' </summary>
    Friend Class PDFDictionaryEntry

        Private m_key As String
        Private m_value As Object

        Friend Sub New()
        End Sub

        Friend Sub New(ByVal key As String, ByVal value As Object)
            m_key = key
            m_value = value
        End Sub

        Friend Property Key() As String
            Get
                Return m_key
            End Get
            Set(ByVal value As String)
                m_key = value
            End Set
        End Property

        Friend Property Value() As Object
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                m_value = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A stream object: a dictionary and its data. As content of a canvas it is written with
    ''' /Length and, when given, /Filter; the Marker tells the closing streams of a layer from the
    ''' content streams.
    ''' </summary>
    Friend Class PDFStream
        Inherits PDFItem

        Friend contents As Byte()
        Private m_filter As String = ""
        Private m_marker As String = ""
        Private m_dictionary As New Hashtable
        Private m_document As PDFDocument
        Private m_objectOffset As Integer

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' A content stream of the decoded data of a stream of imported content.
        ''' </summary>
        Friend Shared Function FromImported(ByVal imported As PDFFile.PDFImportedStream) As PDFStream
            Dim stream As New PDFStream
            stream.contents = PDFFile.PDFObjectsFunctions.DecodeData(imported.Contents, imported.Filter)
            Return stream
        End Function

        ''' <summary>
        ''' The entries of the stream dictionary besides /Length and /Filter, by name.
        ''' </summary>
        Friend ReadOnly Property Dictionary() As Hashtable
            Get
                Return m_dictionary
            End Get
        End Property

        ''' <summary>
        ''' The filter the data is already encoded with ("/FlateDecode"), or "".
        ''' </summary>
        Friend Property Filter() As String
            Get
                Return m_filter
            End Get
            Set(ByVal value As String)
                m_filter = If(value Is Nothing, "", value)
            End Set
        End Property

        Friend Property Marker() As String
            Get
                Return m_marker
            End Get
            Set(ByVal value As String)
                m_marker = If(value Is Nothing, "", value)
            End Set
        End Property

        Friend Property Document() As PDFDocument
            Get
                Return m_document
            End Get
            Set(ByVal value As PDFDocument)
                m_document = value
            End Set
        End Property

        ''' <summary>
        ''' Where the stream was last written in the output.
        ''' </summary>
        Friend ReadOnly Property ObjectOffset() As Integer
            Get
                Return m_objectOffset
            End Get
        End Property

        Friend Overrides ReadOnly Property ObjString() As String
            Get
                Return String.Format(CultureInfo.InvariantCulture, "{0} 0 R", objectID)
            End Get
        End Property

        Private Function DictionaryText(ByVal length As Integer, ByVal filter As String) As String
            Dim sb As New StringBuilder("<<")
            sb.AppendFormat(CultureInfo.InvariantCulture, vbLf & "/Length {0}", length)
            If filter.Length > 0 Then sb.Append(vbLf & "/Filter " & filter)
            For Each entry As DictionaryEntry In m_dictionary
                If CStr(entry.Key) <> "/Length" AndAlso CStr(entry.Key) <> "/Filter" Then
                    sb.AppendFormat(vbLf & "{0} {1}", entry.Key, If(TypeOf entry.Value Is PDFItem, CType(entry.Value, PDFItem).ObjString, Convert.ToString(entry.Value, CultureInfo.InvariantCulture)))
                End If
            Next
            sb.Append(vbLf & ">>")
            Return sb.ToString()
        End Function

        Private Sub Write(ByVal output As Stream, ByVal security As Security.PDFSecurityManager)
            Dim data As Byte() = If(contents, New Byte() {})
            If security IsNot Nothing Then data = security.encryptData(data, CInt(objectID), 0)
            m_objectOffset = CInt(output.Position)
            writeStringToStream(output, String.Format(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf, objectID) & DictionaryText(data.Length, m_filter) & vbLf & "stream" & vbLf)
            output.Write(data, 0, data.Length)
            writeStringToStream(output, vbLf & "endstream" & vbLf & "endobj" & vbLf)
        End Sub

        ''' <summary>
        ''' Writes the stream under the number given to it, once per save.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            Dim start As Long = pdfStream.Position
            Write(pdfStream, doc.SecurityManager)
            doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
        End Sub

        ''' <summary>
        ''' Writes the stream as object number objID, which then moves on by one; the document
        ''' set on the stream gives compression and encryption.
        ''' </summary>
        Friend Overrides Sub SaveObject(ByVal outStream As Stream, ByRef objID As Integer)
            objectID = objID
            objID += 1
            Dim security As Security.PDFSecurityManager = Nothing
            If m_document IsNot Nothing Then
                security = m_document.SecurityManager
                If m_filter.Length = 0 AndAlso contents IsNot Nothing AndAlso contents.Length > 16 AndAlso m_document.UseCompression Then
                    contents = PDFDocument.Compress(contents)
                    m_filter = "/FlateDecode"
                End If
            End If
            Write(outStream, security)
        End Sub
    End Class

    ''' <summary>
    ''' A content stream of a page: the operators that draw it.
    ''' </summary>
    Friend Class PDFContentStream
        Inherits PDFStream

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Sets the operators of the stream.
        ''' </summary>
        Friend Sub SetContentStream(ByVal data As Byte())
            Me.contents = data
        End Sub
    End Class

End Namespace
