' Builds the PDF objects for document-level JavaScript and for XMP metadata. PDFJavaScriptBlock
' pairs a name with script text and writes it as a JavaScript action dictionary whose /JS entry
' points to a separate content stream holding the script as UTF-16BE with a byte order mark.
' PDFJavaScriptCollection names unnamed blocks, sorts them by ordinal name, writes them, and then
' writes a /Names array object that references each one. Two save paths exist side by side: one
' driven by a running object counter with a separate cross-reference pass, and one where
' AssignObjectID numbers every object before SaveObject writes it. PDFMetadataSchemas writes an
' XMP packet from the document information and each custom PDFMetadataSchema, then patches the
' packet's byte count in place.
Option Strict On

Imports System.IO
Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET

#Region "Datatype declaration"

	''' <summary>
	''' Represents a javascript block in a PDF document.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDFJavaScriptBlock
		Inherits PDFObject
		Implements IComparable

		''' <summary>
		''' Creates a new <b>PDFJavaScriptBlock</b>.
		''' </summary>
		Public Sub New()
			' Every block owns one raw content stream object. AssignObjectID numbers it and
			' SaveObject fills it with the encoded script, so the action dictionary can reference
			' it through /JS.
			objString = New Global.pdf4net_symbol00003.RawContentStreamObject()
		End Sub

		''' <summary>
		''' Creates a new <b>PDFJavaScriptBlock</b> for the specified javascript code.
		''' </summary>
		''' <param name="javaScript">The javascript code.</param>
		Public Sub New(ByVal javaScript As String)
			' The empty name is kept as given; when the owning collection saves, any name for
			' which dwn returns True is replaced with a random one.
			Me.New("", javaScript)
		End Sub

		''' <summary>
		''' Creates a new <b>PDFJavaScriptBlock</b> for the specified javascript code 
		''' and identified by the given name.
		''' </summary>
		''' <param name="name">The javascript name.</param>
		''' <param name="javaScript">The javascript code.</param>
		Public Sub New(ByVal name As String, ByVal javaScript As String)
			' Chaining to the parameterless constructor ensures objString exists before the name
			' and script are stored.
			Me.New()
			_name = name
			_script = javaScript
		End Sub


		''' <summary>
		''' Gets or set the javascript block identifier.
		''' </summary>
		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
			End Set
		End Property
		Private _name As String = ""

		''' <summary>
		''' Gets or set the javascript block code.
		''' </summary>
		Public Property Script() As String
			Get
				Return _script
			End Get
			Set(ByVal value As String)
				_script = value
			End Set
		End Property
		Protected _script As String = ""


		''' <summary>
		''' Set by PDFJavaScriptCollection.WriteObject only while this block writes, and cleared
		''' right after. WriteText calls SaveStream on it, so it must be set before the
		''' counter-based write path runs.
		''' </summary>
		Private doc As PDFDocument
		Friend WriteOnly Property ParentDocument() As PDFDocument
			Set(ByVal value As PDFDocument)
				doc = value
			End Set
		End Property

		#Region " Internal Methods "

		''' <summary>
		''' Counter-based path. WriteText writes the script stream first, capturing its object
		''' number and offset and advancing the counter. The base class then handles this object's
		''' own bookkeeping, and the action dictionary is emitted referencing the already written
		''' stream.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef pdfObjCnt As Integer)

			WriteText(stream, pdfObjCnt)

			MyBase.pdf4net_symbol00003(stream, pdfObjCnt)

			Dim resultBuilder As New StringBuilder
			' Example: with objectID 12 and javaScriptReference 11, this produces "12 0 obj",
			' "<<", "/S /JavaScript", "/JS 11 0 R", ">>", "endobj", each line ended by a line
			' feed.
			resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/S /JavaScript" & vbLf & _
				"/JS {1} 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf, objectID, javaScriptReference)
	
			writeStringToStream(stream, resultBuilder.ToString())
		End Sub

		''' <summary>
		''' Writes the cross reference entry of the pdf object to a stream.
		''' </summary>
		''' <param name="stream">The <c>Stream</c> where to write the entry.</param>
		Friend Overrides Sub pdf4net_symbol00004(ByVal stream As Stream)
			' write this object byte offset into the cross reference table
			Dim objOffset As String = objectBytesOffset.ToString("0000000000", CultureInfo.InvariantCulture) & " 00000 n " & vbLf
			' The offset is the one WriteText captured before writing the script stream, so this
			' first entry belongs to the script stream, and the base call appends the block's own
			' entry. Offsets are padded to ten digits with generation 00000 and flag n; for
			' example, 1234 becomes "0000001234 00000 n".
			writeStringToStream(stream, objOffset)

			MyBase.pdf4net_symbol00004(stream)
		End Sub
		Private objectBytesOffset As Integer

		Private javaScriptReference As Integer
		''' <summary>
		''' Takes the current counter as the script stream's object number and the current stream
		''' position as its offset. It then writes the script through the document's SaveStream and
		''' advances the counter by one for that stream. The script is encoded as UTF-16 big-endian
		''' prefixed with U+FEFF, the byte order mark that marks PDF text as Unicode.
		''' </summary>
		Friend Sub WriteText(ByVal stream As Stream, ByRef pdfObjCnt As Integer)

			javaScriptReference = pdfObjCnt
			objectBytesOffset = CInt(stream.Position)
			Dim scriptStream As New MemoryStream(Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & _script))
			doc.SaveStream(scriptStream, stream, pdfObjCnt)
			pdfObjCnt += 1
		End Sub

		#Region "IComparable Members"
		''' <summary>
		''' Ordinal comparison orders names by UTF-16 code unit, so "Zeta" sorts before "alpha".
		''' ArrayList.Sort in the collection relies on this to emit the name keys in sorted order.
		''' Passing anything other than a PDFJavaScriptBlock makes the CType throw
		''' InvalidCastException.
		''' </summary>
		Public Function CompareTo(ByVal obj As Object) As Integer _
		Implements IComparable.CompareTo
			Dim javaScriptBlock As PDFJavaScriptBlock = CType(obj, PDFJavaScriptBlock)
			Return CultureInfo.InvariantCulture.CompareInfo.Compare(Me.Name, javaScriptBlock.Name, CompareOptions.Ordinal)
		End Function 'CompareTo
		#End Region

		#End Region

		#Region " PDFBaseObject overrides "

		Private objString As Global.pdf4net_symbol00003.RawContentStreamObject
		''' <summary>
		''' The content stream takes its number from pdfObjectID before the base class numbers the
		''' block itself.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			objString.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			' Keying IsSaved on the document's save session means the block is written at most
			' once per save.
			If Not IsSaved(doc.GetSaveSessionID()) Then
				' The content is rebuilt from _script on every save, so changes to Script made
				' after an earlier save are picked up.
				objString.Content = Encoding.BigEndianUnicode.GetBytes(String.Concat(ChrW(&HFEFF), _script))
				objString.SaveObject(doc, pdfStream)

				MyBase.SaveObject(doc, pdfStream)

				Dim resultBuilder As New StringBuilder
				resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/S /JavaScript" & vbLf & _
					"/JS {1} 0 R" & vbLf & ">>" & vbLf & "endobj" & vbLf, objectID, DirectCast(objString, PDFBaseObject).ObjectNumber)

				' Only the dictionary's own bytes are measured here, because the content stream
				' reported itself through its own SaveObject. UpdateCrossRefList receives the
				' object number and this byte length.
				Dim saveStartOffset As Long = pdfStream.Position
				WriteObjectToStream(pdfStream, resultBuilder)
				Dim saveEndOffset As Long = pdfStream.Position

				doc.UpdateCrossRefList(objectID, saveEndOffset - saveStartOffset)
			End If
		End Sub

		#End Region

	End Class


	''' <summary>
	''' Represents a collection of javascript blocks in the context of a PDF document.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public NotInheritable Class PDFJavaScriptCollection
		Inherits PDFObject
		Implements System.Collections.IEnumerator, _
		System.Collections.IEnumerable

		#Region " Collection - IEnumerable "

		''' <summary>
		''' Returns the number of javascript blocks in the collection.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return javaScripts.Count
			End Get
		End Property

		''' <summary>
		''' The collection is its own enumerator: GetEnumerator resets and returns Me. Two loops
		''' over the same collection at the same time therefore share currentIndex.
		''' </summary>
		Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
			Get
				Return Me.javaScripts(currentIndex)
			End Get
		End Property

		''' <summary>
		''' Returns the javascript with the given identifier.
		''' </summary>
		''' <param name="name">The identifier of the needed javscript.</param>
		''' <returns>The javasript code.</returns>
		Public Default ReadOnly Property Item(ByVal name As String) As String
			Get
				' Linear search by exact Name. When names repeat, the first match wins; when
				' nothing matches, the result is Nothing.
				Dim script As String = Nothing
				Dim javaScriptBlock As PDFJavaScriptBlock = Nothing
				Dim i As Integer
				For i = 0 To Me.javaScripts.Count - 1
					If (CType(Me.javaScripts(i), PDFJavaScriptBlock).Name = name) Then
						javaScriptBlock = CType(Me.javaScripts(i), PDFJavaScriptBlock)
						Exit For
					End If
				Next
				If Not javaScriptBlock Is Nothing Then
					script = javaScriptBlock.Script
				End If
				Return script
			End Get
		End Property

		''' <summary>
		''' Returns the javascript block which has the given index in the collection.
		''' </summary>
		''' <param name="index">The index of the needed javascript.</param>
		''' <returns>The javascript block.</returns>
		Public Default ReadOnly Property Item(ByVal index As Integer) As PDFJavaScriptBlock
			Get
				If index < 0 OrElse index >= Me.javaScripts.Count Then
					Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
				End If
				Return CType(Me.javaScripts(index), PDFJavaScriptBlock)
			End Get
		End Property

		Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
			' Running past the last element resets the index to -1 before returning False, so the
			' collection can be enumerated again without an explicit Reset.
			Me.currentIndex += 1
			If Me.currentIndex >= javaScripts.Count Then
				Me.Reset()
				Return False
			End If
			Return True
		End Function

		Public Sub Reset() Implements System.Collections.IEnumerator.Reset
			Me.currentIndex = -1
		End Sub

		Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Me.Reset()
			Return Me
		End Function

		#End Region

		''' <summary>
		''' Blocks added this way start with an empty Name and only get one at save time, through
		''' the dwn check.
		''' </summary>
		Public Sub Add(ByVal javaScript As String)
			Dim javaScriptBlock As New PDFJavaScriptBlock
			javaScriptBlock.Script = javaScript
			javaScripts.Add(javaScriptBlock)
		End Sub

		Public Sub Add(ByVal javaScript As PDFJavaScriptBlock)
			javaScripts.Add(javaScript)
		End Sub

		''' <summary>
		''' Removes only the first block whose Name matches; later blocks with the same name stay.
		''' </summary>
		Public Sub Remove(ByVal name As String)
			Dim i As Integer
			For i = 0 To Me.javaScripts.Count - 1
				If (CType(Me.javaScripts(i), PDFJavaScriptBlock).Name = name) Then
					Me.javaScripts.RemoveAt(i)
					Exit For
				End If
			Next
		End Sub

		Public Sub Remove(ByVal javaScript As PDFJavaScriptBlock)
			Me.javaScripts.Remove(javaScript)
		End Sub

		Public Sub Clear()
			Me.javaScripts.Clear()
		End Sub

		''' <summary>
		''' Created only inside the assembly with its owning document. That document's
		''' SecurityManager is used when the names are written.
		''' </summary>
		Friend Sub New(ByVal document As PDFDocument)
			doc = document
		End Sub
		Private doc As PDFDocument

		#Region " Internal Properties "
		Friend Property ParentDocument() As PDFDocument
			Get
				Return doc
			End Get
			Set(ByVal value As PDFDocument)
				doc = value
			End Set
		End Property
		#End Region

		#Region " PDFBaseObject overrides methods "

		''' <summary>
		''' Counter-based path. Blocks are named and sorted first, then each is written (script
		''' stream plus action dictionary, advancing pdfObjCnt). Only after that is the /Names array
		''' object written, so every reference in it points at an object already written. The guard
		''' skips all of this when the collection was already written to this same stream.
		''' </summary>
		Friend Sub WriteObject(ByVal stream As Stream, ByRef pdfObjCnt As Integer)

			If Not isObjectSaved OrElse Not lastSaveObjectStream Is stream Then

				Dim i As Integer
				Dim script As PDFJavaScriptBlock

				Dim random As New Random()
				For i = 0 To javaScripts.Count - 1
					script = CType(javaScripts(i), PDFJavaScriptBlock)

					' A replacement name is a value from 0 to just under 1000, formatted with four
					' integer digits and six decimals; for example, 42.5 becomes "0042.500000".
					' The fixed width makes these names sort ordinally in numeric order.
					If Global.pdf4net_symbol00001.pdf4net_symbol00009.dwn(script.Name) Then
						' if no name exists assign a random one
						script.Name = (1000 * random.NextDouble()).ToString("0000.000000", CultureInfo.InvariantCulture)
					End If
				Next

				' sort the javascripts by name
				javaScripts.Sort()

				' Blocks are fetched through Me(j) after the sort, so they are written in key
				' order. ParentDocument is set only for the duration of each block's write.
				Dim j As Integer
				For j = 0 To javaScripts.Count - 1
					' writes the javascripts to the output
					script = Me(j)
					script.ParentDocument = Me.doc
					script.pdf4net_symbol00003(stream, pdfObjCnt)
					script.ParentDocument = Nothing
				Next

				MyBase.pdf4net_symbol00003(stream, pdfObjCnt)

				Dim resultBuilder As New StringBuilder
				Dim encoder As Encoding = Encoding.GetEncoding("windows-1252")

				resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)
				resultBuilder.Append("/Names [")
				Dim nonAsciiName As String = ""
				For j = 0 To javaScripts.Count - 1
					Dim javaScript As PDFJavaScriptBlock = CType(javaScripts(j), PDFJavaScriptBlock)
					Dim pdfDocEncodedBytes() As Byte = encoder.GetBytes(javaScript.Name)
					' The key string comes from dwd, which receives the document's security
					' manager, this collection's object number, generation 0 and the windows-1252
					' bytes of the name. Each pair is then written as "key objectNumber 0 R".
					nonAsciiName = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, pdfDocEncodedBytes)
					resultBuilder.AppendFormat("{0} {1} 0 R " & vbLf, nonAsciiName, javaScript.ObjectNumber)
					' Each entry already ends with a line feed; this adds an extra one after j =
					' 5, 10, 15 and so on, that is, after the 6th, 11th and 16th entries.
					If j Mod 5 = 0 AndAlso j <> 0 Then resultBuilder.Append(vbLf)
				Next j
				resultBuilder.Append("]" & vbLf)
				resultBuilder.Append(">>" & vbLf & "endobj" & vbLf)

				writeStringToStream(stream, resultBuilder.ToString())
			End If
		End Sub

		''' <summary>
		''' Emits entries in the order WriteObject wrote the objects: for each block in sorted
		''' position, its script stream and then its action dictionary, and finally the collection's
		''' own entry. This only lines up when WriteObject has already sorted the list.
		''' </summary>
		Friend Sub WriteObjectXRef(ByVal stream As Stream)
			' save the javascripts' cross references
			Dim javaScript As PDFJavaScriptBlock
			Dim j As Integer
			For j = 0 To javaScripts.Count - 1
				javaScript = Me(j)
				javaScript.pdf4net_symbol00004(stream)
			Next j

			MyBase.pdf4net_symbol00004(stream)
		End Sub

		''' <summary>
		''' Children are numbered first and the collection last, with blocks in their current list
		''' order. The sort that SaveObject performs later changes the write order but not the
		''' numbers already taken.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			' assign IDs to the javascripts
			Dim javaScript As PDFJavaScriptBlock
			Dim j As Integer
			For j = 0 To javaScripts.Count - 1
				javaScript = Me(j)
				javaScript.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			Next j

			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub
		''' <summary>
		''' Uses the same naming, sorting and /Names layout as WriteObject. Here, though, each block
		''' writes through its own SaveObject, and the collection reports its byte length through
		''' UpdateCrossRefList instead of in a separate cross-reference pass. AssignObjectID must
		''' run first so the ObjectNumber values written into the array are set.
		''' </summary>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			If Not IsSaved(doc.GetSaveSessionID()) Then
				' save all javascripts
				Dim i As Integer
				Dim script As PDFJavaScriptBlock

				Dim random As New Random()
				For i = 0 To javaScripts.Count - 1
					script = CType(javaScripts(i), PDFJavaScriptBlock)

					If Global.pdf4net_symbol00001.pdf4net_symbol00009.dwn(script.Name) Then
						' if no name exists assign a random one
						script.Name = (1000 * random.NextDouble()).ToString("0000.000000", CultureInfo.InvariantCulture)
					End If
				Next

				' sort the javascripts by name
				javaScripts.Sort()

				Dim j As Integer
				For j = 0 To javaScripts.Count - 1
					Me(j).SaveObject(doc, pdfStream)
				Next j

				MyBase.SaveObject(doc, pdfStream)

				Dim resultBuilder As New StringBuilder
				Dim encoder As Encoding = Encoding.GetEncoding("windows-1252")

				resultBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)
				resultBuilder.Append("/Names [")
				Dim nonAsciiName As String = ""
				For j = 0 To javaScripts.Count - 1
					Dim javaScript As PDFJavaScriptBlock = CType(javaScripts(j), PDFJavaScriptBlock)
					Dim pdfDocEncodedBytes() As Byte = encoder.GetBytes(javaScript.Name)
					' The key string is built the same way as in WriteObject: dwd receives the
					' security manager, this object's number, generation 0 and the name bytes.
					nonAsciiName = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(objectID), 0, pdfDocEncodedBytes)
					resultBuilder.AppendFormat("{0} {1} 0 R " & vbLf, nonAsciiName, javaScript.ObjectNumber)
					' Adds an extra line feed after the 6th, 11th, 16th and later entries (j = 5,
					' 10, 15, and so on).
					If j Mod 5 = 0 AndAlso j <> 0 Then resultBuilder.Append(vbLf)
				Next j
				resultBuilder.Append("]" & vbLf)
				resultBuilder.Append(">>" & vbLf & "endobj" & vbLf)

				Dim saveStartOffset As Long = pdfStream.Position
				WriteObjectToStream(pdfStream, resultBuilder)
				Dim saveEndOffset As Long = pdfStream.Position

				doc.UpdateCrossRefList(objectID, saveEndOffset - saveStartOffset)
			End If
		End Sub

		#End Region

		#Region "Private variables"
		''' <summary>
		''' The list of javaScripts.
		''' </summary>
		Dim javaScripts As ArrayList = New ArrayList()
		''' <summary>
		''' Imlements the enumeration mecahianm.
		''' </summary>
		Dim currentIndex As Integer = -1
		#End Region

	End Class

