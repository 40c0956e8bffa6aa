' Writes a PDF dictionary tagged /Type /MinScreenSize, with optional /V and /M entries taken from
' ScreenSize and Monitor. /V is a string emitted verbatim, so it must already be in the PDF form
' that key needs, and "" omits it. Monitor uses -1 to mean omit. The stream-based and
' session-based save methods build the same text, but only the session-based one reports the
' written length to the cross-reference list.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Fonts


Namespace pdf4net_symbol00007

    Friend Class MinimumScreenSize
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        ''' <summary>
        ''' Setting this to Nothing also omits /V, because VB treats Nothing as equal to "".
        ''' </summary>
        Private screenSizeValue As String = ""
        Private monitorValue As Int32 = -1

        Public Property ScreenSize() As String
            Get
                Return screenSizeValue
            End Get
            Set(ByVal value As String)
                screenSizeValue = value
            End Set
        End Property

        Public Property Monitor() As Int32
            Get
                Return monitorValue
            End Get
            Set(ByVal value As Int32)
                monitorValue = value
            End Set
        End Property


        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef offset As Int32)
            ' Repeated writes to the same stream are skipped; writing to a different stream
            ' produces the object again.
            If isObjectSaved AndAlso stream Is lastSaveObjectStream Then
                Return
            End If

            MyBase.pdf4net_symbol00003(stream, offset)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MinScreenSize" & vbLf, objectID)
            If screenSizeValue <> "" Then
                sb.AppendFormat("/V {0}" & vbLf, screenSizeValue)
            End If
            If monitorValue <> -1 Then
                sb.AppendFormat("/M {0}" & vbLf, monitorValue)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            MyBase.SaveObject(doc, pdfStream)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MinScreenSize" & vbLf, objectID)
            If screenSizeValue <> "" Then
                sb.AppendFormat("/V {0}" & vbLf, screenSizeValue)
            End If
            If monitorValue <> -1 Then
                sb.AppendFormat("/M {0}" & vbLf, monitorValue)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The positions before and after WriteObjectToStream give the byte count stored for
            ' objectID. For example, 500 and 560 store 60.
            Dim startOffset As Int64 = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Int64 = pdfStream.Position
            doc.UpdateCrossRefList(objectID, endOffset - startOffset)
        End Sub
    End Class

End Namespace
