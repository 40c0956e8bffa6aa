Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Security
Imports GARSALIX.Components.PDF4NET.Util

Namespace GARSALIX.Components.PDF4NET.Annotations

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
			data.contents = appearance.DecodeBytes()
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
