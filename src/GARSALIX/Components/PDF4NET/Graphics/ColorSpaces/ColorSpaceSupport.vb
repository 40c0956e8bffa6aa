Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    Partial Public MustInherit Class PDFColorSpace

        ''' <summary>
        ''' A name written as a PDF name token (without its slash): characters outside ! to ~,
        ''' and the delimiters and #, as #xx.
        ''' </summary>
        Protected Shared Function GetPDFName(ByVal name As String) As String
            ' Nothing is turned into an empty name here rather than being passed on to
            ' ConvertName.
            If name Is Nothing Then Return ""
            Return PdfUtils.PdfStringUtil.ConvertName(name)
        End Function

        ''' <summary>
        ''' Sets the document the colour space is written with.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00001(ByVal document As PDFDocument)
            ' This only stores the document in m_document; nothing is written until the writer
            ' subs below run.
            m_document = document
        End Sub

        ''' <summary>
        ''' The stream-order writer: the colour space writes its objects (Save) and then their
        ''' cross-reference entries (WriteTrailer).
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outStream As Stream, ByRef objectNumber As Integer)
            ' objectNumber is passed ByRef into Save, so any change Save makes to it reaches this
            ' sub's caller.
            Save(outStream, objectNumber)
        End Sub

        Friend Overrides Sub pdf4net_symbol00004(ByVal outStream As Stream)
            ' Runs as a separate step after the objects are saved, so cross-reference entries are
            ' written in the same order as the objects.
            WriteTrailer(outStream)
        End Sub

    End Class

    ''' <summary>
    ''' The attributes dictionary of a DeviceN colour space: its colorants, each a separation
    ''' colour space by its name (/Colorants &lt;&lt;/Name n 0 R ...&gt;&gt;).
    ''' </summary>
    Friend Class PDFDeviceNAttributes
        Inherits PDFObject

        ''' <summary>
        ''' The field is ReadOnly, so the collection can't be replaced, only filled; each entry
        ''' becomes one key of the /Colorants dictionary.
        ''' </summary>
        Private ReadOnly m_colorants As New PDFSeparationColorSpaceCollection()
        ''' <summary>
        ''' Held only so Save can lend it to each colorant while that colorant writes itself.
        ''' </summary>
        Private m_document As PDFDocument

        Friend ReadOnly Property Colorants() As PDFSeparationColorSpaceCollection
            Get
                Return m_colorants
            End Get
        End Property

        Friend Property Document() As PDFDocument
            Get
                Return m_document
            End Get
            Set(ByVal value As PDFDocument)
                m_document = value
            End Set
        End Property

        Private Function GetDictionary() As String
            Dim sb As New StringBuilder()
            ' The colorants' ObjectIDs are read here, so they must be assigned first;
            ' AssignObjectID numbers the colorants before this object.
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<</Colorants <<", ObjectID)
            For i As Integer = 0 To m_colorants.Count - 1
                Dim cs As PDFSeparationColorSpace = m_colorants(i)
                ' A Nothing colorant name becomes an empty name; for example, colorant "Cyan" with
                ' ObjectID 12 adds "/Cyan 12 0 R ".
                sb.AppendFormat(CultureInfo.InvariantCulture, "/{0} {1} 0 R ", PdfUtils.PdfStringUtil.ConvertName(If(cs.Colorant, "")), cs.ObjectID)
            Next
            sb.Append(">> >>" & vbLf & "endobj" & vbLf)
            Return sb.ToString()
        End Function

        Friend Overrides Sub Save(ByVal outputStream As Stream, ByRef objID As Integer)
            ' Saving twice to the same stream writes nothing the second time; a different stream
            ' gets a fresh copy.
            If isObjectSaved AndAlso lastSaveObjectStream Is outputStream Then Return
            For i As Integer = 0 To m_colorants.Count - 1
                ' Each colorant is given the document only for its own Save and is reset to
                ' Nothing afterwards, so it keeps no reference to it.
                m_colorants(i).Document = m_document
                m_colorants(i).Save(outputStream, objID)
                m_colorants(i).Document = Nothing
            Next
            ' The colorant objects are already in the stream before this object's own dictionary
            ' is written.
            MyBase.Save(outputStream, objID)
            isObjectSaved = True
            lastSaveObjectStream = outputStream
            writeStringToStream(outputStream, GetDictionary())
        End Sub

        Friend Overrides Sub WriteTrailer(ByVal outputStream As Stream)
            ' Colorant entries go first, in the same order Save wrote their objects.
            For i As Integer = 0 To m_colorants.Count - 1
                m_colorants(i).WriteTrailer(outputStream)
            Next
            MyBase.WriteTrailer(outputStream)
        End Sub

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            ' Every colorant is tied to the same first page as the attributes dictionary.
            For i As Integer = 0 To m_colorants.Count - 1
                m_colorants(i).AssignObjectToFirstPage(firstPageID)
            Next
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            For i As Integer = 0 To m_colorants.Count - 1
                ' pdfObjectID is passed ByRef through each colorant call and then to the base
                ' call, so every call sees the numbering done by the calls before it.
                m_colorants(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' An object already written in this save session is skipped, even if it is reachable
            ' from several places.
            If IsSaved(doc.GetSaveSessionID()) Then Return
            For i As Integer = 0 To m_colorants.Count - 1
                m_colorants(i).SaveObject(doc, pdfStream)
            Next
            MyBase.SaveObject(doc, pdfStream)
            ' The position before and after the write gives the byte length recorded in the
            ' cross-reference list.
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, GetDictionary())
            doc.UpdateCrossRefList(ObjectID, pdfStream.Position - start)
        End Sub
    End Class

    ''' <summary>
    ''' A string object written as an indirect object in hexadecimal, such as the lookup table of
    ''' an indexed colour space: &lt;00FF00...&gt;, encrypted for its object.
    ''' </summary>
    Friend Class PDFHexStringObject
        Inherits PDFObject

        ''' <summary>
        ''' It starts as an empty array, and SetValueBytes never stores Nothing, so GetText always
        ''' has bytes to format.
        ''' </summary>
        Private m_value As Byte() = New Byte() {}
        Private m_document As PDFDocument

        Friend Function GetValueBytes() As Byte()
            Return m_value
        End Function

        Friend Sub SetValueBytes(ByVal value As Byte())
            ' Passing Nothing clears the value, and an empty value is written as "<>".
            m_value = If(value, New Byte() {})
        End Sub

        Friend Property Document() As PDFDocument
            Get
                Return m_document
            End Get
            Set(ByVal value As PDFDocument)
                m_document = value
            End Set
        End Property

        Private Function GetText(ByVal security As Security.PDFSecurityManager) As String
            ' The bytes are encrypted with this object's number and generation 0, so the object
            ' number must be assigned before GetText runs.
            Dim bytes As Byte() = Util.PDFUtil.EncryptBytes(security, CInt(ObjectID), 0, m_value)
            ' The capacity allows two hex characters per byte plus room for the object header and
            ' trailer.
            Dim sb As New StringBuilder(bytes.Length * 2 + 32)
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<", ObjectID)
            For Each b As Byte In bytes
                ' Each byte becomes exactly two uppercase hex digits: 255 gives "FF" and 10 gives
                ' "0A", so the string's length is always even.
                sb.Append(b.ToString("X2", CultureInfo.InvariantCulture))
            Next
            sb.Append(">" & vbLf & "endobj" & vbLf)
            Return sb.ToString()
        End Function

        Friend Overrides Sub Save(ByVal outputStream As Stream, ByRef objID As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is outputStream Then Return
            MyBase.Save(outputStream, objID)
            isObjectSaved = True
            lastSaveObjectStream = outputStream
            ' Without a document, Nothing is passed as the security manager.
            writeStringToStream(outputStream, GetText(If(m_document Is Nothing, Nothing, m_document.SecurityManager)))
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Return
            MyBase.SaveObject(doc, pdfStream)
            ' The bytes between start and the position after writing give the length recorded in
            ' the cross-reference list.
            Dim start As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, GetText(doc.SecurityManager))
            doc.UpdateCrossRefList(ObjectID, pdfStream.Position - start)
        End Sub
    End Class

End Namespace
