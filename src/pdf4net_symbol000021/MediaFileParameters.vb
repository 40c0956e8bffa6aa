' Builds a PDF dictionary object with optional /F, /Aspect and /Rotate entries from three settable
' values and writes it to a stream in one of two ways. pdf4net_symbol00003 writes directly to the
' given stream and does nothing if this object already went to that same stream. SaveObject does
' nothing if the object was already saved in the document's current save session; otherwise it
' writes the object and reports its byte length to the document's cross-reference list. Both
' methods build identical text, so a change to one entry has to be made in both.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Fonts


Namespace pdf4net_symbol000021

    Friend Class MediaFileParameters
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        Private fileNameValue As String = ""
        ''' <summary>
        ''' This field has no initializer, so it starts as Nothing. VB string comparison treats
        ''' Nothing as equal to "", so an unset Aspect is left out of the output just as an empty
        ''' one is.
        ''' </summary>
        Private aspectValue As String
        ''' <summary>
        ''' -1 means "not set". Any other value, including 0 and negative numbers other than -1, is
        ''' written as /Rotate.
        ''' </summary>
        Private rotationValue As Int32 = -1

        Public Property FileName() As String
            Get
                Return fileNameValue
            End Get
            Set(ByVal value As String)
                fileNameValue = value
            End Set
        End Property

        Public Property Aspect() As String
            Get
                Return aspectValue
            End Get
            Set(ByVal value As String)
                aspectValue = value
            End Set
        End Property

        Public Property Rotation() As Int32
            Get
                Return rotationValue
            End Get
            Set(ByVal value As Int32)
                rotationValue = value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef offset As Int32)
            If isObjectSaved AndAlso stream Is lastSaveObjectStream Then
                Return
            End If

            MyBase.pdf4net_symbol00003(stream, offset)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)

            ' The file name becomes ASCII bytes (characters outside ASCII turn into '?'). These
            ' bytes go to dwd together with the document's security manager, the object ID and 0,
            ' and the string dwd returns is written unchanged after /F.
            If fileNameValue <> "" Then
                Dim encrFilespec As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(fileNameValue))
                sb.AppendFormat("/F {0}" & vbLf, encrFilespec)
            End If

            If aspectValue <> "" Then
                sb.AppendFormat("/Aspect {0}" & vbLf, aspectValue)
            End If
            If rotationValue <> -1 Then
                sb.AppendFormat("/Rotate {0}" & vbLf, rotationValue)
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
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)

            If fileNameValue <> "" Then
                Dim encrFilespec As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(fileNameValue))
                sb.AppendFormat("/F {0}" & vbLf, encrFilespec)
            End If

            If aspectValue <> "" Then
                sb.AppendFormat("/Aspect {0}" & vbLf, aspectValue)
            End If
            If rotationValue <> -1 Then
                sb.AppendFormat("/Rotate {0}" & vbLf, rotationValue)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The stream position is read before and after the write so that the cross-reference
            ' entry gets the exact byte count. For example, positions 1200 and 1262 record a
            ' length of 62.
            Dim startOffset As Int64 = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Int64 = pdfStream.Position
            doc.UpdateCrossRefList(objectID, endOffset - startOffset)
        End Sub
    End Class

End Namespace
