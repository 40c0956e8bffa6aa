Imports System
Imports System.Text
Imports System.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00008

	''' <summary>
	''' PDF Barcode Object Data Dictionary class.
	''' </summary>
	Friend Class PDFBarcodeObjectEx
		Inherits PDFImportedObject

		#Region "Constructor"
		' <summary>
		' Creates new empty instance of PDFBarcodeObjectEx class.
		' </summary>
		Public Sub New()
		End Sub
		#End Region

		#Region "Properties"
		' <summary>
		' Gets or sets caption of the barcode.
		' </summary>
		Public Property Caption() As String
			Get
				Return Me.captionText
			End Get
			Set
				Me.captionText = Value
			End Set
		End Property
		Private captionText As String = ""

		' <summary>
		' Gets or sets error correction level.
		' </summary>
		Public Property ECC() As Integer
			Get
				Return Me.eccLevel
			End Get
			Set
				Me.eccLevel = Value
			End Set
		End Property
		Private eccLevel As Integer = -1

		' <summary>
		' Gets or sets width of the barcode.
		' </summary>
		Public Property Width() As Single
			Get
				Return Me.widthValue
			End Get
			Set
				Me.widthValue = Value
			End Set
		End Property
		Private widthValue As Single = -1

		' <summary>
		' Gets or sets height of the barcode.
		' </summary>
		Public Property Height() As Single
			Get
				Return Me.heightValue
			End Get
			Set
				Me.heightValue = Value
			End Set
		End Property
		Private heightValue As Single = -1

		Public Property Resolution() As Single
			Get
				Return Me.resolutionValue
			End Get
			Set
				Me.resolutionValue = Value
			End Set
		End Property
		Private resolutionValue As Single = 300

		' <summary>
		' Gets or sets barcode type.
		' </summary>
		Public Property Symbology() As String
			Get
				Return Me.symbologyName
			End Get
			Set
				Me.symbologyName = Value
			End Set
		End Property
		Private symbologyName As String = ""

		' <summary>
		' Gets or sets barcode width of the module of the symbol.
		' </summary>
		Public Property XSymWidth() As Integer
			Get
				Return Me.xSymWidthValue
			End Get
			Set
				Me.xSymWidthValue = Value
			End Set
		End Property
		Private xSymWidthValue As Integer = -1

		' <summary>
		' Gets or sets height of the symbol relative to the module width. This value is used only in bar codes that have 
		' module with row of variable length (PDF 417 for example).
		' </summary>
		Public Property XSymHeight() As Integer
			Get
				Return Me.xSymHeightValue
			End Get
			Set
				Me.xSymHeightValue = Value
			End Set
		End Property
		Private xSymHeightValue As Integer = -1

		' <summary>
		' Gets or sets number of encoded data codewords per row.
		' </summary>
		Public Property CodewordsPerRow() As Integer
			Get
				Return Me.codewordsPerRowValue
			End Get
			Set
				Me.codewordsPerRowValue = Value
			End Set
		End Property
		Private codewordsPerRowValue As Integer = -1

		' <summary>
		' Gets or sets number of encoded columns.
		' </summary>
		Public Property CodewordColumns() As Integer
			Get
				Return Me.codewordColumnsValue
			End Get
			Set
				Me.codewordColumnsValue = Value
			End Set
		End Property
		Private codewordColumnsValue As Integer = -1

		' <summary>
		' Gets or sets number of encoded rows.
		' </summary>
		Public Property CodewordRows() As Integer
			Get
				Return Me.codewordRowsValue
			End Get
			Set
				Me.codewordRowsValue = Value
			End Set
		End Property
		Private codewordRowsValue As Integer = -1
		#End Region


		#Region "Methods"
		' <summary>
		' save object to stream
		' </summary>
		Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef totalObjects As Integer)
			' A repeated write to the same stream is skipped.
			If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is pdfStream Then
				Return
			End If
			MyBase.pdf4net_symbol00003(pdfStream, totalObjects)

			Dim pdfContent As New StringBuilder()
			' The resolution is 300 unless set, written like the width below.
			pdfContent.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /PaperMetaData" & vbLf & "/Version 1" & vbLf & "/Resolution {1:0.#####}" & vbLf, Me.objectID, Me.resolutionValue)

			' Symbology is inserted verbatim, so it must include its leading slash, e.g.
			' "/PDF417".
			If Me.symbologyName <> "" Then
				pdfContent.AppendFormat("/Symbology {0}" & vbLf, Me.symbologyName)
			End If
			' The caption is skipped when dwn reports it. Otherwise dwe formats it using the
			' document's security manager, this object's number and generation 0.
			If Not Global.pdf4net_symbol00001.pdf4net_symbol00009.dwn(Me.captionText) Then
				' Encoding.ASCII turns each non-ASCII character into "?" before dwe receives the
				' bytes.
				Dim captionStr As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwe(Me.document.SecurityManager, CInt(Me.objectID), 0, Encoding.ASCII.GetBytes(Me.captionText))
				pdfContent.AppendFormat("/Caption {0}" & vbLf, captionStr)
			End If
			' "0.#####" keeps at most five decimals and drops trailing zeros: 72.5 gives "72.5",
			' 100 gives "100", 0.1234567 gives "0.12346". An unset value is written as -1.
			pdfContent.AppendFormat(CultureInfo.InvariantCulture, "/Width {0:0.#####}" & vbLf, Me.widthValue)
			pdfContent.AppendFormat(CultureInfo.InvariantCulture, "/Height {0:0.#####}" & vbLf, Me.heightValue)
			pdfContent.AppendFormat("/XSymWidth {0}" & vbLf, Me.xSymWidthValue)
			' The comparison is exact and case-sensitive and includes the slash. These four
			' entries appear only for that symbology.
			If Me.symbologyName = "/PDF417" Then
				pdfContent.AppendFormat("/XSymHeight {0}" & vbLf, Me.xSymHeightValue)
				pdfContent.AppendFormat("/nCodeWordCol {0}" & vbLf, Me.codewordColumnsValue)
				pdfContent.AppendFormat("/nCodeWordRow {0}" & vbLf, Me.codewordRowsValue)
				pdfContent.AppendFormat("/ECC {0}" & vbLf, Me.eccLevel)
			End If
			pdfContent.Append(">>" & vbLf & "endobj" & vbLf)
			Me.writeStringToStream(pdfStream, pdfContent.ToString())
		End Sub

		' <summary>
		' save pdf object
		' </summary>
		' <param name="doc">pdf document</param>
		Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
			If Me.IsSaved(doc.GetSaveSessionID()) Then
				Return
			End If
		End Sub
		#End Region

	End Class
End Namespace
