' Writes one PDF dictionary object with an optional base URL under /BU and optional references to
' two other objects under /B and /E. Both write paths follow the same order: return if the object
' is already saved, write the referenced objects, call the base class, then emit this dictionary,
' so referenced objects come before this one in the output. The counting, first-page and
' ID-assignment overrides walk the same two references, so every pass over the object graph
' reaches them.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00003
   Friend Class v
      Inherits PDFImportedObject

      ''' <summary>
      ''' Written as an indirect reference under /B; Nothing leaves the key out and skips this
      ''' reference in every traversal below.
      ''' </summary>
      Private _beginOffset As pdf4net_symbol000051
      Private _endOffset As pdf4net_symbol000051
      ''' <summary>
      ''' Starts as an empty string so an unset URL omits /BU; VB string comparison treats Nothing
      ''' as equal to "", so assigning Nothing also omits it.
      ''' </summary>
      Private _baseUrl As String = ""

      Public Sub New()
      End Sub

      Public Property BaseUrl() As String
         Get
            Return _baseUrl
         End Get
         Set(ByVal value As String)
            _baseUrl = value
         End Set
      End Property
      Public Property BeginOffset() As pdf4net_symbol000051
         Get
            Return _beginOffset
         End Get
         Set(ByVal value As pdf4net_symbol000051)
            _beginOffset = value
         End Set
      End Property
      Public Property EndOffset() As pdf4net_symbol000051
         Get
            Return _endOffset
         End Get
         Set(ByVal value As pdf4net_symbol000051)
            _endOffset = value
         End Set
      End Property
      ''' <summary>
      ''' Returns early only if this object was already saved to this same stream instance; a
      ''' different stream gets it written again.
      ''' </summary>
      Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef counter As Integer)
         If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return

         ' The child is given this object's document only for its own write and is set back to
         ' Nothing afterwards through the base type's overload.
         If _beginOffset IsNot Nothing Then
            _beginOffset.pdf4net_symbol00006(document)
            _beginOffset.pdf4net_symbol00003(stream, counter)
            DirectCast(_beginOffset, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _endOffset IsNot Nothing Then
            _endOffset.pdf4net_symbol00006(document)
            _endOffset.pdf4net_symbol00003(stream, counter)
            DirectCast(_endOffset, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         ' The base call runs after both children and before objectID is read to build the header.
         MyBase.pdf4net_symbol00003(stream, counter)

         Dim sb As New StringBuilder
         ' Example: objectID 12 starts the text with "12 0 obj" and "<<"; the 0 is the generation
         ' number, the same 0 passed to the encoder below.
         sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
         If _baseUrl <> "" Then
            ' ASCII conversion turns any non-ASCII character into '?'; CInt throws
            ' OverflowException if objectID is outside the Int32 range.
            Dim encryptedBaseUrl As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_baseUrl))
            sb.AppendFormat("/BU {0}" & vbLf, encryptedBaseUrl)
         End If

         If _beginOffset IsNot Nothing Then
            ' The child is referenced by the number its pdf4net_symbol00001 returns, e.g. "/B 7 0
            ' R".
            sb.AppendFormat("/B {0} 0 R" & vbLf, DirectCast(_beginOffset, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _endOffset IsNot Nothing Then
            sb.AppendFormat("/E {0} 0 R" & vbLf, DirectCast(_endOffset, PDFBaseObject).pdf4net_symbol00001())
         End If
         sb.Append(">>" & vbLf & "endobj" & vbLf)
         writeStringToStream(stream, sb.ToString())
      End Sub
      Friend Overrides Sub pdf4net_symbol00004(ByVal stream As Stream)
         If _beginOffset IsNot Nothing Then
            _beginOffset.pdf4net_symbol00004(stream)
         End If

         If _endOffset IsNot Nothing Then
            _endOffset.pdf4net_symbol00004(stream)
         End If
         MyBase.pdf4net_symbol00004(stream)
      End Sub
      ''' <summary>
      ''' Counts one for each set child for which dua(sessionId) is false, plus that child's own
      ''' recursive count. Example: a begin object whose count is 0 and no end object gives 1.
      ''' </summary>
      Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
         MyBase.pdf4net_symbol00005(sessionId)

         Dim count As Integer = 0

         If _beginOffset IsNot Nothing AndAlso Not _beginOffset.dua(sessionId) Then
            count += 1
            count += _beginOffset.pdf4net_symbol00005(sessionId)
         End If

         If _endOffset IsNot Nothing AndAlso Not _endOffset.dua(sessionId) Then
            count += 1
            count += _endOffset.pdf4net_symbol00005(sessionId)
         End If

         isObjectCounted = True

         Return count
      End Function
      ''' <summary>
      ''' Unlike the ID and save paths, this object is handled before its children.
      ''' </summary>
      Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
         MyBase.AssignObjectToFirstPage(firstPageID)

         If _beginOffset IsNot Nothing Then
            _beginOffset.AssignObjectToFirstPage(firstPageID)
         End If

         If _endOffset IsNot Nothing Then
            _endOffset.AssignObjectToFirstPage(firstPageID)
         End If

      End Sub
      ''' <summary>
      ''' pdfObjectID is shared ByRef, so both children take their numbers from it before the base
      ''' call numbers this object.
      ''' </summary>
      Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
         If _beginOffset IsNot Nothing Then
            _beginOffset.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _endOffset IsNot Nothing Then
            _endOffset.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      End Sub
      ''' <summary>
      ''' Document-based save: returns when IsSaved is true for the document's current value;
      ''' otherwise it writes the children, then the dictionary, and reports the byte length to the
      ''' document.
      ''' </summary>
      Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
         If IsSaved(doc.pdf4net_symbol00001()) Then
            Return
         End If

         If _beginOffset IsNot Nothing Then
            _beginOffset.SaveObject(doc, pdfStream)
         End If

         If _endOffset IsNot Nothing Then
            _endOffset.SaveObject(doc, pdfStream)
         End If

         MyBase.SaveObject(doc, pdfStream)

         Dim sb As New StringBuilder
         sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
         If _baseUrl <> "" Then
            Dim encryptedBaseUrl As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_baseUrl))
            sb.AppendFormat("/BU {0}" & vbLf, encryptedBaseUrl)
         End If

         If _beginOffset IsNot Nothing Then
            sb.AppendFormat("/B {0} 0 R" & vbLf, DirectCast(_beginOffset, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _endOffset IsNot Nothing Then
            sb.AppendFormat("/E {0} 0 R" & vbLf, DirectCast(_endOffset, PDFBaseObject).pdf4net_symbol00001())
         End If
         sb.Append(">>" & vbLf & "endobj" & vbLf)
         ' Positions taken around the write give this object's size; e.g. 1000 before and 1086
         ' after reports 86 for objectID.
         Dim beginOffset = pdfStream.Position
         WriteObjectToStream(pdfStream, sb)
         Dim lastOffset = pdfStream.Position

         doc.pdf4net_symbol00001(objectID, lastOffset - beginOffset)
      End Sub
   End Class
End Namespace
