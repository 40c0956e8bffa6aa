' Holds a separation entry taken from an imported PDF: a list of page indexes, a device colorant
' and an optional colorant color space object, and writes them out as a PDF dictionary object.
' There are two write paths. pdf4net_symbol00003 writes to a plain stream. SaveObject looks up the
' page indexes in the saving document and records the written length in that document's
' cross-reference list. In AssignObjectID and in both write paths, the ColorantsFunctionsArray
' child is handled before this object, so it already has its object number and is already written
' when /ColorSpace refers to it.
Namespace GARSALIX.Components.PDF4NET.PDFFile
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFSeparationInfo
    Inherits PDFImportedObject

    ''' <summary>
    ''' Zero-based indexes into the saving document's Pages collection, checked against Pages.Count
    ''' in SaveObject. When this is Nothing, SaveObject writes no /Pages entry at all.
    ''' </summary>
    Private m_pages() As Integer
    ''' <summary>
    ''' Holds either a name with a leading slash, which the write paths copy as is, or plain text,
    ''' which they pass through dwd before writing. Both write paths and the DeviceColorant getter
    ''' read Chars(0), so an empty value raises IndexOutOfRangeException there.
    ''' </summary>
    Private m_deviceColorant As String = ""

    Friend Sub New(ByVal pages() As Integer, ByVal deviceColorant As String)
        Me.m_pages = pages
        Me.m_deviceColorant = deviceColorant
    End Sub

    Public ReadOnly Property Pages() As Integer()
        Get
            Return m_pages
        End Get
    End Property

    Public ReadOnly Property DeviceColorant() As String
        Get
            ' Strips one leading slash, so "/Cyan" returns "Cyan" while "Cyan" comes back
            ' unchanged.
            If m_deviceColorant.Chars(0) = "/"c Then
                Return m_deviceColorant.Substring(1)
            End If
            Return m_deviceColorant
        End Get
    End Property
    Private m_separationID As String = ""
    Public Property SeparationID() As String
        Get
            Return m_separationID
        End Get
        Set(ByVal value As String)
            m_separationID = value
        End Set
    End Property

    ''' <summary>
    ''' Optional child object. Numbering, first-page assignment and both write paths forward to it.
    ''' Its ObjectNumber becomes the /ColorSpace reference in the written dictionary.
    ''' </summary>
    Friend Property ColorantsFunctionsArray() As pdf4net_symbol000031.pdf4net_symbol00010
    Private m_colorSpace As Graphics.ColorSpaces.PDFColorSpace
    Public ReadOnly Property ColorSpace() As Graphics.ColorSpaces.PDFColorSpace
        Get
            Return m_colorSpace
        End Get
    End Property

    ''' <summary>
    ''' Friend setter, so outside callers see ColorSpace as read-only. Neither write path reads
    ''' m_colorSpace; they emit ColorantsFunctionsArray instead.
    ''' </summary>
    Friend Sub SetColorSpace(ByVal value As Graphics.ColorSpaces.PDFColorSpace)
        m_colorSpace = value
    End Sub

    Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef nextObjectID As Integer)
        ' Skips a repeat write of this object to the same stream. A different stream gets a fresh
        ' copy.
        If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is stream Then Return
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            ' The child borrows this object's document only for its own write and is cleared again
            ' right after it.
            Me.ColorantsFunctionsArray.SourceDocument = document
            Me.ColorantsFunctionsArray.pdf4net_symbol00003(stream, nextObjectID)
            Me.ColorantsFunctionsArray.SourceDocument = Nothing
        End If
        MyBase.pdf4net_symbol00003(stream, nextObjectID)
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" + ControlChars.Lf + "<<" + ControlChars.Lf, objectID)
        sb.AppendFormat("/Pages [00000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000]" + ControlChars.Lf)
        ' Text without a leading slash is turned into bytes with ASCII encoding, so characters
        ' outside ASCII become question marks. The dwd result, keyed by this object's number and
        ' generation 0, is then written in place of the raw text.
        If Me.m_deviceColorant.Chars(0) <> "/"c Then
            Dim encoded As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(Me.m_deviceColorant))
            sb.AppendFormat("/DeviceColorant {0}" + ControlChars.Lf, encoded)
        Else
            sb.AppendFormat("/DeviceColorant {0}" + ControlChars.Lf, Me.m_deviceColorant)
        End If
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            sb.AppendFormat("/ColorSpace {0} 0 R" + ControlChars.Lf, Me.ColorantsFunctionsArray.ObjectNumber)
        End If
        sb.Append(">>" + ControlChars.Lf + "endobj" + ControlChars.Lf)
        writeStringToStream(stream, sb.ToString())
    End Sub

    Friend Overrides Sub pdf4net_symbol00004(ByVal stream As System.IO.Stream)
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            Me.ColorantsFunctionsArray.pdf4net_symbol00004(stream)
        End If
        MyBase.pdf4net_symbol00004(stream)
    End Sub

    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            Me.ColorantsFunctionsArray.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            Me.ColorantsFunctionsArray.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        ' IsSaved is keyed by the current save session ID, so repeated calls within one session
        ' write the object only once.
        If Me.IsSaved(doc.GetSaveSessionID()) Then Return
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            Me.ColorantsFunctionsArray.SaveObject(doc, pdfStream)
        End If
        MyBase.SaveObject(doc, pdfStream)
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" + ControlChars.Lf + "<<" + ControlChars.Lf, objectID)
        Dim i As Integer = 0
        If Not Me.m_pages Is Nothing Then
            sb.Append("/Pages [")
            For i = 0 To Me.m_pages.Length - 1
                ' Indexes at or beyond the page count are skipped without error. For example, with
                ' three pages and m_pages {0, 5}, only the reference for page 0 is written.
                If Me.m_pages(i) < doc.Pages.Count Then
                    ' Each kept index becomes an "N 0 R" reference built from that page's
                    ' ObjectNumber as it stands when this line runs.
                    sb.AppendFormat("{0} 0 R ", CType(doc.Pages(Me.m_pages(i)), PDFBaseObject).ObjectNumber)
                End If
            Next i
            sb.Append("]" + ControlChars.Lf)
        End If
        If Me.m_deviceColorant.Chars(0) <> "/"c Then
            Dim encoded As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(Me.m_deviceColorant))
            sb.AppendFormat("/DeviceColorant {0}" + ControlChars.Lf, encoded)
        Else
            sb.AppendFormat("/DeviceColorant {0}" + ControlChars.Lf, Me.m_deviceColorant)
        End If
        If Not Me.ColorantsFunctionsArray Is Nothing Then
            sb.AppendFormat("/ColorSpace {0} 0 R" + ControlChars.Lf, Me.ColorantsFunctionsArray.ObjectNumber)
        End If
        sb.Append(">>" + ControlChars.Lf + "endobj" + ControlChars.Lf)

        ' The start and end positions bracket everything written for this object, so
        ' UpdateCrossRefList receives its exact byte length.
        Dim startPos As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        Dim endPos As Long = pdfStream.Position
        doc.UpdateCrossRefList(Me.objectID, endPos - startPos)
    End Sub
End Class
End Namespace