#End Region


	''' <summary>
	''' Holds one custom XMP schema: a namespace URI in Name, a prefix, and a table of property
	''' names and values written as prefixed elements.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public NotInheritable Class PDFMetadataSchema
		Inherits PDFObject

		Public Sub New()
		End Sub

		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				_name = value
			End Set
		End Property

		Public Property NamespacePrefix() As String
			Get
				Return _namespacePrefix
			End Get
			Set(ByVal value As String)
				_namespacePrefix = value
			End Set
		End Property

		Public Property StoreSchemaInDocInfo() As Boolean
			Get
				Return _storeSchemaInDocInfo
			End Get
			Set(ByVal value As Boolean)
				_storeSchemaInDocInfo = value
			End Set
		End Property

		Public ReadOnly Property Properties() As Hashtable
			Get
				Return _schemaProperties
			End Get
		End Property

		''' <summary>
		''' Reading a property that was never set returns Nothing, because Hashtable returns Nothing
		''' for a missing key. Setting a value replaces any earlier value for the same key.
		''' </summary>
		Public Default Property Item(ByVal propertyName As String) As String
			Get
				Return DirectCast(_schemaProperties.Item(propertyName), String)
			End Get
			Set(ByVal value As String)
				_schemaProperties.Item(propertyName) = value
			End Set
		End Property

		''' <summary>
		''' Writes one rdf:Description element directly into the given stream, declaring Name both
		''' as the default namespace and as the namespace for NamespacePrefix, followed by one
		''' element per property named prefix:key. Hashtable iteration order is not defined, so the
		''' properties can come out in any order. The writer is flushed but not closed, so the
		''' caller's stream stays open for the rest of the packet, and pdfObjCnt is left unchanged.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef pdfObjCnt As Integer)

			' build the default metadata xml string
			Dim metadataContent As New StringBuilder(128)

			Dim metadataWriter As New Xml.XmlTextWriter(stream, New Text.UTF8Encoding())

			metadataWriter.WriteStartElement("rdf:Description")
			metadataWriter.WriteAttributeString("about", "")

			metadataWriter.WriteAttributeString("xmlns", Me.Name)
			metadataWriter.WriteAttributeString("xmlns:" & Me.NamespacePrefix, Me.Name)

			Dim item As DictionaryEntry
			For Each item In Me._schemaProperties
				metadataWriter.WriteElementString(Me.NamespacePrefix & ":" & item.Key.ToString, item.Value.ToString)
			Next

			metadataWriter.WriteEndElement()

			metadataWriter.Flush()
		End Sub

		Private _name As String = "http://ns.raltevo.com/schema/pdf/1.4/"
		Private _namespacePrefix As String = "garsalix"
		Private _storeSchemaInDocInfo As Boolean
		Private _schemaProperties As New Hashtable()
	End Class

	#Region "Datatype declaration"

	''' <summary>
	''' Ordered list of custom schemas, written after the standard document information inside one
	''' XMP packet. Like the JavaScript collection, it is its own enumerator, so loops running at
	''' the same time share current_index.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public NotInheritable Class PDFMetadataSchemas
		Inherits PDFObject
		Implements System.Collections.IEnumerator, _
		System.Collections.IEnumerable

		Friend Sub New(ByVal document As PDFDocument)
			pdfDoc = document
		End Sub

		Public ReadOnly Property Count() As Integer
			Get
				Return schemas_coll.Count
			End Get
		End Property

		Public Default Property Item(ByVal index As Integer) As PDFMetadataSchema
			Get
				If index < 0 OrElse index >= schemas_coll.Count Then
					Throw New ArgumentOutOfRangeException("Index", index, "The index for the schema you are trying to access is out of range.")
				End If

				Return CType(schemas_coll(index), PDFMetadataSchema)
			End Get
			Set(ByVal value As PDFMetadataSchema)
				If index < 0 OrElse index >= schemas_coll.Count Then
					Throw New ArgumentOutOfRangeException("Index", index, "The index for the schema you are trying to access is out of range.")
				End If

				' The setter only replaces an existing slot; Add or Insert must be used to grow
				' the list.
				schemas_coll(index) = value
			End Set
		End Property

		#Region "IEnumerator Members"

		Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
			Get
				Return schemas_coll(current_index)
			End Get
		End Property

		''' <summary>
		''' Reaching the end does not reset the index; GetEnumerator does, so each For Each starts at
		''' the first schema.
		''' </summary>
		Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
			current_index += 1
			If (Me.current_index >= schemas_coll.Count) Then
				Return False
			End If

			Return True
		End Function

		Public Sub Reset() Implements System.Collections.IEnumerator.Reset
			Me.current_index = -1
		End Sub

		#End Region

		#Region "IEnumerable Members"

		Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Me.Reset()
			Return Me
		End Function

		#End Region


		Public Sub Add(ByVal schema As PDFMetadataSchema)
			schemas_coll.Add(schema)
		End Sub

		Public Function Add() As PDFMetadataSchema
			' create the new schema
			Dim metadataSchema As New PDFMetadataSchema()

			' add it to the list
			schemas_coll.Add(metadataSchema)

			' return the schema
			Return metadataSchema
		End Function

		Public Sub Insert(ByVal index As Integer, ByVal schema As PDFMetadataSchema)
			' ArrayList.Insert accepts indexes from 0 through Count, so an index equal to Count
			' appends; any other index throws ArgumentOutOfRangeException.
			schemas_coll.Insert(index, schema)
		End Sub

		Public Function Insert(ByVal index As Integer) As PDFMetadataSchema
			Dim metadataSchema As New PDFMetadataSchema()
			schemas_coll.Insert(index, metadataSchema)

			Return metadataSchema

		End Function

		Public Sub Remove(ByVal schema As PDFMetadataSchema)
			schemas_coll.Remove(schema)
		End Sub

		Public Sub RemoveAt(ByVal index As Integer)
			schemas_coll.RemoveAt(index)
		End Sub

		''' <summary>
		''' Writes two standard descriptions. The first, in the pdf namespace, carries title,
		''' author, subject, creator, producer and creation date. The second, in the xap namespace,
		''' carries title and description as x-default language alternatives, plus author, creation
		''' date and metadata date. Both dates are taken from the clock at write time, not from the
		''' document information, and the metadata date is one second after the creation date.
		''' </summary>
		Friend Sub WriteMetadata(ByVal stream As Stream)
			' build the default metadata xml string
			Dim metadataContent As New StringBuilder(1024)

			Dim creationDate As String = PdfCore.PdfUtils.FormatPdfDate(DateTime.Now)
			Dim modificationDate As String = PdfCore.PdfUtils.FormatPdfDate(Date.Now.AddSeconds(1))

			Dim metadataWriter As New Xml.XmlTextWriter(stream, New Text.UTF8Encoding())

			metadataWriter.WriteStartElement("rdf:Description")
			metadataWriter.WriteAttributeString("about", "")
			metadataWriter.WriteAttributeString("xmlns", "http://ns.adobe.com/pdf/1.3/")
			metadataWriter.WriteAttributeString("xmlns:pdf", "http://ns.adobe.com/pdf/1.3/")

			metadataWriter.WriteElementString("pdf:Title", pdfDoc.DocumentInformation.Title)
			metadataWriter.WriteElementString("pdf:Author", pdfDoc.DocumentInformation.Author)
			metadataWriter.WriteElementString("pdf:Subject", pdfDoc.DocumentInformation.Subject)
			metadataWriter.WriteElementString("pdf:Creator", pdfDoc.DocumentInformation.Creator)
			metadataWriter.WriteElementString("pdf:Producer", pdfDoc.DocumentInformation.Producer)
			metadataWriter.WriteElementString("pdf:CreationDate", creationDate)

			metadataWriter.WriteEndElement()

			metadataWriter.WriteStartElement("rdf:Description")
			metadataWriter.WriteAttributeString("about", "")
			metadataWriter.WriteAttributeString("xmlns", "http://ns.adobe.com/xap/1.0/")
			metadataWriter.WriteAttributeString("xmlns:xap", "http://ns.adobe.com/xap/1.0/")

			metadataWriter.WriteStartElement("xap:Title")
			metadataWriter.WriteStartElement("rdf:Alt")
			metadataWriter.WriteStartElement("rdf:li")
			metadataWriter.WriteAttributeString("xml:lang", "x-default")
			metadataWriter.WriteString(pdfDoc.DocumentInformation.Title)
			metadataWriter.WriteEndElement()
			metadataWriter.WriteEndElement()
			metadataWriter.WriteEndElement()

			metadataWriter.WriteElementString("xap:Author", pdfDoc.DocumentInformation.Author)

			metadataWriter.WriteStartElement("xap:Description")
			metadataWriter.WriteStartElement("rdf:Alt")
			metadataWriter.WriteStartElement("rdf:li")
			metadataWriter.WriteAttributeString("xml:lang", "x-default")
			metadataWriter.WriteString(pdfDoc.DocumentInformation.Subject)
			metadataWriter.WriteEndElement()
			metadataWriter.WriteEndElement()
			metadataWriter.WriteEndElement()
			metadataWriter.WriteElementString("xap:CreateDate", creationDate)
			metadataWriter.WriteElementString("xap:MetadataDate", modificationDate)
			metadataWriter.WriteEndElement()

			metadataWriter.Flush()
		End Sub

		''' <summary>
		''' Writes the whole XMP packet: a header whose byte count is a placeholder of twelve zeros,
		''' the standard descriptions, each custom schema in list order, and the closing tags. The
		''' stream must be seekable because the count is patched afterwards.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef pdfObjCnt As Integer)

			Dim streamStartOffset As Long = stream.Position

			writeStringToStream(stream, "<?xpacket begin='' id='W5M0MpCehiHzreSzNTczkc9d' " & _
										"bytes='000000000000'?>" + vbCr + _
										"<rdf:RDF xmlns:rdf='http://www.w3.org/1999/02/22-rdf-syntax-ns#' " & _
										"xmlns:iX='http://ns.adobe.com/iX/1.0/'>" + vbCr)

			' write the metadata xml data
			WriteMetadata(stream)

			Dim schemaIndex As Integer

			For schemaIndex = 0 To schemas_coll.Count - 1
				CType(schemas_coll(schemaIndex), PDFMetadataSchema).pdf4net_symbol00003(stream, pdfObjCnt)
			Next

			writeStringToStream(stream, "</rdf:RDF>" + vbCr + "<?xpacket end='r'?>" + vbCr)

			' calculate the actual count of bytes needed for writing the metadata
			Dim streamEndOffset As Long = stream.Position
			' The length covers everything from the first byte of the header through the closing
			' xpacket line.
			Dim dataLength As Long = streamEndOffset - streamStartOffset

			' go back and update the bytes count
			stream.Position = streamStartOffset + 56
			' Offset 56 is where the twelve zeros begin, because the header text before the bytes
			' value is 56 single-byte characters long, so the padded length overwrites them
			' exactly. Example: a packet spanning 2345 bytes writes "000000002345", and the stream
			' then returns to its end.
			writeStringToStream(stream, dataLength.ToString("000000000000", CultureInfo.InvariantCulture))

			' jump back to the stream end
			stream.Position = streamEndOffset
		End Sub

		#Region "Private variables"

		Private pdfDoc As PDFDocument
		Private current_index As Integer = -1
		Private schemas_coll As New ArrayList()

		#End Region
	End Class

	#End Region

End Namespace
