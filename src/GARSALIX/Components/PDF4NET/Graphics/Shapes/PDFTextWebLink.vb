Imports System.IO
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
	''' <summary>
	''' Class for existing <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Text"/> adding as a web link operation to existing PDF document in <see cref="T:GARSALIX.Components.PDF4NET.PDFDocument"/>.
	''' </summary>
	<ComVisible(True)> _
	Public Class PDFTextWebLink
		Inherits PDFAreaWebLink
		''' <summary>
		''' Creates a new instance of <see cref="T:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink"/>.
		''' </summary>
		Public Sub New()
			' Always creates a PDFText, so the text properties never dereference a missing txt.
			Me.txt = New PDFText
		End Sub

		Private txt As PDFText

		''' <summary>
		''' Creates a new instance of <see cref="T:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink"/> object for appending <paramref name="text"/> to existing pdf document. Text will be with specified <paramref name="font"/> and will be aligned by vertical at point (x,y). 
		''' </summary>
		''' <param name="text">Text that will be used in <see cref="T:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink"/> for existing pdf content.</param>
		''' <param name="font">The <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Font"/> that will be used in drawing.</param>
		''' <param name="pen">The <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Pen"/> that will be used  to draw contour.</param>
		''' <param name="brush">The <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Brush"/>  that will be used to fill the text.</param>
		''' <param name="x">The x-coordinate of the origin of the text.</param>
		''' <param name="y">The y-coordinate of the origin of the text.</param>
		''' <param name="align">The value that determined how <paramref name="text"/> is aligned in with respect of the origin.</param>
		Public Sub New(ByVal url As String, ByVal text As String, ByVal font As PDFFont, ByVal pen As PDFPen, ByVal brush As PDFBrush, ByVal x As Single, ByVal y As Single, ByVal align As TextAlign, ByVal borderPen As PDFPen)
			' Width and height start at 0. The real link area is computed from the font and text
			' in pdf4net_symbol00007 just before writing.
			MyBase.New(url, x, y, 0, 0, borderPen)
			' The text starts at the same x and y that were handed to the base.
			Me.txt = New PDFText(text, font, pen, brush, x, y, 0, align)
		End Sub

		Friend ReadOnly Property Line() As PDFText
			Get
				Return txt
			End Get
		End Property

		''' <summary>
		''' Gets or sets a <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Font"/> objects used to draw the text.
		''' </summary>
		Public Property Font() As PDFFont
			Get
				Return txt.Font
			End Get
			Set(ByVal value As PDFFont)
				txt.Font = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets a <see cref="T:GARSALIX.Components.PDF4NET.Graphics.TextAlign"/> value that determined how text is aligned in with respect of the location <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.X"/> and <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Y"/>.
		''' </summary>
		Public Property TextAlign() As TextAlign
			Get
				Return txt.Align
			End Get
			Set(ByVal value As TextAlign)
				txt.Align = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets a text that will be shown as a web link to existing pdf content.
		''' </summary>
		Public Property Text() As String
			Get
				Return txt.Text
			End Get
			Set(ByVal value As String)
				txt.Text = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the x-coordinate of the origin of the text.
		''' </summary>
		Public Shadows Property X() As Single
			Get
				Return pointsList(0).X
			End Get
			Set(ByVal value As Single)
				' Both the text and pointsList(0) are set so they stay equal. The getter, and with
				' it the area calculation, reads only pointsList(0).
				txt.X = value
				pointsList(0).X = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the y-coordinate of the origin of the textl.
		''' </summary>
		Public Shadows Property Y() As Single
			Get
				Return pointsList(0).Y
			End Get
			Set(ByVal value As Single)
				txt.Y = value
				pointsList(0).Y = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Pen"/> that is used to draw text 
		''' </summary>
		Public Property Pen() As PDFPen
			Get
				Return txt.Pen
			End Get
			Set(ByVal value As PDFPen)
				txt.Pen = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets <see cref="P:GARSALIX.Components.PDF4NET.Graphics.Shapes.PDFTextWebLink.Brush"/> that is used to fill region text
		''' </summary>
		Public Property Brush() As PDFBrush
			Get
				Return txt.Brush
			End Get
			Set(ByVal value As PDFBrush)
				txt.Brush = value
			End Set
		End Property

		''' <summary>
		''' The area is recomputed on every write, so Text, Font, TextAlign, X or Y changed after
		''' construction are all reflected in the link rectangle.
		''' </summary>
		Friend Overrides Sub RenderLinkObject(ByVal stream As Stream, ByRef pageId As Integer)
			Me.pdf4net_symbol00007()
			MyBase.RenderLinkObject(stream, pageId)
		End Sub

		''' <summary>
		''' Fits the link rectangle to the text. The alignment checks are independent, so when
		''' several flags match, the last one checked wins: Bottom over Middle over Top, and Right
		''' over Center over Left. If no flag matches, the offset stays 0, the same as Top or Left.
		''' </summary>
		Friend Overrides Sub pdf4net_symbol00007()
			Dim dx As Single = 0.0F
			Dim dy As Single = 0.0F

			Dim centerPoint As PDFPoint = New PDFPoint(Me.X, Me.Y)
			' Height depends on the font alone, so it does not change with the text. The width
			' below depends on both font and text.
			Dim textHeight As Single = pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00002(Me.Font)
			If (Me.TextAlign And TextAlign.Top) = TextAlign.Top Then
				dy = 0
			End If

			If (Me.TextAlign And TextAlign.Middle) = TextAlign.Middle Then
				dy = textHeight / 2
			End If

			If (Me.TextAlign And TextAlign.Bottom) = TextAlign.Bottom Then
				dy = textHeight
			End If

			Dim textWidth As Single = pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00001(Me.Font, Me.Text)
			If (Me.TextAlign And TextAlign.Left) = TextAlign.Left Then
				dx = 0
			End If
			If (Me.TextAlign And TextAlign.Center) = TextAlign.Center Then
				dx = textWidth / 2
			End If

			If (Me.TextAlign And TextAlign.Right) = TextAlign.Right Then
				dx = textWidth
			End If

			' Needs ownerCanvas to be set. Offsets and sizes are divided by the ToPDFUnitX/Y
			' result for 1.0F. For example, a text 120 wide with CenterHAlign and a factor of 2
			' gives dx = 60, Left = X - 30 and Width = 60.
			Left = X - dx / ownerCanvas.LogicalUnit.ToPDFUnitX(1.0F)
			Top = Y - dy / ownerCanvas.LogicalUnit.ToPDFUnitY(1.0F)
			Width = textWidth / ownerCanvas.LogicalUnit.ToPDFUnitX(1.0F)
			Height = textHeight / ownerCanvas.LogicalUnit.ToPDFUnitY(1.0F)
		End Sub
	End Class
End Namespace
