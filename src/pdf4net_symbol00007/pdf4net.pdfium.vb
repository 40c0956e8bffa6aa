' Writes a PDF media clip dictionary (/Type /MediaClip) together with each object it references:
' data sources under /D, permissions under /P, players under /PL, and two v objects under /MH and
' /BE, plus optional subtype, name and content-type entries. Each write path first writes the
' referenced objects, then calls the base class, then emits this dictionary, so referenced objects
' come before the clip in the output. The counting, first-page and ID-assignment overrides visit
' the same seven references. Because the data clip is itself a u, all of these passes recurse
' through nested clips.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00007
   Friend Class u
      Inherits PDFImportedObject
      Private _dataObject As Global.pdf4net_symbol00002.pdf4net_symbol00001
      Private _dataFile As Global.pdf4net_symbol00008.pdf4net_symbol000061
      ''' <summary>
      ''' Another u, so writing, counting, numbering and first-page assignment recurse into it
      ''' through these same overrides.
      ''' </summary>
      Private _dataClip As u
      Private _permissions As Global.pdf4net_symbol000061.pdf4net_symbol00001
      Private _players As Global.pdf4net_symbol00010.pdf4net_symbol000031
      ''' <summary>
      ''' Written under /MH and _bestEffort under /BE; each is a v, which writes its own /BU, /B and
      ''' /E entries and is saved before this dictionary.
      ''' </summary>
      Private _mustHonor As Global.pdf4net_symbol00003.v
      Private _bestEffort As Global.pdf4net_symbol00003.v
      ''' <summary>
      ''' Written under /S exactly as given, without the encoder used for the name and content type;
      ''' an empty string or Nothing omits the key.
      ''' </summary>
      Private _subtype As String = ""
      ''' <summary>
      ''' Written under /N through the encoder, like _contentType under /CT; both go through ASCII
      ''' conversion, so non-ASCII characters become '?'.
      ''' </summary>
      Private _clipName As String = ""
      Private _contentType As String = ""


      Public Sub New()
      End Sub


      Public Property Subtype() As String
         Get
            Return _subtype
         End Get
         Set(ByVal value As String)
            _subtype = value
         End Set
      End Property

      Public Property ClipName() As String
         Get
            Return _clipName
         End Get
         Set(ByVal value As String)
            _clipName = value
         End Set
      End Property

      Public Property DataObject() As Global.pdf4net_symbol00002.pdf4net_symbol00001
         Get
            Return _dataObject
         End Get
         Set(ByVal value As Global.pdf4net_symbol00002.pdf4net_symbol00001)
            _dataObject = value
         End Set
      End Property

      Public Property DataFile() As Global.pdf4net_symbol00008.pdf4net_symbol000061
         Get
            Return _dataFile
         End Get
         Set(ByVal value As Global.pdf4net_symbol00008.pdf4net_symbol000061)
            _dataFile = value
         End Set
      End Property

      Public Property DataClip() As u
         Get
            Return _dataClip
         End Get
         Set(ByVal value As u)
            _dataClip = value
         End Set
      End Property

      Public Property ContentType() As String
         Get
            Return _contentType
         End Get
         Set(ByVal value As String)
            _contentType = value
         End Set
      End Property

      Public Property Permissions() As Global.pdf4net_symbol000061.pdf4net_symbol00001
         Get
            Return _permissions
         End Get
         Set(ByVal value As Global.pdf4net_symbol000061.pdf4net_symbol00001)
            _permissions = value
         End Set
      End Property

      Public Property Players() As Global.pdf4net_symbol00010.pdf4net_symbol000031
         Get
            Return _players
         End Get
         Set(ByVal value As Global.pdf4net_symbol00010.pdf4net_symbol000031)
            _players = value
         End Set
      End Property

      Public Property MustHonor() As Global.pdf4net_symbol00003.v
         Get
            Return _mustHonor
         End Get
         Set(ByVal value As Global.pdf4net_symbol00003.v)
            _mustHonor = value
         End Set
      End Property

      Public Property BestEffort() As Global.pdf4net_symbol00003.v
         Get
            Return _bestEffort
         End Get
         Set(ByVal value As Global.pdf4net_symbol00003.v)
            _bestEffort = value
         End Set
      End Property


      ''' <summary>
      ''' Stream-and-counter write path. It returns early only if this object was already saved to
      ''' this same stream instance. Otherwise it writes the seven references in field order, giving
      ''' each this object's document during its own write and setting it back to Nothing
      ''' afterwards.
      ''' </summary>
      Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef counter As Integer)
         If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return

         If _dataObject IsNot Nothing Then
            _dataObject.pdf4net_symbol00006(document)
            _dataObject.pdf4net_symbol00003(stream, counter)
            DirectCast(_dataObject, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _dataFile IsNot Nothing Then
            _dataFile.pdf4net_symbol00006(document)
            _dataFile.pdf4net_symbol00003(stream, counter)
            DirectCast(_dataFile, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _dataClip IsNot Nothing Then
            _dataClip.pdf4net_symbol00006(document)
            _dataClip.pdf4net_symbol00003(stream, counter)
            DirectCast(_dataClip, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _permissions IsNot Nothing Then
            _permissions.pdf4net_symbol00006(document)
            _permissions.pdf4net_symbol00003(stream, counter)
            DirectCast(_permissions, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _players IsNot Nothing Then
            _players.pdf4net_symbol00006(document)
            _players.pdf4net_symbol00003(stream, counter)
            DirectCast(_players, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _mustHonor IsNot Nothing Then
            _mustHonor.pdf4net_symbol00006(document)
            _mustHonor.pdf4net_symbol00003(stream, counter)
            DirectCast(_mustHonor, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         If _bestEffort IsNot Nothing Then
            _bestEffort.pdf4net_symbol00006(document)
            _bestEffort.pdf4net_symbol00003(stream, counter)
            DirectCast(_bestEffort, PDFImportedObject).pdf4net_symbol00006(Nothing)
         End If

         ' Runs after all references are written and before objectID is read for the header.
         MyBase.pdf4net_symbol00003(stream, counter)

         Dim sb As New StringBuilder
         Dim encodedText As String = ""
         ' Example: objectID 20 starts the text with "20 0 obj", "<<" and "/Type /MediaClip"; the
         ' type entry is written whatever else is set.
         sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaClip" & vbLf, objectID)
         If _subtype <> "" Then
            sb.AppendFormat("/S {0}" & vbLf, _subtype)
         End If
         If _clipName <> "" Then
            ' Encoded with the object number and generation 0, the same pair as in the header;
            ' CInt throws OverflowException if objectID is outside the Int32 range.
            encodedText = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_clipName))
            sb.AppendFormat("/N {0}" & vbLf, encodedText)
         End If

         ' Each set data source is written as an indirect reference using the number its
         ' pdf4net_symbol00001 returns, e.g. "/D 15 0 R".
         If _dataObject IsNot Nothing Then
            sb.AppendFormat("/D {0} 0 R" & vbLf, DirectCast(_dataObject, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _dataFile IsNot Nothing Then
            sb.AppendFormat("/D {0} 0 R" & vbLf, DirectCast(_dataFile, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _dataClip IsNot Nothing Then
            sb.AppendFormat("/D {0} 0 R" & vbLf, DirectCast(_dataClip, PDFBaseObject).pdf4net_symbol00001())
         End If

         If _permissions IsNot Nothing Then
            sb.AppendFormat("/P {0} 0 R" & vbLf, DirectCast(_permissions, PDFBaseObject).pdf4net_symbol00001())
         End If
         ' Encoded like the clip name; encodedText is simply overwritten, so nothing from the name
         ' carries over.
         If _contentType <> "" Then
            encodedText = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(document.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_contentType))
            sb.AppendFormat("/CT {0}" & vbLf, encodedText)
         End If

         ' References only: the players, permissions and v objects were written above, so only
         ' their numbers are emitted here.
         If _players IsNot Nothing Then
            sb.AppendFormat("/PL {0} 0 R" & vbLf, DirectCast(_players, PDFBaseObject).pdf4net_symbol00001())
         End If

         If _mustHonor IsNot Nothing Then
            sb.AppendFormat("/MH {0} 0 R" & vbLf, DirectCast(_mustHonor, PDFBaseObject).pdf4net_symbol00001())
         End If

         If _bestEffort IsNot Nothing Then
            sb.AppendFormat("/BE {0} 0 R" & vbLf, DirectCast(_bestEffort, PDFBaseObject).pdf4net_symbol00001())
         End If

         sb.Append(">>" & vbLf & "endobj" & vbLf)
         writeStringToStream(stream, sb.ToString())
      End Sub

      ''' <summary>
      ''' Forwards the stream to each set reference in field order, then to the base class; unlike
      ''' the write path, it does not attach the document to the children.
      ''' </summary>
      Friend Overrides Sub pdf4net_symbol00004(ByVal stream As Stream)
         If _dataObject IsNot Nothing Then
            _dataObject.pdf4net_symbol00004(stream)
         End If

         If _dataFile IsNot Nothing Then
            _dataFile.pdf4net_symbol00004(stream)
         End If

         If _dataClip IsNot Nothing Then
            _dataClip.pdf4net_symbol00004(stream)
         End If

         If _permissions IsNot Nothing Then
            _permissions.pdf4net_symbol00004(stream)
         End If

         If _players IsNot Nothing Then
            _players.pdf4net_symbol00004(stream)
         End If

         If _mustHonor IsNot Nothing Then
            _mustHonor.pdf4net_symbol00004(stream)
         End If

         If _bestEffort IsNot Nothing Then
            _bestEffort.pdf4net_symbol00004(stream)
         End If
         MyBase.pdf4net_symbol00004(stream)
      End Sub

      ''' <summary>
      ''' Counts one for each set reference for which dua(sessionId) is false, plus that reference's
      ''' own recursive count. Example: a clip with only players and permissions set, neither
      ''' reported by dua and each counting 0 itself, returns 2.
      ''' </summary>
      Friend Overrides Function pdf4net_symbol00005(ByVal sessionId As Guid) As Integer
         MyBase.pdf4net_symbol00005(sessionId)

         Dim count As Integer = 0

         If _dataObject IsNot Nothing AndAlso Not _dataObject.dua(sessionId) Then
            count += 1
            count += _dataObject.pdf4net_symbol00005(sessionId)
         End If

         If _dataFile IsNot Nothing AndAlso Not _dataFile.dua(sessionId) Then
            count += 1
            count += _dataFile.pdf4net_symbol00005(sessionId)
         End If

         If _dataClip IsNot Nothing AndAlso Not _dataClip.dua(sessionId) Then
            count += 1
            count += _dataClip.pdf4net_symbol00005(sessionId)
         End If

         If _permissions IsNot Nothing AndAlso Not _permissions.dua(sessionId) Then
            count += 1
            count += _permissions.pdf4net_symbol00005(sessionId)
         End If

         If _players IsNot Nothing AndAlso Not _players.dua(sessionId) Then
            count += 1
            count += _players.pdf4net_symbol00005(sessionId)
         End If

         If _mustHonor IsNot Nothing AndAlso Not _mustHonor.dua(sessionId) Then
            count += 1
            count += _mustHonor.pdf4net_symbol00005(sessionId)
         End If

         If _bestEffort IsNot Nothing AndAlso Not _bestEffort.dua(sessionId) Then
            count += 1
            count += _bestEffort.pdf4net_symbol00005(sessionId)
         End If

         ' Set after the references are visited, whether or not any of them were counted.
         isObjectCounted = True

         Return count
      End Function

      ''' <summary>
      ''' Base first, then each set reference; this pass visits the data clip before the data file.
      ''' </summary>
      Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
         MyBase.AssignObjectToFirstPage(firstPageID)

         If _dataObject IsNot Nothing Then
            _dataObject.AssignObjectToFirstPage(firstPageID)
         End If

         If _dataClip IsNot Nothing Then
            _dataClip.AssignObjectToFirstPage(firstPageID)
         End If

         If _dataFile IsNot Nothing Then
            _dataFile.AssignObjectToFirstPage(firstPageID)
         End If

         If _permissions IsNot Nothing Then
            _permissions.AssignObjectToFirstPage(firstPageID)
         End If

         If _players IsNot Nothing Then
            _players.AssignObjectToFirstPage(firstPageID)
         End If

         If _mustHonor IsNot Nothing Then
            _mustHonor.AssignObjectToFirstPage(firstPageID)
         End If

         If _bestEffort IsNot Nothing Then
            _bestEffort.AssignObjectToFirstPage(firstPageID)
         End If
      End Sub

      ''' <summary>
      ''' The references are numbered from the shared ByRef pdfObjectID before the base call, so
      ''' they draw numbers ahead of this object; a data clip draws for its own references the same
      ''' way.
      ''' </summary>
      Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
         If _dataObject IsNot Nothing Then
            _dataObject.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _dataFile IsNot Nothing Then
            _dataFile.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _dataClip IsNot Nothing Then
            _dataClip.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _permissions IsNot Nothing Then
            _permissions.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _players IsNot Nothing Then
            _players.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _mustHonor IsNot Nothing Then
            _mustHonor.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If

         If _bestEffort IsNot Nothing Then
            _bestEffort.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
         End If
         MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
      End Sub

      ''' <summary>
      ''' Document-based save: returns when IsSaved is true for the document's current value;
      ''' otherwise it saves the seven references, then the base class, then this dictionary, and
      ''' reports its byte length to the document.
      ''' </summary>
      Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
         If IsSaved(doc.pdf4net_symbol00001()) Then
            Return
         End If

         If _dataObject IsNot Nothing Then
            _dataObject.SaveObject(doc, pdfStream)
         End If

         If _dataFile IsNot Nothing Then
            _dataFile.SaveObject(doc, pdfStream)
         End If

         If _dataClip IsNot Nothing Then
            _dataClip.SaveObject(doc, pdfStream)
         End If

         If _permissions IsNot Nothing Then
            _permissions.SaveObject(doc, pdfStream)
         End If

         If _players IsNot Nothing Then
            _players.SaveObject(doc, pdfStream)
         End If

         If _mustHonor IsNot Nothing Then
            _mustHonor.SaveObject(doc, pdfStream)
         End If

         If _bestEffort IsNot Nothing Then
            _bestEffort.SaveObject(doc, pdfStream)
         End If

         MyBase.SaveObject(doc, pdfStream)

         Dim sb As New StringBuilder
         Dim encodedText As String = ""
         ' Builds the same text as the stream path, except that it encodes with
         ' doc.SecurityManager instead of the document field.
         sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /MediaClip" & vbLf, objectID)
         If _subtype <> "" Then
            sb.AppendFormat("/S {0}" & vbLf, _subtype)
         End If
         If _clipName <> "" Then
            encodedText = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_clipName))
            sb.AppendFormat("/N {0}" & vbLf, encodedText)
         End If

         If _dataObject IsNot Nothing Then
            sb.AppendFormat("/D {0} 0 R" & vbLf, DirectCast(_dataObject, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _dataFile IsNot Nothing Then
            sb.AppendFormat("/D {0} 0 R" & vbLf, DirectCast(_dataFile, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _dataClip IsNot Nothing Then
            sb.AppendFormat("/D {0} 0 R" & vbLf, DirectCast(_dataClip, PDFBaseObject).pdf4net_symbol00001())
         End If

         If _permissions IsNot Nothing Then
            sb.AppendFormat("/P {0} 0 R" & vbLf, DirectCast(_permissions, PDFBaseObject).pdf4net_symbol00001())
         End If
         If _contentType <> "" Then
            encodedText = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, Encoding.ASCII.GetBytes(_contentType))
            sb.AppendFormat("/CT {0}" & vbLf, encodedText)
         End If

         If _players IsNot Nothing Then
            sb.AppendFormat("/PL {0} 0 R" & vbLf, DirectCast(_players, PDFBaseObject).pdf4net_symbol00001())
         End If

         If _mustHonor IsNot Nothing Then
            sb.AppendFormat("/MH {0} 0 R" & vbLf, DirectCast(_mustHonor, PDFBaseObject).pdf4net_symbol00001())
         End If

         If _bestEffort IsNot Nothing Then
            sb.AppendFormat("/BE {0} 0 R" & vbLf, DirectCast(_bestEffort, PDFBaseObject).pdf4net_symbol00001())
         End If

         sb.Append(">>" & vbLf & "endobj" & vbLf)

         ' Positions taken around the write give this object's size; e.g. 2048 before and 2190
         ' after reports 142 for objectID.
         Dim beginOffset = pdfStream.Position
         WriteObjectToStream(pdfStream, sb)
         Dim lastOffset = pdfStream.Position

         doc.pdf4net_symbol00001(objectID, lastOffset - beginOffset)
      End Sub
   End Class
End Namespace
