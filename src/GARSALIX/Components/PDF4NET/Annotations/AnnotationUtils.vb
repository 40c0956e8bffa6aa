Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Security
Imports GARSALIX.Components.PDF4NET.Util

Namespace GARSALIX.Components.PDF4NET.Annotations

	''' <summary>
	''' The string, date and rectangle helpers that the annotation and action classes call, under
	''' the names each of them uses. Text is encoded by PdfCore.PdfUtils, strings are written by
	''' PdfUtils.EncryptString and rectangles are mapped by PDFUtil.
	''' </summary>
	Friend Class PDFCommon

		''' <summary>
		''' The bytes as a PDF string: a literal string, or a hex string encrypted with the
		''' object's key when securityManager is set. Example: "A(B" gives (A\(B).
		''' </summary>
		Friend Shared Function EncryptStringIfNeeded(ByVal securityManager As PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
			Return GARSALIX.Components.PDF4NET.PdfUtils.EncryptString(securityManager, objectNumber, generation, data)
		End Function

		''' <summary>
		''' Windows-1252 bytes, or FE FF and UTF-16BE when a character is above 255.
		''' </summary>
		Friend Shared Function EncodeText(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		''' <summary>
		''' One windows-1252 byte per character, for text that needs no Unicode.
		''' </summary>
		Friend Shared Function AnsiBytes(ByVal text As String) As Byte()
			Return Encoding.GetEncoding("windows-1252").GetBytes(text)
		End Function

		Friend Shared Function AdjustRotation(ByVal rect As RectangleF, ByVal page As PDFPage, ByVal rotation As Integer) As PDFRect
			Return PDFUtil.MapRectangle(rect, page, rotation)
		End Function

		Friend Shared Function IsNullOrEmpty(ByVal text As String) As Boolean
			Return String.IsNullOrEmpty(text)
		End Function
	End Class

	''' <summary>
	''' The date form of PDF: D:YYYYMMDDHHmmSS with the local offset.
	''' </summary>
	Friend Class PDFDateOperations
		Friend Shared Shadows Function ToString(ByVal value As DateTime) As String
			Return PdfCore.PdfUtils.FormatPdfDate(value)
		End Function
	End Class

	Friend Class PDFDateConverter
		Friend Shared Function ConvertDateTime(ByVal value As DateTime) As String
			Return PdfCore.PdfUtils.FormatPdfDate(value)
		End Function
	End Class

	Friend Class PDFUtils
		Friend Shared Function checkPDFStringSpecialChar(ByVal securityManager As PDFSecurityManager, ByVal objectNumber As Long, ByVal generation As Integer, ByVal data As Byte()) As String
			Return PDFCommon.EncryptStringIfNeeded(securityManager, CInt(objectNumber), generation, data)
		End Function

		Friend Shared Function checkStringUnicode(ByVal text As String) As Boolean
			Return PdfCore.PdfUtils.IsUnicode(text)
		End Function

		Friend Shared Function toByteAddedFE(ByVal text As String) As Byte()
			Return PDFCommon.AnsiBytes(text)
		End Function

		Friend Shared Function getPDFTextBytes(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		Friend Shared Function getDatePDFFormat(ByVal value As DateTime) As String
			Return PdfCore.PdfUtils.FormatPdfDate(value)
		End Function

		Friend Shared Function MapRectToAnnotation(ByVal rect As RectangleF, ByVal page As PDFPage, ByVal rotation As Integer) As PDFRect
			Return PDFUtil.MapRectangle(rect, page, rotation)
		End Function

		Friend Shared Function MapPointToAnnotation(ByVal point As PointF, ByVal page As PDFPage) As PointF
			Return PDFUtil.MapPoint(point, page)
		End Function
	End Class

	Friend Class UtilMethods
		Friend Shared Function EncryptString(ByVal securityManager As PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
			Return PDFCommon.EncryptStringIfNeeded(securityManager, objectNumber, generation, data)
		End Function

		Friend Shared Function NeedUnicode(ByVal text As String) As Boolean
			Return PdfCore.PdfUtils.IsUnicode(text)
		End Function

		Friend Shared Function EncodeData(ByVal text As String) As Byte()
			Return PDFCommon.AnsiBytes(text)
		End Function

		Friend Shared Function EncodeTextData(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		''' <summary>
		''' The text of a PDF name without its slash, delimiters and spaces written as #xx.
		''' </summary>
		Friend Shared Function EncodeName(ByVal name As String) As String
			Return PDFUtil.ToPDFString(name)
		End Function

		Friend Shared Function ConvertRectangle(ByVal rect As RectangleF, ByVal page As PDFPage, ByVal rotation As Integer) As PDFRect
			Return PDFUtil.MapRectangle(rect, page, rotation)
		End Function
	End Class

	Friend Class PdfObjectsTool
		Friend Shared Function GetEncryptedString(ByVal securityManager As PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
			Return PDFCommon.EncryptStringIfNeeded(securityManager, objectNumber, generation, data)
		End Function

		Friend Shared Function GetEncryptedTextString(ByVal securityManager As PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
			Return PDFCommon.EncryptStringIfNeeded(securityManager, objectNumber, generation, data)
		End Function

		Friend Shared Function StringToByteArray(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		Friend Shared Function GetRectangleValue(ByVal rect As RectangleF, ByVal page As PDFPage, ByVal rotation As Integer) As PDFRect
			Return PDFUtil.MapRectangle(rect, page, rotation)
		End Function
	End Class

	Friend Class PdfTextTool
		Friend Shared Function TextToByteArray(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		Friend Shared Function FormatDate(ByVal value As DateTime) As String
			Return PdfCore.PdfUtils.FormatPdfDate(value)
		End Function
	End Class

	''' <summary>
	''' PDF dates (D:YYYYMMDDHHmmSSOHH'mm') read into local time; DateTime.MinValue for none.
	''' </summary>
	Friend Class DateUtils
		Friend Shared Function ParseDate(ByVal text As String) As DateTime
			Return PdfCore.PdfUtils.ParsePdfDate(text)
		End Function
	End Class

	''' <summary>
	''' What the annotations' import takes from an annotation copied from a source file.
	''' </summary>
	Friend Class ImportUtils

		''' <summary>
		''' The rectangle "[llx lly urx ury]" of a source annotation as the annotation classes
		''' keep it: from the top left corner of the page, in points. On an imported page the
		''' crop box is the page.
		''' </summary>
		Friend Shared Function ImportRect(ByVal rect As String, ByVal page As PDFPage) As RectangleF
			Dim llx As Single, lly As Single, urx As Single, ury As Single
			pdf4net_symbol000011.PDFSyntacticParser.ParseRectangle(Encoding.ASCII.GetBytes(rect), llx, lly, urx, ury)
			Dim left As Single = Math.Min(llx, urx), right As Single = Math.Max(llx, urx)
			Dim bottom As Single = Math.Min(lly, ury), top As Single = Math.Max(lly, ury)
			Dim offsetX As Single = 0, offsetY As Single = 0
			Dim pageHeight As Single = page.Height
			Dim importedPage As PDFFile.PDFImportedPage = TryCast(page, PDFFile.PDFImportedPage)
			If importedPage IsNot Nothing AndAlso importedPage.CropBox IsNot Nothing Then
				offsetX = importedPage.CropBox.LLX
				offsetY = importedPage.CropBox.LLY
				pageHeight = importedPage.CropBox.URY - importedPage.CropBox.LLY
			End If
			Return New RectangleF(left - offsetX, pageHeight - (top - offsetY), right - left, top - bottom)
		End Function

		''' <summary>
		''' The content of an appearance stream copied from a source file, with its resources and
		''' its /BBox as the box it draws in, as a form takes imported content.
		''' </summary>
		Friend Shared Function ImportContent(ByVal appearance As PDFFile.PDFImportedAppearanceStream) As PDFFile.PDFImportedContent
			Dim content As New PDFFile.PDFImportedContent()
			Dim data As New GARSALIX.Components.PDF4NET.PDFStream()
			data.contents = appearance.Content
			content.ContentStreams = New ArrayList()
			content.ContentStreams.Add(data)
			If appearance.SourceFile IsNot Nothing Then
				content.Resources = appearance.SourceFile.ImportResources(appearance.GetEntry("/Resources"))
			End If
			Dim llx As Single, lly As Single, urx As Single, ury As Single
			Dim bbox As Byte() = appearance.GetEntry("/BBox")
			If bbox IsNot Nothing Then pdf4net_symbol000011.PDFSyntacticParser.ParseRectangle(bbox, llx, lly, urx, ury)
			content.MediaBox = New PDFRect(llx, lly, urx, ury)
			content.CropBox = New PDFRect(llx, lly, urx, ury)
			content.FixClipBox()
			Return content
		End Function

		''' <summary>
		''' The bytes of data from start on.
		''' </summary>
		Friend Shared Function ExtractBytes(ByVal data As Byte(), ByVal start As Integer) As Byte()
			If data Is Nothing Then Return Nothing
			Dim result As Byte() = New Byte(Math.Max(0, data.Length - start) - 1) {}
			Array.Copy(data, start, result, 0, result.Length)
			Return result
		End Function

		''' <summary>
		''' The fill color a default appearance string sets with g, rg or k, such as
		''' "0 0 1 rg /Helv 12 Tf"; ArgumentException when it sets none.
		''' </summary>
		Friend Shared Function ParseDAColor(ByVal defaultAppearance As String) As PDFColor
			Dim tokens As String() = defaultAppearance.Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
			For i As Integer = tokens.Length - 1 To 0 Step -1
				Dim count As Integer = 0
				Select Case tokens(i)
					Case "g"
						count = 1
					Case "rg"
						count = 3
					Case "k"
						count = 4
				End Select
				If count > 0 AndAlso i >= count Then
					Return PDFColor.CreateColorFromComponents("[" & String.Join(" ", tokens, i - count, count) & "]")
				End If
			Next
			Throw New ArgumentException("The default appearance sets no color.", "defaultAppearance")
		End Function
	End Class

	''' <summary>
	''' Line break written between the entries of an annotation dictionary.
	''' </summary>
	Friend Module AnnotationConstants
		Friend Const constNewLine As String = vbLf
	End Module

End Namespace

Namespace GARSALIX.Components.PDF4NET.Actions

	''' <summary>
	''' Text of the bytes of a PDF string or stream: UTF-16 behind a byte order mark, else
	''' windows-1252.
	''' </summary>
	Friend Class PDFEncoding
		Friend Shared Function ConvertToString(ByVal data As Byte()) As String
			Return PdfCore.PdfUtils.DecodeText(data)
		End Function
	End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.Util

	''' <summary>
	''' The members that the free text, line, link and markup annotations call on PDFUtil.
	''' </summary>
	Partial Friend Class PDFUtil

		Friend Shared Function IsUnicode(ByVal text As String) As Boolean
			Return PdfCore.PdfUtils.IsUnicode(text)
		End Function

		Friend Shared Function IsNothing(ByVal text As String) As Boolean
			Return String.IsNullOrEmpty(text)
		End Function

		Friend Shared Function EncodeTextString(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		''' <summary>
		''' One windows-1252 byte per character; the hex form of the string needs no escapes.
		''' </summary>
		Friend Shared Function EscapeString(ByVal text As String) As Byte()
			Return Encoding.GetEncoding("windows-1252").GetBytes(text)
		End Function

		Friend Shared Function EscapedStringToPDFString(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, ByVal objectNumber As Long, ByVal generation As Integer, ByVal data As Byte()) As String
			Return GARSALIX.Components.PDF4NET.Annotations.PDFCommon.EncryptStringIfNeeded(securityManager, CInt(objectNumber), generation, data)
		End Function

		Friend Shared Function EscapedTextToPDFString(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, ByVal objectNumber As Long, ByVal generation As Integer, ByVal data As Byte()) As String
			Return GARSALIX.Components.PDF4NET.Annotations.PDFCommon.EncryptStringIfNeeded(securityManager, CInt(objectNumber), generation, data)
		End Function

		Friend Shared Function GetRect(ByVal rect As RectangleF, ByVal page As PDFPage, ByVal rotation As Integer) As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFRect
			Return MapRectangle(rect, page, rotation)
		End Function
	End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.IO

	''' <summary>
	''' Text helpers of the free text and line annotations.
	''' </summary>
	Friend Class PDFTextUtil
		Friend Shared Function EscapeText(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function

		Friend Shared Function FormatDate(ByVal value As DateTime) As String
			Return PdfCore.PdfUtils.FormatPdfDate(value)
		End Function
	End Class

	''' <summary>
	''' Text to the bytes of a PDF string, for the URI, submit and reset form actions.
	''' </summary>
	Friend Class PDFEncodingManager
		Friend Shared Function StringToPDF(ByVal text As String) As Byte()
			Return Encoding.GetEncoding("windows-1252").GetBytes(text)
		End Function

		Friend Shared Function UnicodeToPDF(ByVal text As String) As Byte()
			Return PdfCore.PdfUtils.EncodeText(text)
		End Function
	End Class

End Namespace

Namespace PDF4NET.Security

	''' <summary>
	''' String encryption of the hide, launch and remote go-to actions.
	''' </summary>
	Friend Class RC4Encryptor
		Friend Shared Function EncryptText(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
			Return GARSALIX.Components.PDF4NET.Annotations.PDFCommon.EncryptStringIfNeeded(securityManager, objectNumber, generation, data)
		End Function

		Friend Shared Function ToAnsi(ByVal text As String) As Byte()
			Return Encoding.GetEncoding("windows-1252").GetBytes(text)
		End Function
	End Class

End Namespace

Namespace pdf4net

	''' <summary>
	''' Helpers of the movie and popup annotations.
	''' </summary>
	Friend Class Helpers
		Friend Shared Function ConvertStringToString(ByVal securityManager As GARSALIX.Components.PDF4NET.Security.PDFSecurityManager, ByVal objectNumber As Integer, ByVal generation As Integer, ByVal data As Byte()) As String
			Return GARSALIX.Components.PDF4NET.Annotations.PDFCommon.EncryptStringIfNeeded(securityManager, objectNumber, generation, data)
		End Function

		Friend Shared Function IsUnicode(ByVal text As String) As Boolean
			Return PdfCore.PdfUtils.IsUnicode(text)
		End Function

		Friend Shared Function GetBytesFromStringLiteral(ByVal text As String) As Byte()
			Return Encoding.GetEncoding("windows-1252").GetBytes(text)
		End Function

		Friend Shared Function TranslateRectangle(ByVal rect As RectangleF, ByVal page As GARSALIX.Components.PDF4NET.PDFPage, ByVal rotation As Integer) As GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFRect
			Return GARSALIX.Components.PDF4NET.Util.PDFUtil.MapRectangle(rect, page, rotation)
		End Function

		Friend Shared Sub WriteString(ByVal stream As Stream, ByVal text As String, ByVal encoding As Encoding)
			GARSALIX.Components.PDF4NET.Util.PDFUtil.WriteToStream(stream, text, encoding)
		End Sub
	End Class

End Namespace

Namespace PdfStreams

	Friend Class PDFDateHelper
		Friend Shared Function PDFDateStringFromDate(ByVal value As DateTime) As String
			Return PdfCore.PdfUtils.FormatPdfDate(value)
		End Function
	End Class

End Namespace
