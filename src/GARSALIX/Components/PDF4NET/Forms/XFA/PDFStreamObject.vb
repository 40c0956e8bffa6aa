Imports System.IO

Imports GARSALIX.Components.PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' A stream object of the XFA form: one packet of the XDP document, listed in the /XFA
    ''' array of the AcroForm dictionary under its name.
    ''' </summary>
    Friend Class PDFStreamObject
        Inherits PDFStream

        Private m_name As String = ""
        Private m_data As Byte() = New Byte() {}
        Private m_encodeFilter As String = ""

        ''' <summary>
        ''' The name of the packet, written before the stream's reference in /XFA.
        ''' </summary>
        Friend ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Friend Sub SetName(ByVal name As String)
            m_name = If(name Is Nothing, "", name)
        End Sub

        ''' <summary>
        ''' Sets the data of the stream, not yet encoded.
        ''' </summary>
        Friend Sub SetContent(ByVal content As PDFDataStream)
            m_data = If(content Is Nothing, New Byte() {}, content.Data)
        End Sub

        ''' <summary>
        ''' Sets the filter the data is encoded with when the stream is written; "/FlateDecode"
        ''' compresses it, "" leaves it as it is.
        ''' </summary>
        Friend Sub SetFilter(ByVal filter As String)
            m_encodeFilter = If(filter Is Nothing, "", filter)
        End Sub

        ''' <summary>
        ''' Sets the /Type entry of the stream dictionary, "/EmbeddedFile" for example.
        ''' </summary>
        Friend Sub SetType(ByVal type As String)
            Me.Dictionary("/Type") = type
        End Sub

        ''' <summary>
        ''' Encodes the data with the filter set, then writes the stream once per save.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            If m_encodeFilter = "/FlateDecode" Then
                Me.contents = PDFDocument.Compress(m_data)
            Else
                Me.contents = m_data
            End If
            Me.Filter = m_encodeFilter
            MyBase.SaveObject(doc, pdfStream)
        End Sub
    End Class

    ''' <summary>
    ''' The data of a stream, encrypted for its object when a security manager is given.
    ''' </summary>
    Friend Class PDFDataStream

        Private m_data As Byte()

        Private Sub New(ByVal data As Byte())
            m_data = data
        End Sub

        Friend ReadOnly Property Data() As Byte()
            Get
                Return m_data
            End Get
        End Property

        ''' <summary>
        ''' Holds data, encrypted for object objectNumber when securityManager is not Nothing. The
        ''' XFA packets pass Nothing, as their streams are encrypted when written.
        ''' </summary>
        Friend Shared Function CreateInstance(ByVal data As Byte(), ByVal securityManager As PDFSecurityManager, ByVal objectNumber As Integer) As PDFDataStream
            If data Is Nothing Then data = New Byte() {}
            If securityManager IsNot Nothing Then data = securityManager.encryptData(data, objectNumber, 0)
            Return New PDFDataStream(data)
        End Function
    End Class

End Namespace
