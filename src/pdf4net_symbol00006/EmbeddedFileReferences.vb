' Holds up to four embedded file streams, one per platform slot, and writes a dictionary pointing
' at them by object number under /F, /DOS, /Mac and /Unix. Each save-related override forwards to
' the non-null children, so they are numbered, counted, assigned and written together with this
' object. In both writers the children are written before the dictionary that references them.
' pdf4net_symbol00003 targets a raw stream, while SaveObject serves a PDFDocument save session and
' also records the cross-reference entry.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00006
Friend Class EmbeddedFileReferences
Inherits PDFImportedObject

    ''' <summary>
    ''' Any slot may be Nothing; an empty slot is skipped in every override and leaves its key out
    ''' of the dictionary.
    ''' </summary>
    Private m_windows As pdf4net_symbol000051.EmbeddedFileStream
    Private m_dos As pdf4net_symbol000051.EmbeddedFileStream
    Private m_mac As pdf4net_symbol000051.EmbeddedFileStream
    Private m_unix As pdf4net_symbol000051.EmbeddedFileStream

    Public Property Windows As pdf4net_symbol000051.EmbeddedFileStream
        Get
            Return m_windows
        End Get
        Set(ByVal value As pdf4net_symbol000051.EmbeddedFileStream)
            m_windows = value
        End Set
    End Property

    Public Property Dos As pdf4net_symbol000051.EmbeddedFileStream
        Get
            Return m_dos
        End Get
        Set(ByVal value As pdf4net_symbol000051.EmbeddedFileStream)
            m_dos = value
        End Set
    End Property

    Public Property Mac As pdf4net_symbol000051.EmbeddedFileStream
        Get
            Return m_mac
        End Get
        Set(ByVal value As pdf4net_symbol000051.EmbeddedFileStream)
            m_mac = value
        End Set
    End Property

    Public Property Unix As pdf4net_symbol000051.EmbeddedFileStream
        Get
            Return m_unix
        End Get
        Set(ByVal value As pdf4net_symbol000051.EmbeddedFileStream)
            m_unix = value
        End Set
    End Property

    Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectCount As Integer)
        ' Skips the whole tree when this object was already written to the same stream.
        If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return
        If Me.m_windows IsNot Nothing Then
            ' Each child gets this object's document as SourceDocument only while it writes, then
            ' it is cleared, so the child is not left tied to it afterwards.
            m_windows.SourceDocument = document
            m_windows.pdf4net_symbol00003(stream, objectCount)
            DirectCast(m_windows, PDFImportedObject).SourceDocument = Nothing
        End If
        If Me.m_dos IsNot Nothing Then
            m_dos.SourceDocument = document
            m_dos.pdf4net_symbol00003(stream, objectCount)
            DirectCast(m_dos, PDFImportedObject).SourceDocument = Nothing
        End If
        If Me.m_mac IsNot Nothing Then
            m_mac.SourceDocument = document
            m_mac.pdf4net_symbol00003(stream, objectCount)
            DirectCast(m_mac, PDFImportedObject).SourceDocument = Nothing
        End If
        If Me.m_unix IsNot Nothing Then
            m_unix.SourceDocument = document
            m_unix.pdf4net_symbol00003(stream, objectCount)
            DirectCast(m_unix, PDFImportedObject).SourceDocument = Nothing
        End If

        MyBase.pdf4net_symbol00003(stream, objectCount)

        Dim sb As New StringBuilder
        sb.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10), Me.objectID)
        ' Object numbers are read from the children, so each child needs its number set
        ' beforehand; every reference uses generation 0.
        If Me.m_windows IsNot Nothing Then
            sb.AppendFormat("/F {0} 0 R" & ChrW(10), DirectCast(m_windows, PDFBaseObject).ObjectNumber)
        End If
        If Me.m_dos IsNot Nothing Then
            sb.AppendFormat("/DOS {0} 0 R" & ChrW(10), DirectCast(m_dos, PDFBaseObject).ObjectNumber)
        End If
        If Me.m_mac IsNot Nothing Then
            sb.AppendFormat("/Mac {0} 0 R" & ChrW(10), DirectCast(m_mac, PDFBaseObject).ObjectNumber)
        End If
        If Me.m_unix IsNot Nothing Then
            sb.AppendFormat("/Unix {0} 0 R" & ChrW(10), DirectCast(m_unix, PDFBaseObject).ObjectNumber)
        End If

        sb.Append(">>" & ChrW(10) & "endobj" & ChrW(10))
        writeStringToStream(stream, sb.ToString)
    End Sub


    ''' <summary>
    ''' Forwards to the children before the base call.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00004(ByVal stream As System.IO.Stream)
        If m_windows IsNot Nothing Then Me.m_windows.pdf4net_symbol00004(stream)
        If m_dos IsNot Nothing Then Me.m_dos.pdf4net_symbol00004(stream)
        If m_mac IsNot Nothing Then Me.m_mac.pdf4net_symbol00004(stream)
        If m_unix IsNot Nothing Then Me.m_unix.pdf4net_symbol00004(stream)
        MyBase.pdf4net_symbol00004(stream)
    End Sub

    ''' <summary>
    ''' Counts children not yet saved in this session, each as 1 plus its own count; the base result
    ''' is not added. Example: Windows and Mac set and unsaved, each returning 0, with Dos already
    ''' saved, gives 2.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal sessionID As System.Guid) As Integer
        MyBase.pdf4net_symbol00005(sessionID)
        Dim c As Integer = 0
        If m_windows IsNot Nothing AndAlso Not m_windows.isObjectSavedToStream(sessionID) Then
            c += 1
            c += m_windows.pdf4net_symbol00005(sessionID)
        End If
        If m_dos IsNot Nothing AndAlso Not m_dos.isObjectSavedToStream(sessionID) Then
            c += 1
            c += m_dos.pdf4net_symbol00005(sessionID)
        End If
        If m_mac IsNot Nothing AndAlso Not m_mac.isObjectSavedToStream(sessionID) Then
            c += 1
            c += m_mac.pdf4net_symbol00005(sessionID)
        End If
        If m_unix IsNot Nothing AndAlso Not m_unix.isObjectSavedToStream(sessionID) Then
            c += 1
            c += m_unix.pdf4net_symbol00005(sessionID)
        End If
        ' Marks this object as counted once its children have been tallied.
        isObjectCounted = True
        Return c
    End Function

    ''' <summary>
    ''' Forwards the first-page ID to each child after the base call, the reverse of the order used
    ''' in AssignObjectID.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)
        If m_windows IsNot Nothing Then Me.m_windows.AssignObjectToFirstPage(firstPageID)
        If m_dos IsNot Nothing Then Me.m_dos.AssignObjectToFirstPage(firstPageID)
        If m_mac IsNot Nothing Then Me.m_mac.AssignObjectToFirstPage(firstPageID)
        If m_unix IsNot Nothing Then Me.m_unix.AssignObjectToFirstPage(firstPageID)
    End Sub

    ''' <summary>
    ''' Children take IDs first from the shared ByRef counter, and the base call then receives the
    ''' counter as the children left it.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If m_windows IsNot Nothing Then Me.m_windows.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If m_dos IsNot Nothing Then Me.m_dos.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If m_mac IsNot Nothing Then Me.m_mac.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        If m_unix IsNot Nothing Then Me.m_unix.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
        ' Runs once per save session; the child SaveObject calls come before the dictionary so the
        ' referenced streams reach the output first, and each child keeps its own session check.
        If Me.IsSaved(doc.GetSaveSessionID()) Then Return
        If Me.m_windows IsNot Nothing Then Me.m_windows.SaveObject(doc, pdfStream)
        If Me.m_dos IsNot Nothing Then Me.m_dos.SaveObject(doc, pdfStream)
        If Me.m_mac IsNot Nothing Then Me.m_mac.SaveObject(doc, pdfStream)
        If Me.m_unix IsNot Nothing Then Me.m_unix.SaveObject(doc, pdfStream)
        MyBase.SaveObject(doc, pdfStream)
        Dim sb As New StringBuilder
        sb.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10), Me.objectID)
        If Me.m_windows IsNot Nothing Then
            sb.AppendFormat("/F {0} 0 R" & ChrW(10), DirectCast(m_windows, PDFBaseObject).ObjectNumber)
        End If
        If Me.m_dos IsNot Nothing Then
            sb.AppendFormat("/DOS {0} 0 R" & ChrW(10), DirectCast(m_dos, PDFBaseObject).ObjectNumber)
        End If
        If Me.m_mac IsNot Nothing Then
            sb.AppendFormat("/Mac {0} 0 R" & ChrW(10), DirectCast(m_mac, PDFBaseObject).ObjectNumber)
        End If
        If Me.m_unix IsNot Nothing Then
            sb.AppendFormat("/Unix {0} 0 R" & ChrW(10), DirectCast(m_unix, PDFBaseObject).ObjectNumber)
        End If
        sb.Append(">>" & ChrW(10) & "endobj" & ChrW(10))
		' Only the dictionary's own bytes are measured, since each child recorded its size in its
		' own SaveObject call.
		Dim startPos As Long = pdfStream.Position
		Me.WriteObjectToStream(pdfStream, sb)
		Dim endPos As Long = pdfStream.Position
		doc.UpdateCrossRefList(Me.objectID, endPos - startPos)
	End Sub

End Class
End Namespace
