Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Collections

Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.Forms.XFA

Namespace GARSALIX.Components.PDF4NET.Forms
	''' <summary>
	''' 	Specify a Form associated with a PDFDocument.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)>
	Public Class PDFForm
		Inherits PDFObject
		''' <summary>
		''' A form owns the field collection and the XFA data of one document. Dispose clears the
		''' XFA form and drops the document reference, so members that use them must not run after
		''' it.
		''' </summary>
		Private m_document As PDFDocument
		Private m_xfaForm As XFAForm
		Private m_fields As PDFFields
		Private m_needAppearances As Boolean

		Friend Sub New(ByVal document As PDFDocument)
			m_document = document
			m_fields = New PDFFields(document)
			m_xfaForm = New XFAForm(Me)
			m_needAppearances = False
		End Sub

		''' <summary>
		''' 	Get the document for this form
		''' </summary>
		Friend ReadOnly Property Document() As PDFDocument
			Get
				Return m_document
			End Get
		End Property

		''' <summary>
		''' 	Get the XFAForm object.
		''' </summary>
		Friend ReadOnly Property XFAForm() As XFAForm
			Get
				Return m_xfaForm
			End Get
		End Property

		''' <summary>
		''' 	Get the collection of form fields contained in this form.
		''' </summary>
		Public ReadOnly Property Fields() As PDFFields
			Get
				Return m_fields
			End Get
		End Property

		''' <summary>
		''' 	A flag specifying whether to construct appearance streams and appearance
		''' 	dictionaries for all widget annotations. By default, the value is false.
		''' </summary>
		Public Property NeedAppearances() As Boolean
			Get
				Return m_needAppearances
			End Get
			Set(ByVal value As Boolean)
				m_needAppearances = value
			End Set
		End Property

		''' <summary>
		''' 	Retrieves or sets the value indicates whether the form is read only or not.
		''' </summary>
		Public Property [ReadOnly]() As Boolean
			Get
				' A form with no fields reports ReadOnly as True, because the flag starts True and
				' only a field can clear it. The setter overwrites every field's own flag.
				Dim flag As Boolean = True
				Dim count As Integer = Fields.Count

				For i As Integer = 0 To count - 1
					flag = flag AndAlso Fields(i).ReadOnly
				Next i

				Return flag
			End Get
			Set(ByVal value As Boolean)
				Dim count As Integer = Fields.Count

				For i As Integer = 0 To count - 1
					Fields(i).ReadOnly = value
				Next i
			End Set
		End Property

		''' <summary>
		''' 	Flatten form fields on the page. The fields' appearances are drawn first, as a save
		''' 	would draw them, so the page shows what the widgets showed.
		''' </summary>
		Public Sub FlattenFormFields()
			For Each field As PDFField In m_document.GetFields(Nothing)
				field.PrepareAppearances(False)
			Next
			m_document.FlattenFormFields()
		End Sub

		''' <summary>
		''' 	Import form data from a file.
		''' </summary>
		''' <param name = "fileName">File name containing the data</param>
		''' <param name = "dataFormat">Format of the data</param>
		Public Sub ImportData(ByVal fileName As String, ByVal dataFormat As DataFormat)
			' Overloads without continueImportOnError pass False, so the first failing field
			' throws and the fields after it are left unimported.
			ImportData(fileName, dataFormat, False)
		End Sub

		''' <summary>
		''' 	Import form data from a file.
		''' </summary>
		''' <param name = "fileName">File name containing the data</param>
		''' <param name = "dataFormat">Format of the data</param>
		''' <param name = "continueImportOnError">
		''' 	Continue on error. If it is true it will not throw exception. Instead it returns
		''' 	an array of import error.
		''' </param>
		''' <returns>An array of import error.</returns>
		Public Function ImportData(ByVal fileName As String, ByVal dataFormat As DataFormat, ByVal continueImportOnError As Boolean) As PDFFieldImportError()
			Dim istream As FileStream = Nothing
			Dim errors As PDFFieldImportError() = Nothing

			' The file is closed in Finally whether or not the import threw, but only if it was
			' opened. The bare rethrow keeps the original exception.
			Try
				istream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
				errors = ImportData(istream, dataFormat, continueImportOnError)
			Catch
				Throw
			Finally
				If (Not istream Is Nothing) Then
					istream.Close()
				End If
			End Try

			Return errors
		End Function

		''' <summary>
		''' 	Import form data from a stream.
		''' </summary>
		''' <param name = "stream">Data stream</param>
		''' <param name = "dataFormat">Format of the data</param>
		Public Sub ImportData(ByVal stream As System.IO.Stream, ByVal dataFormat As DataFormat)
			ImportData(stream, dataFormat, False)
		End Sub

		''' <summary>
		''' 	Import form data from a stream.
		''' </summary>
		''' <param name = "stream">Data stream</param>
		''' <param name = "dataFormat">Format of the data</param>
		''' <param name = "continueImportOnError">
		''' 	Continue on error. If it is true it will not throw exception. Instead it returns
		''' 	an array of import error.
		''' </param>
		''' <returns>An array of import error.</returns>
		Public Function ImportData(ByVal stream As System.IO.Stream, ByVal dataFormat As DataFormat, ByVal continueImportOnError As Boolean) As PDFFieldImportError()
			' Any other format value imports nothing and returns Nothing, which is also what a
			' fully successful import returns.
			If dataFormat = DataFormat.FDF Then
				Dim fdfFile As FDFFile = FDFFile.FromStream(stream)
				Return ImportData(fdfFile, continueImportOnError)
			ElseIf dataFormat = DataFormat.XFDF Then
				Dim xfdfFile As XFDFFile = XFDFFile.FromStream(stream)
				Return ImportData(xfdfFile, continueImportOnError)
			ElseIf dataFormat = DataFormat.XML Then
				Return ImportXMLData(stream, continueImportOnError)
			End If

			Return Nothing
		End Function

		''' <summary>
		''' 	Import form data from a fdf file.
		''' </summary>
		''' <param name = "fdfFile">Fdf file containing the data</param>
		Public Sub ImportData(ByVal fdfFile As FDFFile)
			ImportData(fdfFile, False)
		End Sub

		''' <summary>
		''' 	Import form data from a fdf file.
		''' </summary>
		''' <param name = "fdfFile">Fdf document containing the data</param>
		''' <param name = "continueImportOnError">
		''' 	Continue on error. If it is true it will not throw exception. Instead it returns
		''' 	an array of import error.
		''' </param>
		''' <returns>An array of import error.</returns>
		Public Function ImportData(ByVal fdfFile As FDFFile, ByVal continueImportOnError As Boolean) As PDFFieldImportError()
			' FDF fields whose name matches no form field are skipped silently. Only exceptions
			' thrown by Import are collected or rethrown.
			Dim errors As ArrayList = New ArrayList
			Dim fdfFields As FDFFieldCollection = fdfFile.Subsection.GetFields()

			' import form data
			For i As Integer = 0 To fdfFields.Count - 1
				Dim fdfField As FDFField = fdfFields(i)
				Dim pdfField As PDFField = m_fields(fdfField.Name)

				If (Not pdfField Is Nothing) Then
					Try
						pdfField.Import(fdfField)
					Catch ex As Exception
						If (continueImportOnError) Then
							Dim [error] As PDFFieldImportError = New PDFFieldImportError(pdfField, ex)
							errors.Add([error])
						Else
							Throw
						End If
					End Try
				End If
			Next i

			' Imports annotations
			Dim fdfPDFAnnots As ArrayList = fdfFile.Subsection.Annots
			' Annotations are imported even when some field failed. The page refresh runs whenever
			' the body yields an annotation list, even an empty one.
			If fdfPDFAnnots IsNot Nothing Then
				For i As Integer = 0 To fdfPDFAnnots.Count - 1
					Dim pdfAnnot As PDFAnnot = DirectCast(fdfPDFAnnots(i), PDFAnnot)
					' Annotations with PageIndex -1 or past the last page are dropped. The page is
					' set on the annotation before it is added to that page's collection.
					If pdfAnnot.PageIndex <> -1 AndAlso pdfAnnot.PageIndex < m_document.Pages.Count Then
						pdfAnnot.Page = m_document.Pages(pdfAnnot.PageIndex)
						m_document.Pages(pdfAnnot.PageIndex).Annotations.Add(pdfAnnot)
					End If
				Next

				' Refresh the pages so that the imported annotations are redrawn
				For i As Integer = 0 To m_document.Pages.Count - 1
					m_document.Pages(i).ImportAnnotations()
				Next
			End If

			' Nothing, rather than an empty array, means no field failed, so callers must test for
			' Nothing.
			If errors.Count = 0 Then
				Return Nothing
			End If

			Return DirectCast(errors.ToArray(GetType(PDFFieldImportError)), PDFFieldImportError())
		End Function

		''' <summary>
		''' 	Import form data from a xfdf file.
		''' </summary>
		''' <param name = "xfdfFile">Xfdf file containing the data</param>
		Public Sub ImportData(ByVal xfdfFile As XFDFFile)
			ImportData(xfdfFile, False)
		End Sub

		''' <summary>
		''' 	Import form data from a xfdf file.
		''' </summary>
		''' <param name = "xfdfFile">Xfdf document containing the data</param>
		''' <param name = "continueImportOnError">
		''' 	Continue on error. If it is true it will not throw exception. Instead it returns
		''' 	an array of import error.
		''' </param>
		''' <returns>An array of import error.</returns>
		Public Function ImportData(ByVal xfdfFile As XFDFFile, ByVal continueImportOnError As Boolean) As PDFFieldImportError()
			Dim errors As ArrayList = New ArrayList
			Dim xfdfFields As XFDFFieldCollection = xfdfFile.Fields

			' A Nothing field collection imports no values. Unlike the FDF overload, no
			' annotations are read here.
			If (Not xfdfFields Is Nothing) Then
				For i As Integer = 0 To xfdfFields.Count - 1
					Dim pdfField As PDFField = m_fields(xfdfFields(i).Name)
                    If (Not pdfField Is Nothing) Then
                        Try
                            pdfField.Import(xfdfFields(i))
                        Catch ex As Exception
                            If (continueImportOnError) Then
                                Dim [error] As PDFFieldImportError = New PDFFieldImportError(pdfField, ex)
                                errors.Add([error])
                            Else
                                Throw
                            End If
                        End Try
                    End If
				Next i
			End If

			If errors.Count = 0 Then
				Return Nothing
			End If

			Return DirectCast(errors.ToArray(GetType(PDFFieldImportError)), PDFFieldImportError())
		End Function

		''' <summary>
		''' 	Imports XML form data.
		''' </summary>
		''' <param name = "stream">Stream that containing XML data</param>
		Private Sub ImportXMLData(ByVal stream As Stream)
			ImportXMLData(stream, False)
		End Sub

		''' <summary>
		''' 	Imports XML form data.
		''' </summary>
		''' <param name = "stream">Stream that containing XML data</param>
		''' <param name = "continueImportOnError">
		''' 	Continue on error. If it is true it will not throw exception. Instead it returns
		''' 	an array of import error.
		''' </param>
		''' <returns>An array of import error.</returns>
		Private Function ImportXMLData(ByVal stream As Stream, ByVal continueImportOnError As Boolean) As PDFFieldImportError()
			Dim doc As XmlDocument = New XmlDocument
			' With no resolver, Load does not fetch external DTDs or entities that the stream
			' refers to.
			doc.XmlResolver = Nothing
			doc.Load(stream)

			' The root must have the local name fields; the namespace is ignored. The element
			' names below it form dotted field names.
			If doc.DocumentElement.LocalName <> "fields" Then
				Throw New System.ArgumentException("The XML form data stream is not valid")
			End If

			Dim errors As ArrayList = New ArrayList
			ImportXMLData(doc.DocumentElement.ChildNodes, continueImportOnError, errors)

			If errors.Count = 0 Then
				Return Nothing
			End If

			Return DirectCast(errors.ToArray(GetType(PDFFieldImportError)), PDFFieldImportError())
		End Function

		''' <summary>
		''' 	Import xml form data in a node list recursively.
		''' </summary>
		''' <param name = "nodeList">List of nodes</param>
		Private Sub ImportXMLData(ByVal nodeList As XmlNodeList, ByVal continueImportOnError As Boolean, ByVal errors As ArrayList)
			' Every text node at any depth is a value. Its field name joins element names with
			' dots up to the nearest ancestor named fields; e.g. <fields><a><b>x</b></a></fields>
			' sets field "a.b" to "x". All children are recursed into, so nested values are
			' reached.
			For i As Integer = 0 To nodeList.Count - 1
				Dim textNode As XmlText = TryCast(nodeList(i), XmlText)
				If (Not textNode Is Nothing) Then
					Dim textData As String = textNode.Data
					Dim node As XmlNode = textNode.ParentNode
					Dim fieldName As String = ""

					' Determines the field name
					While node.LocalName <> "fields"
						If fieldName.Length > 0 Then
							fieldName = "." & fieldName
						End If

						fieldName = node.LocalName & fieldName
						node = node.ParentNode
					End While

					Dim pdfField As PDFField = m_fields(fieldName)
					If (Not pdfField Is Nothing) Then
						Try
							pdfField.Import(textData)
						Catch ex As Exception
							If (continueImportOnError) Then

                                Dim [error] As PDFFieldImportError = New PDFFieldImportError(pdfField, ex)
                                errors.Add([error])
                            Else
                                Throw
                            End If

						End Try
					End If
				End If

				If Not nodeList(i).ChildNodes Is Nothing Then
					ImportXMLData(nodeList(i).ChildNodes, continueImportOnError, errors)
				End If
			Next
		End Sub

		''' <summary>
		''' 	Exports form fields to a file.
		''' </summary>
		''' <param name = "fileName">Output file name</param>
		''' <param name = "format">Store format for form data</param>
		''' <param name = "options">Optional value to specify whether to export the form data</param>
		Public Sub ExportData(ByVal fileName As String, ByVal format As DataFormat, ByVal options As ExportDataOptions, ByVal pdfFileName As String)
			Dim ostream As FileStream = Nothing
			Try
				' FileMode.Create truncates an existing file, and FileShare.None blocks other
				' access until the export ends.
				ostream = New FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.None)
				ExportData(ostream, format, options, pdfFileName)
			Catch
				Throw
			Finally
				If Not ostream Is Nothing Then
					ostream.Close()
				End If
			End Try
		End Sub

		''' <summary>
		''' 	Exports form fields to an stream.
		''' </summary>
		''' <param name = "stream">Output stream</param>
		''' <param name = "format">Store format for form data</param>
		''' <param name = "options">Optional value to specify whether to export the form data</param>
		Public Sub ExportData(ByVal stream As System.IO.Stream, ByVal format As DataFormat, ByVal options As ExportDataOptions, ByVal pdfFilename As String)
			' Each format is tested separately, so an unknown format writes nothing to the stream.
			If format = DataFormat.FDF Then
				ExportFDFData(stream, options, pdfFilename)
			End If

			If format = DataFormat.XFDF Then
				ExportXFDFData(stream, options, pdfFilename)
			End If

			If format = DataFormat.XML Then
				ExportXMLData(stream, options)
			End If
		End Sub

		''' <summary>
		''' 	Exports form fields to an stream in FDF format.
		''' </summary>
		''' <param name = "stream">Output stream</param>
		''' <param name = "options">Optional value to specify whether to export the form data</param>
		Private Sub ExportFDFData(ByVal stream As System.IO.Stream, ByVal options As ExportDataOptions, ByVal pdfFilename As String)
			Dim writer As BinaryWriter = New BinaryWriter(stream)

			Dim bytes As Byte() = PdfUtils.ToBytes("%FDF-1.2" & vbLf)
			stream.Write(bytes, 0, bytes.Length)

			' Export form data
			Dim objectID As Integer = 1
			' Without the FormData flag no field objects are written, but the catalog, root and
			' trailer still are.
			If (options And ExportDataOptions.FormData) = ExportDataOptions.FormData Then
				For i As Integer = 0 To m_fields.RootFields.Count - 1
					Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField) ' m_fields.RootFields contains top level fields only
					If Not field.NoExport Then
						field.SaveToStream(stream, objectID)
					End If
				Next i
			End If

			' The catalog takes objectID as it stands after the field exports, and the root takes
			' objectID + 1; e.g. with 5 the output holds "5 0 obj" for the catalog, "6 0
			' obj<</Version /1.4 /FDF 5 0 R>>" and "/Root 6 0 R". /F is the PDF file name as a hex
			' string, and both /ID entries are the document ID.
			Dim catalog As String = String.Format("{0} 0 obj<</F <{1}> /ID [<{2}><{2}>] /Fields [", objectID, PdfCore.PdfUtils.ToHexString(PdfUtils.ToBytes(pdfFilename)), m_document.DocumentID)
			For i As Integer = 0 To m_fields.RootFields.Count - 1
				Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField) ' m_fields.RootFields contains top level fields only
				' Fields whose ObjectID is still 0 are left out of /Fields.
				If (Not field.NoExport) AndAlso field.FDFObjectID <> 0 Then
					catalog = catalog & String.Format("{0} 0 R ", field.FDFObjectID)
				End If
			Next i

			catalog = catalog & ("]>>endobj" & vbLf)
			catalog = catalog & String.Format("{0} 0 obj<</Version /1.4 /FDF {1} 0 R>>endobj" & vbLf, objectID + 1, objectID)
			catalog = catalog & String.Format("trailer" & vbLf & "<</Root {0} 0 R>>" & vbLf, objectID + 1)
			bytes = PdfUtils.ToBytes(catalog)
			stream.Write(bytes, 0, bytes.Length)
			' The stream is flushed but not closed, because the caller owns it.
			stream.Flush()
		End Sub

		''' <summary>
		''' 	Exports form fields to an stream in XFDF format.
		''' </summary>
		''' <param name = "stream">Output stream</param>
		''' <param name = "options">Optional value to specify whether to export the form data</param>
		Private Sub ExportXFDFData(ByVal stream As System.IO.Stream, ByVal options As ExportDataOptions, ByVal pdfFilename As String)
			Dim xmlWriter As XmlTextWriter = New XmlTextWriter(stream, New UTF8Encoding)
			xmlWriter.WriteStartDocument()
			xmlWriter.WriteStartElement("xfdf")

			' Namespace;
			xmlWriter.WriteAttributeString("xmlns", "http://ns.adobe.com/xfdf/")

			' Orignal file
			xmlWriter.WriteStartElement("f")
			xmlWriter.WriteAttributeString("href", pdfFilename)
			xmlWriter.WriteEndElement()

			' Ids
			xmlWriter.WriteStartElement("ids")
			' Both the original and the modified ID are the current document ID.
			xmlWriter.WriteAttributeString("original", m_document.DocumentID)
			xmlWriter.WriteAttributeString("modified", m_document.DocumentID)
			xmlWriter.WriteEndElement()

			' Export form data
			If (options And ExportDataOptions.FormData) = ExportDataOptions.FormData Then
				xmlWriter.WriteStartElement("fields")
				For i As Integer = 0 To m_fields.RootFields.Count - 1
					Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField) ' m_fields.RootFields contains top level fields only
					If Not field.NoExport Then
						field.SaveToFDFStream(xmlWriter)
					End If
				Next i

				xmlWriter.WriteEndElement()
			End If

			xmlWriter.WriteEndElement()
			' The writer is flushed, not closed, since closing an XmlTextWriter also closes the
			' caller's stream.
			xmlWriter.Flush()
		End Sub

		''' <summary>
		''' 	Exports form fields to an stream in XML format.
		''' </summary>
		''' <param name = "stream">Output stream</param>
		''' <param name = "options">Optional value to specify whether to export the form data</param>
		Private Sub ExportXMLData(ByVal stream As System.IO.Stream, ByVal options As ExportDataOptions)
			' The root element is named fields, as ImportXMLData expects. Without FormData the
			' output holds only the XML declaration.
			Dim xmlWriter As XmlTextWriter = New XmlTextWriter(stream, New UTF8Encoding)
			xmlWriter.WriteStartDocument()

			' Export form data
			If (options And ExportDataOptions.FormData) = ExportDataOptions.FormData Then
				xmlWriter.WriteStartElement("fields")

				For i As Integer = 0 To m_fields.RootFields.Count - 1
					Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField) ' m_fields.RootFields contains top level fields only
					If Not field.NoExport Then
						field.SaveToStream(xmlWriter)
					End If
				Next i

				xmlWriter.WriteEndElement()
			End If

			xmlWriter.Flush()
		End Sub

		''' <summary>
		''' 	Release the resource of the form.
		''' </summary>
		Friend Sub Dispose()
			' Only top-level entries of type PDFField are disposed here.
			For i As Integer = 0 To m_fields.RootFields.Count - 1
				If TypeOf m_fields.RootFields(i) Is PDFField Then
					Dim pdfField As PDFField = DirectCast(m_fields.RootFields(i), PDFField)
					pdfField.ClearReferences()
				End If
			Next i

			m_xfaForm.Clear()
			m_xfaForm = Nothing
			m_document = Nothing
		End Sub

		''' <summary>
		''' 	Assign objects' ID
		''' </summary>
		Friend Shadows Sub AssignObjectID(ByVal fieldID As Integer, ByRef offset As Long, ByVal xrefSubsectionID As Integer)
			' Fields get IDs before XFA datasets, in the same order that SavePDFFields writes
			' them. offset is taken ByRef, so changes made while assigning reach the caller.
			For i As Integer = 0 To m_fields.RootFields.Count - 1
				Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField)
				field.AssignObjectID(fieldID, offset, xrefSubsectionID)
			Next i

			If Not m_xfaForm.Dataset Is Nothing Then
				Dim xfaArray As System.Collections.ArrayList = m_xfaForm.GetChunks()
				For j As Integer = 0 To xfaArray.Count - 1
					Dim dataset As PDFStreamObject = DirectCast(xfaArray(j), PDFStreamObject)
					dataset.AssignObjectID(fieldID, offset, xrefSubsectionID)
				Next
			End If
		End Sub

		''' <summary>
		''' 	Save the object to stream.
		''' </summary>
		''' <param name = "doc">Owner document</param>
		''' <param name = "pdfStream">Stream to write</param>
		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			' Nothing is written when IsSaved reports this object as already saved for this file.
			If (Not IsSaved(doc.GetSaveSessionID())) Then
				Dim objectBuilder As StringBuilder = New StringBuilder
				objectBuilder.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
				objectBuilder.Append("/Fields [")

				' /Fields lists only the top-level entries of m_fields.RootFields.
				For i As Integer = 0 To m_fields.RootFields.Count - 1
					Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField)
					objectBuilder.AppendFormat("{0} 0 R ", field.ObjectID)
				Next i

				objectBuilder.Append("]" & vbLf)

				' /CO is written only if some field has a nonzero CalcOrderIndex. Those fields are
				' ordered by that index.
				Dim arraySortedKids As ArrayList = GetSortedKids()
				If arraySortedKids.Count > 0 Then
					objectBuilder.Append("/CO [")
					For i As Integer = 0 To arraySortedKids.Count - 1
						Dim field As PDFField = DirectCast(arraySortedKids(i), PDFField)
						objectBuilder.AppendFormat("{0} 0 R ", field.ObjectID)
					Next
					objectBuilder.Append("]" & vbLf)
				End If

				' /DR and /DA are written only when at least one widget contributed a font. /DA
				' uses the name GetFontResources returns at size 0, which PDF treats as auto size,
				' and is encrypted with this object's ID.
				Dim sbFonts As StringBuilder = New StringBuilder
				Dim fontResName As String = GetFontResources(m_fields.RootFields, sbFonts)
				If sbFonts.Length > 0 Then
					objectBuilder.AppendFormat("/DR <</Font <<{0}>>" & vbLf & "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]>>" & vbLf, sbFonts.ToString)
					Dim defaultAppearance As String = "/" & fontResName & " 0 Tf"

					defaultAppearance = PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, System.Text.Encoding.ASCII.GetBytes(defaultAppearance))

					objectBuilder.AppendFormat("/DA {0}" & vbLf, defaultAppearance)
				End If

				' Each /XFA entry is an encrypted dataset name followed by the dataset's
				' reference, in SortedDatasets order, the same order AssignObjectID uses.
				If Not m_xfaForm.Dataset Is Nothing Then
					Dim xfaArray As ArrayList = m_xfaForm.GetChunks()
					objectBuilder.Append("/XFA [")

					For i As Integer = 0 To xfaArray.Count - 1
						Dim dataset As PDFStreamObject = DirectCast(xfaArray(i), PDFStreamObject)
						Dim encDatasetName As String = PdfUtils.EncryptString(doc.SecurityManager, CType(objectID, Integer), 0, System.Text.Encoding.ASCII.GetBytes(dataset.Name))

						objectBuilder.AppendFormat("{0} {1} 0 R ", encDatasetName, dataset.ObjectID)
					Next

					objectBuilder.Append("]")
				End If

				If m_needAppearances Then
					objectBuilder.Append("/NeedAppearances true" & vbLf)
				End If

				objectBuilder.Append(">>" & vbLf & "endobj" & vbLf)

				' The byte length of this object is recorded under its ID, taken from the stream
				' position before and after writing.
				Dim curPos As Long = pdfStream.Position
				WriteObjectToStream(pdfStream, objectBuilder)
				Dim nextPos As Long = pdfStream.Position

				doc.UpdateCrossRefList(objectID, nextPos - curPos)
			End If
		End Sub

		''' <summary>
		''' Writes fields and then datasets, in the order AssignObjectID gave them IDs.
		''' </summary>
		Friend Sub SavePDFFields(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			For i As Integer = 0 To m_fields.RootFields.Count - 1
				Dim field As PDFField = DirectCast(m_fields.RootFields(i), PDFField)
				field.SaveObject(doc, pdfStream)
			Next i

			If m_xfaForm.Dataset Is Nothing = False Then
				Dim xfaArray As System.Collections.ArrayList = m_xfaForm.GetChunks()
				For j As Integer = 0 To xfaArray.Count - 1
					Dim dataset As PDFStreamObject = DirectCast(xfaArray(j), PDFStreamObject)
					dataset.SaveObject(doc, pdfStream)
				Next
			End If
		End Sub

		''' <summary>
		''' Walks widgets depth-first and adds each font name to sb once. It returns the last name
		''' this call or one of its subtrees added, or "" when none added a new font.
		''' </summary>
		Private Function GetFontResources(ByVal arrayOfKids As ArrayList, ByVal sb As StringBuilder) As String
			If arrayOfKids Is Nothing Then
				Return ""
			End If

			Dim defaultFont As String = ""

			For i As Integer = 0 To arrayOfKids.Count - 1
				Dim widget As PDFWidgetAnnotation = TryCast(arrayOfKids(i), PDFWidgetAnnotation)

				If Not widget Is Nothing Then
					Dim font As PDFFont = widget.Appearance.Font
					' The reference is the font's own ObjectID for a plain PDFFont, and the
					' pdfFont's ObjectID for any subclass.
					Dim fontObjectID As Long = If(font.[GetType]() Is GetType(PDFFont), font.ObjectID, font.pdfFont.ObjectID)
					If sb.ToString.IndexOf("/" & font.pdfFont.Name) = -1 Then
						sb.AppendFormat("/{0} {1} 0 R" & vbLf, font.pdfFont.Name, fontObjectID)
						defaultFont = font.pdfFont.Name
					End If
				Else
					Dim field As PDFField = DirectCast(arrayOfKids(i), PDFField)
					Dim subtreeFont As String = GetFontResources(field.Kids, sb)
					If subtreeFont.Length > 0 Then defaultFont = subtreeFont
				End If
			Next

			Return defaultFont
		End Function

		''' <summary>
		''' 	Gets kids are sorted in order of CalcOrderIndex attribute.
		''' </summary>
		Private Function GetSortedKids() As ArrayList
			Dim arrayOfKids As ArrayList = New ArrayList()
			FindKids(arrayOfKids, m_fields.RootFields)
			Dim comparer As New PDF4NETComparers.FieldCalcOrderComparer()
			arrayOfKids.Sort(comparer)
			Return arrayOfKids
		End Function

		''' <summary>
		''' 	Finds all kids with CalcOrderIndex attribute not equals zero.
		''' </summary>
		''' <param name = "sortedKids">Divided kids</param>
		''' <param name = "kids">Kids for splitting</param>
		Private Sub FindKids(ByVal sortedKids As ArrayList, ByVal kids As ArrayList)
			' A field with CalcOrderIndex 0 is left out, but its kids are still searched. Entries
			' that are not PDFField are skipped.
			If (kids Is Nothing) OrElse (kids.Count = 0) Then
				Return
			End If

			For i As Integer = 0 To kids.Count - 1
				Dim field As PDFField = TryCast(kids(i), PDFField)
				If Not field Is Nothing Then
					If field.CalcOrderIndex <> 0 Then
						sortedKids.Add(field)
					End If
					FindKids(sortedKids, field.Kids)
				End If
			Next i
		End Sub
	End Class

End Namespace
