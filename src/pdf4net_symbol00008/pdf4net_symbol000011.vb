Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00008
    ''' <summary>
    ''' Base of the writable PDF objects (dictionaries, arrays, names, numbers, strings,
    ''' references and indirect objects). A write pass has an ID: an object records the pass in
    ''' which it was written, and in which its cross-reference entry was, so objects reached twice
    ''' are written once.
    ''' </summary>
    Friend MustInherit Class pdf4net_symbol000011

        Private m_writtenPass As Integer = 0
        Private m_xrefPass As Integer = 0

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Writes the object for the write pass xrefId. Strings and streams are encrypted for the
        ''' object number in position when a security manager is given.
        ''' </summary>
        Public Overridable Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
            m_writtenPass = xrefId
        End Sub

        ''' <summary>
        ''' True when the object was written in the write pass xrefId.
        ''' </summary>
        Public Function pdf4net_symbol00004(ByVal xrefId As Integer) As Boolean
            Return m_writtenPass = xrefId AndAlso xrefId <> 0
        End Function

        ''' <summary>
        ''' Writes the object's cross-reference entry for the write pass xrefId.
        ''' </summary>
        Public Overridable Sub pdf4net_symbol00002(ByVal xrefId As Integer, ByVal stream As Stream)
            m_xrefPass = xrefId
        End Sub

        ''' <summary>
        ''' True when the cross-reference entry was written in the write pass xrefId.
        ''' </summary>
        Public Function pdf4net_symbol00005(ByVal xrefId As Integer) As Boolean
            Return m_xrefPass = xrefId AndAlso xrefId <> 0
        End Function

        ''' <summary>
        ''' Gets the object ready for writing again; the values that hold others pass it on.
        ''' </summary>
        Public Overridable Sub pdf4net_symbol00003()
        End Sub

        ''' <summary>
        ''' Writes text to the stream, one byte a character.
        ''' </summary>
        Protected Sub pdf4net_symbol00004(ByVal stream As Stream, ByVal text As String)
            Dim data As Byte() = Encoding.ASCII.GetBytes(text)
            stream.Write(data, 0, data.Length)
        End Sub

    End Class
End Namespace
