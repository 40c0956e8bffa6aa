' Holds a CID system info dictionary's registry, ordering and supplement, and writes them as a
' numbered PDF object. The two string entries pass through PdfUtils.EncryptString with a security
' manager, the object number and generation 0, so objectID must be set before the text is built.
' One write path skips a stream it has already written to. The other skips a recorded save session
' and reports the object's byte length to the document's cross-reference list. An empty string or
' a supplement of -1 leaves that entry out.
Imports Crypto = GARSALIX.Components.PDF4NET.Cryptography
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Actions
Imports System.Text
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' Represents a CID system info dictionary
    ''' </summary>
    Class PDFCIDSystemInfoDictionary

        Inherits PDFImportedObject

        Private _registry As String = ""
        Public Property Registry() As String
            Get
                Return _registry
            End Get
            Set(ByVal Value As String)
                _registry = Value
            End Set
        End Property

        Private _ordering As String = ""
        Public Property Ordering() As String
            Get
                Return _ordering
            End Get
            Set(ByVal Value As String)
                _ordering = Value
            End Set
        End Property

        ''' <summary>
        ''' The value -1 marks an unset supplement. The value 0 and all other values are written as
        ''' plain integers.
        ''' </summary>
        Private _supplement As Integer = -1
        Public Property Supplement() As Integer
            Get
                Return _supplement
            End Get
            Set(ByVal Value As Integer)
                _supplement = Value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef nextObjectID As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            ' The base call runs before objectID is read for the header and for the EncryptString
            ' calls, and it receives nextObjectID by reference.
            MyBase.pdf4net_symbol00003(pdfStream, nextObjectID)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)

            If _registry <> "" Then
                ' The text is converted to ASCII bytes first, so any character outside ASCII
                ' reaches EncryptString as a question mark.
                Dim st As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(Me.objectID), 0, System.Text.Encoding.ASCII.GetBytes(_registry))
                sb.AppendFormat("/Registry {0}" & vbLf, st)
            End If
            If _ordering <> "" Then
                Dim st As String = PdfUtils.EncryptString(Me.Document.SecurityManager, CInt(Me.objectID), 0, System.Text.Encoding.ASCII.GetBytes(_ordering))
                sb.AppendFormat("/Ordering {0}" & vbLf, st)
            End If
            If _supplement <> -1 Then
                sb.AppendFormat("/Supplement {0}" & vbLf, _supplement)
            End If

            sb.Append(">>" + vbLf + "endobj" & vbLf)
            writeStringToStream(pdfStream, sb.ToString())
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' Once IsSaved reports true for the save session, nothing is written again.
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)

            If _registry <> "" Then
                ' This path takes the security manager from the doc argument rather than from
                ' Me.Document, so the two paths use different sources if those are not the same
                ' document.
                Dim st As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_registry))
                sb.AppendFormat("/Registry {0}" & vbLf, st)
            End If

            If _ordering <> "" Then
                Dim st As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(_ordering))
                sb.AppendFormat("/Ordering {0}" & vbLf, st)
            End If

            If _supplement <> -1 Then
                sb.AppendFormat("/Supplement {0}" & vbLf, _supplement)
            End If


            sb.Append(">>" + vbLf + "endobj" & vbLf)
            ' The difference between end and start is the number of bytes WriteObjectToStream
            ' wrote, and it is passed with ObjectID to the document's cross-reference list.
            Dim start As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.UpdateCrossRefList(Me.ObjectID, ([end] - start))
        End Sub
    End Class
End Namespace
