' Wraps a raw Panose byte array and writes it as the only /Panose entry of a numbered PDF
' dictionary. In both write paths the bytes pass through PdfUtils.EncryptString with the object
' number and generation 0. The session-based path also reports the written byte length to the
' document's cross-reference list.
Imports Crypto = GARSALIX.Components.PDF4NET.Cryptography
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Actions
Imports System.Text
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' Represents a Panose dictionary
    ''' </summary>
    Class PDFPanoseDictionary

        Inherits PDFImportedObject

        ''' <summary>
        ''' Nothing leaves out the /Panose entry. An empty array is not Nothing, so it is still
        ''' passed to EncryptString and written.
        ''' </summary>
        Private _panose() As Byte = Nothing
        Public Property Panose() As Byte()
            Get
                Return _panose
            End Get
            Set(ByVal Value As Byte())
                _panose = Value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef nextObjectID As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            MyBase.pdf4net_symbol00003(pdfStream, nextObjectID)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)

            If _panose IsNot Nothing Then
                ' The bytes are passed exactly as stored, without the ASCII text conversion that
                ' the registry and ordering strings go through.
                Dim st As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(objectID), 0, _panose)
                sb.AppendFormat("/Panose {0}" & vbLf, st)
            End If

            sb.Append(">>" + vbLf + "endobj" & vbLf)
            writeStringToStream(pdfStream, sb.ToString())
        End Sub


        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
            If _panose IsNot Nothing Then
                Dim st As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, _panose)
                sb.AppendFormat("/Panose {0}" & vbLf, st)
            End If
            sb.Append(">>" + vbLf + "endobj" & vbLf)
            ' The positions read around WriteObjectToStream give the object's length in bytes for
            ' UpdateCrossRefList.
            Dim start As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.UpdateCrossRefList(Me.ObjectID, ([end] - start))
        End Sub
    End Class
    
End Namespace
