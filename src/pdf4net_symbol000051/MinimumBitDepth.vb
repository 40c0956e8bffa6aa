' Writes a PDF dictionary tagged /Type /MinBitDepth, whose optional /V and /M entries come from
' BitDepth and Monitor; either value left at -1 is omitted. pdf4net_symbol00003 writes the object
' once per target stream. SaveObject writes it once per document save session and then records its
' byte length in the cross-reference list. Both methods produce the same text.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Fonts


Namespace pdf4net_symbol000051

    Friend Class MinimumBitDepth
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        ''' <summary>
        ''' -1 is the unset marker for both fields. 0 and every other value are written as plain
        ''' integers.
        ''' </summary>
        Private bitDepthValue As Int32 = -1
        Private monitorValue As Int32 = -1

        Public Property BitDepth() As Int32
            Get
                Return bitDepthValue
            End Get
            Set(ByVal value As Int32)
                bitDepthValue = value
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
            If isObjectSaved AndAlso stream Is lastSaveObjectStream Then
                Return
            End If

            MyBase.pdf4net_symbol00003(stream, offset)
            Dim sb As StringBuilder = New StringBuilder()
            ' The /Type entry is always written, so even with both values unset the output is a
            ' dictionary holding that single entry.
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MinBitDepth" & vbLf, objectID)
            If bitDepthValue <> -1 Then
                sb.AppendFormat("/V {0}" & vbLf, bitDepthValue)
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
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MinBitDepth" & vbLf, objectID)
            If bitDepthValue <> -1 Then
                sb.AppendFormat("/V {0}" & vbLf, bitDepthValue)
            End If
            If monitorValue <> -1 Then
                sb.AppendFormat("/M {0}" & vbLf, monitorValue)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The difference between the two positions is this object's size in bytes, which is
            ' passed to UpdateCrossRefList under objectID.
            Dim startOffset As Int64 = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Int64 = pdfStream.Position
            doc.UpdateCrossRefList(objectID, endOffset - startOffset)
        End Sub
    End Class

End Namespace
