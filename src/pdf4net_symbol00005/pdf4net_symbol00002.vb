' Writes an imported PDF stream object to an output stream as an object header, a dictionary, the
' binary body and the closing keywords. Callers set the content, filter, subtype and the three
' Type1 length fields through the properties before saving, and both write methods read that
' shared state. Each write path optionally encrypts the body with the object number and generation
' 0, recomputes Length3 for unfiltered content, emits only the keys that have values, then writes
' the body and "endstream"/"endobj". The two paths differ in how they skip repeat writes, and
' SaveObject also reports the written byte count to the document's cross-reference list.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics.Renderer
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.PDFFile.Crypto

Namespace pdf4net_symbol00005

    ''' <summary>
    ''' Represents imported stream object
    ''' </summary>
    Friend Class pdf4net_symbol00002
        Inherits PDFImportedObject

        ''' <summary>
        ''' May be Nothing, in which case no /Length key and no body bytes are written.
        ''' </summary>
        Private m_Content As Byte() 'contains out binary content of this object
        ''' <summary>
        ''' Defaults to 1 and is not read by either save method here.
        ''' </summary>
        Private m_EndOffset As Integer = 1
        ''' <summary>
        ''' An empty string means no /Filter key is written, and it is also the condition for
        ''' recomputing Length3.
        ''' </summary>
        Private m_Filter As String = ""
        'this values used for converting of type1 fonts
        Private m_Subtype As String = ""
        ''' <summary>
        ''' -1 means "absent": a length left at -1 is omitted from the dictionary.
        ''' </summary>
        Private m_Length1 As Integer = -1
        Private m_Length2 As Integer = -1
        Private m_Length3 As Integer = -1

        'properties used for accessing to above fields
        Public Property EndOffSet() As Integer
            Get
                Return m_EndOffset
            End Get
            Set(ByVal value As Integer)
                m_EndOffset = value
            End Set
        End Property

        Public Property Filter() As String
            Get
                Return m_Filter
            End Get
            Set(ByVal value As String)
                m_Filter = value
            End Set
        End Property

        Public Property Subtype() As String
            Get
                Return m_Subtype
            End Get
            Set(ByVal value As String)
                m_Subtype = value
            End Set
        End Property

        Public Property Length1() As Integer
            Get
                Return m_Length1
            End Get
            Set(ByVal value As Integer)
                m_Length1 = value
            End Set
        End Property

        Public Property Length2() As Integer
            Get
                Return m_Length2
            End Get
            Set(ByVal value As Integer)
                m_Length2 = value
            End Set
        End Property

        Public Property Length3() As Integer
            Get
                Return m_Length3
            End Get
            Set(ByVal value As Integer)
                m_Length3 = value
            End Set
        End Property

        Public Property Content() As Byte()
            Get
                Return Me.m_Content
            End Get
            Set(ByVal value As Byte())
                Me.m_Content = value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef offset As Integer)
            ' Skips the write only when this object was already written to this same stream
            ' instance; the base call below runs first, before any header text.
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            MyBase.pdf4net_symbol00003(pdfStream, offset)

            Dim data As Byte() = Me.m_Content
            If data IsNot Nothing Then
                ' The result goes into the local variable, so m_Content is not reassigned, and
                ' /Length below uses the size of the array that is actually written.
                data = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(Me.document.SecurityManager, CInt(Me.objectID), 0, data)
            End If

            Dim header As New StringBuilder
            Dim actualLength3 As Integer = Length3
            ' When all three lengths are set and the content is unfiltered, Length3 becomes
            ' whatever remains after the first two sections. For example, 1000 content bytes with
            ' Length1 400 and Length2 500 gives Length3 100, whatever value Length3 held.
            If Length1 <> -1 AndAlso Length2 <> -1 AndAlso Length3 <> -1 AndAlso Filter = "" Then
                'convert length3 depend on actual saved item
                actualLength3 = Content.Length - Length1 - Length2
            End If
            ' The generation number is always 0, matching the 0 passed to EncryptBytes.
            header.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If Length1 <> -1 Then
                header.AppendFormat("/Length1 {0}" & vbLf, Length1)
            End If
            If Length2 <> -1 Then
                header.AppendFormat("/Length2 {0}" & vbLf, Length2)
            End If
            If actualLength3 <> -1 Then
                header.AppendFormat("/Length3 {0}" & vbLf, actualLength3)
            End If
            If Subtype <> "" Then
                header.AppendFormat("/Subtype {0}" & vbLf, Subtype)
            End If
            If Filter <> "" Then
                header.AppendFormat("/Filter {0}" & vbLf, Filter)
            End If
            If data IsNot Nothing Then
                header.AppendFormat("/Length {0}" & vbLf, data.Length)
            End If
            ' The body starts right after this line feed.
            header.Append(">>" & vbLf & "stream" & vbLf)
            writeStringToStream(pdfStream, header.ToString)

            If data IsNot Nothing Then
                pdfStream.Write(data, 0, data.Length)
            End If

            ' The leading line feed separates the body from the keyword and is not counted in
            ' /Length.
            writeStringToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
        End Sub

        Friend Overrides Sub pdf4net_symbol00004(ByVal pdfStream As Stream)
            ' Adds nothing to the base behaviour.
            MyBase.pdf4net_symbol00004(pdfStream)
        End Sub

        ''' <summary>
        '''  Saves object to the stream
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)

            ' This guard is per save session of the document, unlike the stream-identity check in
            ' the other write method.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim data As Byte() = Me.m_Content
            If data IsNot Nothing Then
                ' Uses the security manager of the document being saved rather than Me.document.
                data = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(doc.SecurityManager, CInt(Me.objectID), 0, data)
            End If

            Dim header As New StringBuilder
            Dim actualLength3 As Integer = Length3
            ' Same remainder rule as in the other write method, using the unencrypted content
            ' length.
            If Length1 <> -1 AndAlso Length2 <> -1 AndAlso Length3 <> -1 AndAlso Filter = "" Then
                'convert length3 depend on actual saved item
                actualLength3 = Me.m_Content.Length - Length1 - Length2
            End If
            header.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
            If Length1 <> -1 Then
                header.AppendFormat("/Length1 {0}" & vbLf, Length1)
            End If
            If Length2 <> -1 Then
                header.AppendFormat("/Length2 {0}" & vbLf, Length2)
            End If
            If actualLength3 <> -1 Then
                header.AppendFormat("/Length3 {0}" & vbLf, actualLength3)
            End If
            If Subtype <> "" Then
                header.AppendFormat("/Subtype {0}" & vbLf, Subtype)
            End If
            If Filter <> "" Then
                header.AppendFormat("/Filter {0}" & vbLf, Filter)
            End If
            If data IsNot Nothing Then
                header.AppendFormat("/Length {0}" & vbLf, data.Length)
            End If
            header.Append(">>" & vbLf & "stream" & vbLf)
            ' Captured before the header so the measured span covers header, body and closing
            ' keywords.
            Dim position As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, header)

            If data IsNot Nothing Then
                pdfStream.Write(data, 0, data.Length)
            End If

            WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)

            Dim endPosition As Long = pdfStream.Position
            ' Passes the number of bytes this object occupies. For example, a 60-byte header, a
            ' 1000-byte body and the 18-byte closing text give 1078.
            doc.UpdateCrossRefList(Me.objectID, endPosition - position)
        End Sub


    End Class


End Namespace
