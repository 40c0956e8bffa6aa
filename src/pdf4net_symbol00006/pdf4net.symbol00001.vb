' Writes a PDF encoding dictionary (/Type /Encoding) with optional /BaseEncoding and /Differences
' entries, both kept as raw PDF text and written exactly as stored. It has two write paths, and
' each calls its base method before building the text. pdf4net_symbol00003 sends the text straight
' to the stream and skips the work if this object was already saved to that same stream.
' SaveObject instead skips objects already saved in the document's current save session. It then
' reports the number of bytes it wrote to doc.UpdateCrossRefList.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00006
Class pdf4net_symbol000011
	Inherits PDFImportedObject

    ''' <summary>
    ''' Raw PDF text placed after /BaseEncoding, such as a name like /WinAnsiEncoding; an empty
    ''' string leaves the key out of the dictionary.
    ''' </summary>
    Dim _encoding As String = ""
    ''' <summary>
    ''' Raw PDF array text placed after /Differences; the caller must supply valid syntax, because
    ''' it is copied verbatim, and an empty string leaves the key out.
    ''' </summary>
    Dim _differences As String = ""

    
    Public Sub New()

    End Sub
	
    Public Property BaseEncoding As String
        Get
            Return Me._encoding
        End Get
        Set(value As String)
            Me._encoding = value
        End Set
    End Property
	
	 Public Property Differences As String
        Get
            Return Me._differences
        End Get
        Set(value As String)
            Me._differences = value
        End Set
    End Property


	Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, ByRef objectCount As Integer)


        ' The object is skipped only when it was already written to this same stream object; a
        ' different stream gets a fresh copy.
        If (isObjectSaved) Then
            If (Me.lastSaveObjectStream Is pdfStream) Then
                Return
            End If
        End If


        MyBase.pdf4net_symbol00003(pdfStream, objectCount)
        Dim builder As New StringBuilder()
        ' The generation number is always 0: objectID 7 produces "7 0 obj", then "<<" and "/Type
        ' /Encoding" on separate LF-terminated lines.
        builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Encoding" & vbLf, objectID)
		
		If not (_encoding ="") Then
			builder.AppendFormat("/BaseEncoding {0}" & vbLf, _encoding)
		End If
		
		If not (_differences ="") Then
			builder.AppendFormat("/Differences {0}" & vbLf, _differences)
		End If
		
		builder.Append(">>" & vbLf & "endobj" & vbLf)

      
        Me.writeStringToStream(pdfStream, builder.ToString)


    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        
        ' Returns when this object has already been saved in the document's current save session,
        ' so an encoding shared by several fonts is written once.
        If (IsSaved(doc.GetSaveSessionID())) Then
            Return
        End If
		
		MyBase.SaveObject(doc, pdfStream)
		Dim builder As New StringBuilder()
		
		builder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Encoding" & vbLf, objectID)
		
		If not (_encoding ="") Then
			builder.AppendFormat("/BaseEncoding {0}" & vbLf, _encoding)
		End If
		
		If not (_differences ="") Then
			builder.AppendFormat("/Differences {0}" & vbLf, _differences)
		End If
		
		builder.Append(">>" & vbLf & "endobj" & vbLf)
		
		' The positions before and after the write bracket the object. For example, 1000 and 1064
		' give a recorded length of 64 for objectID.
		Dim offset As Long = pdfStream.Position
		Me.WriteObjectToStream(pdfStream, builder)
		dim last As long = pdfStream.position
        doc.UpdateCrossRefList(objectID, last - offset)
		
    End Sub
	
	
End Class
End Namespace
