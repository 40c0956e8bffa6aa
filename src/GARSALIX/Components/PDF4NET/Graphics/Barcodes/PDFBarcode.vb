Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

	''' <summary>
	''' Describes a barcode component.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public MustInherit Class PDFBarcode
		Inherits PDFObject

		#Region "Fields"

		''' <summary>
		''' BasicCanvas must be assigned before rendering, because every bar and text call draws
		''' through this object's PDF canvas.
		''' </summary>
		Friend canvas As New pdf4net_symbol00009.BarcodeCanvas

		Protected m_left As Single, m_top As Single
		Protected m_backColor As New PDFColor(255, 255, 255)
		Protected m_barColor As New PDFColor(0, 0, 0)
		Protected m_textColor As New PDFColor(0, 0, 0)
		Protected m_data As String
		Protected m_leftQuietZone As Single
		Protected m_rightQuietZone As Single
		Protected m_topQuietZone As Single
		Protected m_bottomQuietZone As Single
		Protected m_xDimension As Single = 0.864F
		Protected m_yDimension As Single = 40F

		#End Region

		Public Sub New()
			Me.m_leftQuietZone = 2
			Me.m_rightQuietZone = 2
			Me.m_topQuietZone = 2
			Me.m_bottomQuietZone = 2
		End Sub

		Friend Property BasicCanvas() As PDFBasicCanvas
			Get
				Return Me.canvas.Canvas
			End Get
			Set(ByVal value As PDFBasicCanvas)
				Me.canvas.Canvas = value
			End Set
		End Property


		''' <summary>
		''' Gets or sets the X coordinate for the top-left corner of the barcode.
		''' </summary>
		Public Property Left() As Single
			Get
				Return Me.m_left
			End Get
			Set(ByVal Value As Single)
				Me.m_left = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the Y coordinate for the top-left corner of the barcode.
		''' </summary>
		Public Property Top() As Single
			Get
				Return Me.m_top
			End Get
			Set(ByVal Value As Single)
				Me.m_top = Value
			End Set
		End Property

		''' <summary>
		''' Gets the width of the barcode.
		''' </summary>
		Public ReadOnly Property Width() As Single
			Get
				' Width and Height are 0 unless a derived class overrides GetActualWidth and
				' GetActualHeight.
				Return Me.GetActualWidth
			End Get
		End Property

		''' <summary>
		''' Gets the height of the barcode.
		''' </summary>
		Public ReadOnly Property Height() As Single
			Get
				Return Me.GetActualHeight
			End Get
		End Property

		''' <summary>
		''' Sets or gets the top-left corner of the barcode,
		''' without altering the width or height of the barcode.
		''' </summary>
		Public Property Position() As System.Drawing.PointF
			Get
				Return New System.Drawing.PointF(Me.m_left, Me.m_top)
			End Get
			Set(ByVal Value As System.Drawing.PointF)
				Me.m_left = Value.X
				Me.m_top = Value.Y
			End Set
		End Property

		''' <summary>
		''' Gets the width and height of the barcode.
		''' </summary>
		Public ReadOnly Property Size() As System.Drawing.SizeF
			Get
				Return New System.Drawing.SizeF(Me.Width, Me.Height)
			End Get
		End Property

		''' <summary>
		''' Gets the rectangle of the barcode.
		''' </summary>
		Public ReadOnly Property Rectangle() As System.Drawing.RectangleF
			Get
				Return New System.Drawing.RectangleF(Me.m_left, Me.m_top, Me.Width, Me.Height)
			End Get
		End Property

		''' <summary>
		''' Gets or sets the backcolor of barcode.
		''' </summary>
		''' <remarks>
		''' The default barcode back color is a solid White.
		''' </remarks>
		Public Property BackColor() As PDFColor
			Get
				Return Me.m_backColor
			End Get
			Set(ByVal Value As PDFColor)
				Me.m_backColor = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the barcode bar color.
		''' </summary>
		''' <remarks>
		''' The default barcode bar color is a solid Black.
		''' </remarks>
		Public Property BarColor() As PDFColor
			Get
				Return Me.m_barColor
			End Get
			Set(ByVal Value As PDFColor)
				Me.m_barColor = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the barcode human-readable text color.
		''' </summary>
		''' <remarks>
		''' The default barcode human-readable text color is a solid Black.
		''' </remarks>
		Public Property TextColor() As PDFColor
			Get
				Return Me.m_textColor
			End Get
			Set(ByVal Value As PDFColor)
				Me.m_textColor = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the barcode data.
		''' </summary>
		Public Property Data() As String
			Get
				Return Me.m_data
			End Get
			Set(ByVal Value As String)
				' A rejected value throws and leaves the previous data in place; the base check
				' accepts any string, Nothing included.
				If Not Me.ValidateData(Value) Then
					Throw New ArgumentOutOfRangeException("Data", Value, "Data contains characters that are not accepted by the barcode specification or the data does not have the required length.")
				End If
				Me.m_data = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the left quiet zone.
		''' </summary>
		Public Property LeftQuietZone() As Single
			Get
				Return Me.m_leftQuietZone
			End Get
			Set(ByVal Value As Single)
				Me.m_leftQuietZone = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the right quiet zone.
		''' </summary>
		Public Property RightQuietZone() As Single
			Get
				Return Me.m_rightQuietZone
			End Get
			Set(ByVal Value As Single)
				Me.m_rightQuietZone = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the top quiet zone.
		''' </summary>
		Public Property TopQuietZone() As Single
			Get
				Return Me.m_topQuietZone
			End Get
			Set(ByVal Value As Single)
				Me.m_topQuietZone = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the bottom quiet zone.
		''' </summary>
		Public Property BottomQuietZone() As Single
			Get
				Return Me.m_bottomQuietZone
			End Get
			Set(ByVal Value As Single)
				Me.m_bottomQuietZone = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the width of the narrow bar.
		''' </summary>
		Public Property XDimension() As Single
			Get
				Return Me.m_xDimension
			End Get
			Set(ByVal Value As Single)
				' Zero and negative values are rejected because every bar is drawn as a multiple
				' of this width.
				If Value <= 0 Then
					Throw New ArgumentOutOfRangeException("XDimension", "XDimension can not be less than or equal to zero.")
				End If
				Me.m_xDimension = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the height of the barcode.
		''' </summary>
		Public Overridable Property YDimension() As Single
			Get
				Return Me.m_yDimension
			End Get
			Set(ByVal Value As Single)
				If Value <= 0 Then
					Throw New ArgumentOutOfRangeException("YDimension", "YDimension can not be less than or equal to zero.")
				End If
				Me.m_yDimension = Value
			End Set
		End Property

		''' <summary>
		''' Initializes barcode properties.
		''' </summary>
		Protected Overridable Sub Initialize()

		End Sub

		''' <summary>
		''' Gets the barcode rendered width.
		''' </summary>
		Protected Overridable Function GetActualWidth() As Single
			Return 0
		End Function

		''' <summary>
		''' Gets the barcode rendered height.
		''' </summary>
		Protected Overridable Function GetActualHeight() As Single
			Return 0
		End Function

		''' <summary>
		''' Validates the data is acceptable for this barcode type.
		''' </summary>
		Protected Friend Overridable Function ValidateData(ByVal rawData As String) As Boolean
			Return True
		End Function

		''' <summary>
		''' Renders the barcode.
		''' </summary>
		Protected Friend Overridable Sub Render()

		End Sub

		Friend Overridable Function RenderCharacter(ByVal c As Char, ByVal x As Single, ByVal y As Single, ByVal desiredWidth As Single, ByVal desiredHeight As Single) As Single
			Return 0F
		End Function

		''' <summary>
		''' Renders the bars whose widths are given in the bars array, returns the actual rendered width.
		''' </summary>
		Protected Friend Function RenderBars(ByVal bars() As Byte, ByVal left As Single, ByVal top As Single, ByVal barWidth As Single, ByVal barHeight As Single, ByVal evenIsBar As Boolean) As Single
			' Widths are multiples of barWidth and alternate bar, space, bar; evenIsBar says
			' whether element 0 is a bar. Spaces only advance the position and are never painted.
			' Example: {1, 2, 1} with barWidth 0.864 paints bars at offsets 0 and 2.592 and
			' returns 3.456.
			Dim startX As Single = left
			Dim bar As Boolean = evenIsBar
			Dim i As Integer

			For i = 0 To bars.Length - 1
				If bar Then
					Me.canvas.FillRectangle(left, top, bars(i) * barWidth, barHeight, Me.m_barColor)
				End If
				left += bars(i) * barWidth
				bar = Not bar
			Next

			'  The width of the rendered barcode
			Return left - startX
		End Function

		''' <summary>
		''' Splits the low bitCount bits of bitCode into runs of equal bits. Bits are read from the
		''' least significant end and the array is filled from its back, so the most significant run
		''' comes first and the stop bar, if any, comes last. barCount must equal the number of
		''' runs: fewer runs than that leave zero widths at the front, and more run past index 0.
		''' Example: bitCode 13 (1101), bitCount 4 and barCount 3 give {2, 1, 1}.
		''' </summary>
		Protected Friend Function GetBarsArray(ByVal bitCode As Integer, ByVal bitCount As Byte, ByVal barCount As Integer, ByVal stopBarWidth As Byte) As Byte()
			Dim bars() As Byte = CType(System.Array.CreateInstance(GetType(Byte), If(stopBarWidth > 0, barCount + 1, barCount)), Byte())
			Dim i As Integer = bars.Length - 1
			If stopBarWidth > 0 Then
				bars(i) = stopBarWidth
				i -= 1
			End If
			Dim width As Byte = 0
			' Starting with the value of bit 0 makes the first iteration extend the run instead of
			' closing an empty one.
			Dim bar As Integer = bitCode And 1

            For k As Integer = 0 To bitCount - 1
                Dim b As Integer = (bitCode >> k) And 1
                If (b = bar) Then
                    width = width + 1
                Else
                    bars(i) = width
                    i = i - 1
                    width = 1
                End If
                bar = b
            Next k
			' The last run is never closed inside the loop, so it is written here; with bitCount 0
			' this stores a width of 0.
			bars(i) = width
			Return bars
		End Function


	End Class

    ''' <summary>
    ''' Describes a bidimensional barcode component.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class PDFBidimensionalBarcode
        Inherits PDFBarcode
        Protected m_alternateData() As Byte

        ''' <summary>
        ''' Runs after the base constructor, so the 0.864 width and the quiet zones of 2 stay, while
        ''' the height drops from 40 to 9.
        ''' </summary>
        Public Sub New()
            Me.m_data = Nothing
            Me.m_xDimension = 0.864F
            Me.m_yDimension = 9F
        End Sub


        ''' <summary>
        ''' Gets or sets the barcode data as raw bytes.
        ''' </summary>
        Public Property AlternateData() As Byte()
            Get
                Return m_alternateData
            End Get
            Set(ByVal Value As Byte())
                m_alternateData = Value
            End Set
        End Property

        ''' <summary>
        ''' Raw bytes win over Data whenever both are set. Text goes through the single-byte
        ''' windows-1252 code page, so each character becomes exactly one byte. Returns Nothing when
        ''' neither is set, and the encoders pass Nothing straight back.
        ''' </summary>
        Protected Function GetData() As Byte()
            If Not (Me.m_alternateData Is Nothing) Then
                Return Me.m_alternateData
            ElseIf Not (Me.m_data Is Nothing) Then
                Return System.Text.Encoding.GetEncoding("windows-1252").GetBytes(Me.m_data)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Validates the data is acceptable for this barcode type.
        ''' </summary>
        Protected Friend Overrides Function ValidateData(ByVal rawData As String) As Boolean
            ' Any string is accepted here, Nothing included; the numeric encoder can still reject
            ' the data later by throwing BarcodeEncodingException.
            Return True
        End Function

    End Class
End Namespace
