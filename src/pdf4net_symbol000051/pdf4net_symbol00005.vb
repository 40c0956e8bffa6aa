' Writes a PDF array either as text (ToString) or straight to a stream, with the same layout both
' ways: elements are separated by single spaces, and an empty list gives "[]". Every other element
' writes itself with the same pass ID, security manager and position it was given. The reset call
' is passed on to every element.
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol000051
    ''' <summary>
    ''' A PDF array; pdf4net_symbol00002 holds its elements. An indirect object in it is written
    ''' as a reference.
    ''' </summary>
    Friend Class pdf4net_symbol00005
        Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008

        Private m_items As New List(Of Global.pdf4net_symbol00008.pdf4net_symbol000011)

        Public Sub New()
        End Sub

        Public Property pdf4net_symbol00002() As List(Of Global.pdf4net_symbol00008.pdf4net_symbol000011)
            Get
                Return m_items
            End Get
            Set(ByVal value As List(Of Global.pdf4net_symbol00008.pdf4net_symbol000011))
                m_items = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder("[")
            For i As Integer = 0 To m_items.Count - 1
                If i > 0 Then sb.Append(" "c)
                Dim xref As PdfIndirectObject = TryCast(m_items(i), PdfIndirectObject)
                If xref IsNot Nothing Then
                    ' The generation number is always written as 0, whatever the referenced object
                    ' holds.
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 R", xref.ObjectNumber)
                Else
                    sb.Append(m_items(i).ToString())
                End If
            Next
            sb.Append("]"c)
            Return sb.ToString()
        End Function

        Public Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
            Me.pdf4net_symbol00004(stream, "[")
            For i As Integer = 0 To m_items.Count - 1
                If i > 0 Then Me.pdf4net_symbol00004(stream, " ")
                Dim xref As PdfIndirectObject = TryCast(m_items(i), PdfIndirectObject)
                If xref IsNot Nothing Then
                    ' This is the same "n 0 R" form as ToString. It goes through the base ASCII
                    ' writer and is not handed to the security manager.
                    Me.pdf4net_symbol00004(stream, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 R", xref.ObjectNumber))
                Else
                    ' Nested values get this array's pass ID and position, so a string inside the
                    ' array is encrypted for the same object number as the array's owner.
                    m_items(i).pdf4net_symbol00001(xrefId, securityManager, stream, position)
                End If
            Next
            Me.pdf4net_symbol00004(stream, "]")
        End Sub

        Public Overrides Sub pdf4net_symbol00003()
            ' Each element is reset in turn, so nested arrays and dictionaries are prepared again
            ' down to their leaves.
            For Each item As Global.pdf4net_symbol00008.pdf4net_symbol000011 In m_items
                item.pdf4net_symbol00003()
            Next
        End Sub

    End Class
End Namespace
