' Emits a PDF content-stream transform: the six stored values become one "cm" operator, optionally
' preceded by "q" to save the graphics state. The base rendering step runs first, then the
' operator text is written to the same stream.
Imports GARSALIX.Components.PDF4NET.Graphics
Imports System.IO

Namespace pdf4net_symbol00006
	Friend Class PDFConcatMatrix
		Inherits PDFGraphic

		Private saveGraphicState As Boolean
		Private m11 As Single
		Private m12 As Single
		Private m21 As Single
		Private m22 As Single
		Private dx As Single
		Private dy As Single

		''' <summary>
		''' The arguments follow the PDF matrix order a b c d e f, where dx and dy are the
		''' translation.
		''' </summary>
		Public Sub New(ByVal m11 As Single, ByVal m12 As Single, ByVal m21 As Single, ByVal m22 As Single, ByVal dx As Single, ByVal dy As Single, ByVal saveGraphicState As Boolean)
			MyBase.New()
			Me.m11 = m11
			Me.m12 = m12
			Me.m21 = m21
			Me.m22 = m22
			Me.dx = dx
			Me.dy = dy
			Me.saveGraphicState = saveGraphicState
		End Sub

		Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef graphicCount As Integer)
			' A local zero is passed ByRef, so the base call cannot change the caller's graphicCount.
			Dim ignoredCount As Integer = 0
			MyBase.pdf4net_symbol00003(pdfStream, ignoredCount)
			Dim stringBuilder As System.Text.StringBuilder = New System.Text.StringBuilder(64)

			If Me.saveGraphicState Then
				' "q" pushes the graphics state so a matching "Q" can undo this transform.
				stringBuilder.Append("q" & vbLf)
			End If
			' The invariant culture keeps "." as the decimal separator in any locale. The format
			' prints at most ten decimals and drops trailing zeros, so 1.5 prints as "1.5" and 2
			' prints as "2".
			stringBuilder.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.##########} {1:0.##########} {2:0.##########} {3:0.##########} {4:0.##########} {5:0.##########} cm" & vbLf, Me.m11, Me.m12, Me.m21, Me.m22, Me.dx, Me.dy)
			writeStringToStream(pdfStream, stringBuilder.ToString)
		End Sub
	End Class
End Namespace
