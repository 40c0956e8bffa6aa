' Turns barcode data into DataMatrix codewords and module positions, and draws bars and text onto
' a PDF canvas. PDFBarcode keeps a BarcodeCanvas and sends its bar fills through it, so the
' canvas's Canvas property must be assigned before any drawing call. The three encoders are
' independent of each other: each maps a byte array to codewords and returns Nothing for Nothing
' input. DataMatrixPlacement keeps the grid size and cell map in instance fields that each
' GetPlacement call replaces. The two symbol-info classes are read-only records fixed at
' construction, and their derived properties compute region and data sizes on demand.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.Barcodes

Namespace pdf4net_symbol00009

	''' <summary>
	'''     Draws barcode lines, bars and text on a PDF canvas.
	''' </summary>
	Friend Class BarcodeCanvas
		''' <summary>
		''' Every drawing method uses this field without a check, so a call made before Canvas is
		''' set fails with a NullReferenceException.
		''' </summary>
		Private basicCanvas As PDFBasicCanvas

		Public Property Canvas() As PDFBasicCanvas
			Get
				Return Me.basicCanvas
			End Get
			Set(ByVal value As PDFBasicCanvas)
				Me.basicCanvas = value
			End Set
		End Property

		Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal color As PDFColor)
			' The line width is fixed at 0.3, whatever the bar width is.
			Dim pen As New PDFPen(color, 0.3F)
			Me.basicCanvas.DrawLine(pen, x1, y1, x2, y2)
		End Sub

		Public Sub FillRectangle(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal color As PDFColor)
			' A zero entry in RenderBars' bars array gives width 0 here, and nothing is drawn for
			' it. Every other width, including a negative one, is passed on.
			If width = 0F Then
				Return
			End If
			Dim brush As New PDFBrush(color)
			Me.basicCanvas.DrawRectangle2(brush, x, y, width, height)
		End Sub

		''' <summary>
		''' Draws text at one of the nine TextAlign anchors inside the box x, y, width, height. It
		''' first paints a background rectangle textWidth wide and one font size tall, and an align
		''' value outside those nine draws nothing.
		''' </summary>
		Public Sub DrawText(ByVal text As String, ByVal font As PDFFont, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal textWidth As Single, ByVal align As TextAlign, ByVal textColor As PDFColor, ByVal backColor As PDFColor)
			Dim textBrush As New PDFBrush(textColor)
			' The background brush stays Nothing when no back color is given, and it is passed to
			' DrawRectangle2 as is.
			Dim backBrush As PDFBrush = Nothing
			If backColor IsNot Nothing Then
				backBrush = New PDFBrush(backColor)
			End If
			' The font size is used both as the background height and as the offset for vertical
			' placement.
			Dim fontSize As Single = font.Size

			If align = TextAlign.TopLeft Then
				Me.basicCanvas.DrawRectangle2(backBrush, x, y, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x, y, 0F, align)
			End If
			' Centered cases put the text anchor at x + width / 2 and center the background on it.
			' With x 10, width 100 and textWidth 40, the anchor is at 60 and the background spans
			' 40 to 80.
			If align = TextAlign.TopCenter Then
				Me.basicCanvas.DrawRectangle2(backBrush, x + width / 2.0F - textWidth / 2.0F, y, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x + width / 2.0F, y, 0F, align)
			End If
			If align = TextAlign.TopRight Then
				Me.basicCanvas.DrawRectangle2(backBrush, x + width - textWidth, y, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x + width, y, 0F, align)
			End If
			If align = TextAlign.MiddleLeft Then
				Me.basicCanvas.DrawRectangle2(backBrush, x, y + height / 2.0F - fontSize / 2.0F, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x, y + height / 2.0F, 0F, align)
			End If
			' Middle cases center vertically: y 0, height 50 and font size 10 put the anchor at 25
			' and the background from 20 to 30.
			If align = TextAlign.MiddleCenter Then
				Me.basicCanvas.DrawRectangle2(backBrush, x + width / 2.0F - textWidth / 2.0F, y + height / 2.0F - fontSize / 2.0F, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x + width / 2.0F, y + height / 2.0F, 0F, align)
			End If
			If align = TextAlign.MiddleRight Then
				Me.basicCanvas.DrawRectangle2(backBrush, x + width - textWidth, y + height / 2.0F - fontSize / 2.0F, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x + width, y + height / 2.0F, 0F, align)
			End If
			' Bottom cases put the background in the last font size of the box, with the anchor
			' one tenth of the font size above the bottom. With y 0, height 50 and size 10, the
			' background spans 40 to 50 and the anchor is at 49.
			If align = TextAlign.BottomLeft Then
				Me.basicCanvas.DrawRectangle2(backBrush, x, y + height - fontSize, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x, y + height - fontSize * 0.1F, 0F, align)
			End If
			If align = TextAlign.BottomCenter Then
				Me.basicCanvas.DrawRectangle2(backBrush, x + width / 2.0F - textWidth / 2.0F, y + height - fontSize, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x + width / 2.0F, y + height - fontSize * 0.1F, 0F, align)
			End If
			If align = TextAlign.BottomRight Then
				Me.basicCanvas.DrawRectangle2(backBrush, x + width - textWidth, y + height - fontSize, textWidth, fontSize)
				Me.basicCanvas.DrawText(text, font, CType(Nothing, PDFPen), textBrush, x + width, y + height - fontSize * 0.1F, 0F, align)
			End If
		End Sub
	End Class

End Namespace

Namespace pdf4net_symbol00001

	''' <summary>
	'''     Encodes data using DataMatrix ASCII encodation.
	''' </summary>
	Friend Class DataMatrixAsciiEncoder
		Inherits pdf4net_symbol00005

		Friend Sub New()
		End Sub

		''' <summary>
		''' Encodes a data array with data between 0 and 255; values above 127 are preceded by the upper shift codeword.
		''' </summary>
		Public Function Encode(ByVal data() As Byte) As Byte()
			' Nothing in gives Nothing out, and an empty array gives an empty array.
			If data Is Nothing Then
				Return Nothing
			End If
			Dim ms As New MemoryStream

			Dim b As Integer
			For b = 0 To data.Length - 1
				' A byte up to 127 becomes one codeword equal to its value plus 1. Any other byte
				' becomes the upper shift 235 followed by its value minus 127. Example: 'A' (65)
				' gives 66, and 200 gives 235, 73.
				If data(b) <= 127 Then
					ms.WriteByte(CByte(data(b) + 1))
				Else
					ms.WriteByte(235)
					ms.WriteByte(CByte(data(b) - 128 + 1))
				End If
			Next
			Return ms.ToArray
		End Function

	End Class

End Namespace

Namespace pdf4net_symbol00009

	''' <summary>
	'''     Encodes data using DataMatrix Base 256 encodation.
	''' </summary>
	''' <remarks>
	'''     The latch codeword is followed by the length field and the data bytes;
	'''     every codeword after the latch is randomized with the 255-state algorithm.
	''' </remarks>
	Friend Class DataMatrixBase256Encoder
		Inherits Global.pdf4net_symbol00001.pdf4net_symbol00005

		Friend Sub New()
		End Sub

		''' <summary>
		'''     Applies the 255-state randomizing algorithm depending on the index of the codeword.
		''' </summary>
		''' <param name="value">The codeword to randomize.</param>
		''' <param name="index">The index of the codeword.</param>
		''' <returns>The randomized codeword.</returns>
		Private Function Randomize255(ByVal value As Integer, ByVal index As Integer) As Byte
			' The added value depends only on the position. Index 1 gives 149 * 2 = 298, 298 Mod
			' 255 = 43, plus 1 = 44, so the value always lies between 1 and 255.
			Dim pseudoRandom As Integer = ((149 * (index + 1)) Mod 255) + 1
			Dim sum As Integer = value + pseudoRandom
			' The sum is at most 510, so one subtraction of 256 brings it back into byte range. A
			' length codeword of 5 at index 1 becomes 49.
			If sum <= 255 Then
				Return CType(sum, Byte)
			Else
				Return CType(sum - 256, Byte)
			End If
		End Function

		''' <summary>
		'''     Encodes as data codewords the data passed as argument.
		''' </summary>
		''' <param name="data">The data to encode into codewords.</param>
		''' <returns>The data array translated to codewords.</returns>
		Public Function Encode(ByVal data() As Byte) As Byte()
			' Nothing in gives Nothing out.
			If data Is Nothing Then
				Return Nothing
			End If
			' A length up to 249 takes one codeword, and any longer length takes two.
			Dim lengthSize As Integer = 1
			If data.Length > 249 Then
				lengthSize += 1
			End If

			' The array holds the latch, the length field and the data, so its size is 1 +
			' lengthSize + data.Length. Empty data gives two codewords.
			Dim codewords(0 To (1 + lengthSize + data.Length - 1)) As Byte
			' The latch stays unrandomized because the loop below starts at index 1.
			codewords(0) = &HE7
			If data.Length <= 249 Then
				codewords(1) = CType(data.Length, Byte)
			Else
				' A longer length is split into a pair: 300 bytes give 300 \ 250 + 249 = 250 and
				' 300 Mod 250 = 50. The And &HFF keeps the first value in Byte range, so CType can
				' not overflow.
				codewords(1) = CType((data.Length \ 250 + 249) And &HFF, Byte)
				codewords(2) = CType(data.Length Mod 250, Byte)
			End If
			' The data is copied unchanged behind the length field and is randomized only in the
			' loop below.
			Array.Copy(data, 0, codewords, 1 + lengthSize, data.Length)

            ' The index passed is the position within this array, so the first length codeword is
            ' randomized with index 1.
            For i As Integer = 1 To codewords.Length - 1
                codewords(i) = Randomize255(codewords(i), i)
            Next i
			Return codewords
		End Function
	End Class
End Namespace

Namespace pdf4net_symbol000041

	''' <summary>
	'''     Computes the placement of the codeword bits in a DataMatrix symbol.
	''' </summary>
	Friend Class DataMatrixPlacement
		''' <summary>
		''' Grid size of the latest GetPlacement call, read by every placement helper.
		''' </summary>
		Private rows, columns As Integer
		''' <summary>
		''' One entry per cell in row-major order. 0 means free; any other value is the codeword
		''' number times 10 plus the bit number 1 to 8, so bit 5 of codeword 3 is stored as 35.
		''' </summary>
		Private values() As Integer

		''' <summary>
		'''     Places one bit; handles the special cases of the edges when the
		'''     algorithm puts a "virtual" position to the left or top of the map.
		''' </summary>
		Private Sub PlaceBit( _
		  ByVal row As Integer, _
		  ByVal column As Integer, _
		  ByVal value As Integer, _
		  ByVal bitNumber As Integer)
			' A row above the map wraps to the bottom, and the column shifts by 4 - ((rows + 4)
			' Mod 8). With 10 rows, row -1 becomes 9 and the column moves by 4 - 6 = -2.
			If row < 0 Then
				row += rows
				column = column + 4 - ((rows + 4) Mod 8)
			End If

			' A column left of the map wraps to the right edge, and the row shifts the same way,
			' using the column count. Only negative positions are wrapped.
			If column < 0 Then
				column += columns
				row = row + 4 - ((columns + 4) Mod 8)
			End If
			' The write replaces whatever the cell held before.
			values(row * columns + column) = value * 10 + bitNumber
		End Sub

		''' <summary>
		''' Places the eight bits of one codeword so that bit 8 lands at row, column. Bits 1 and 2
		''' go on row - 2, bits 3 to 5 on row - 1 and bits 6 to 8 on row, and positions off the top
		''' or left wrap through PlaceBit.
		''' </summary>
		Private Sub PlaceUtah(ByVal row As Integer, ByVal column As Integer, ByVal value As Integer)
			PlaceBit(row - 2, column - 2, value, 1)
			PlaceBit(row - 2, column - 1, value, 2)
			PlaceBit(row - 1, column - 2, value, 3)
			PlaceBit(row - 1, column - 1, value, 4)
			PlaceBit(row - 1, column - 0, value, 5)
			PlaceBit(row - 0, column - 2, value, 6)
			PlaceBit(row - 0, column - 1, value, 7)
			PlaceBit(row - 0, column - 0, value, 8)
		End Sub

		''' <summary>
		''' Three bits run along the bottom row from column 0, two go on the top row's last columns,
		''' and three more run down the last column.
		''' </summary>
		Private Sub PlaceCorner1(ByVal value As Integer)
			PlaceBit(rows - 1, 0, value, 1)
			PlaceBit(rows - 1, 1, value, 2)
			PlaceBit(rows - 1, 2, value, 3)

			PlaceBit(0, columns - 2, value, 4)
			PlaceBit(0, columns - 1, value, 5)

			PlaceBit(1, columns - 1, value, 6)
			PlaceBit(2, columns - 1, value, 7)
			PlaceBit(3, columns - 1, value, 8)
		End Sub

		Private Sub PlaceCorner2(ByVal value As Integer)
			PlaceBit(rows - 3, 0, value, 1)
			PlaceBit(rows - 2, 0, value, 2)
			PlaceBit(rows - 1, 0, value, 3)

			PlaceBit(0, columns - 4, value, 4)
			PlaceBit(0, columns - 3, value, 5)
			PlaceBit(0, columns - 2, value, 6)
			PlaceBit(0, columns - 1, value, 7)

			PlaceBit(1, columns - 1, value, 8)
		End Sub

		''' <summary>
		''' Same as PlaceCorner1 except for the first three bits, which run up column 0 as in
		''' PlaceCorner2.
		''' </summary>
		Private Sub PlaceCorner3(ByVal value As Integer)
			PlaceBit(rows - 3, 0, value, 1)
			PlaceBit(rows - 2, 0, value, 2)
			PlaceBit(rows - 1, 0, value, 3)

			PlaceBit(0, columns - 2, value, 4)
			PlaceBit(0, columns - 1, value, 5)

			PlaceBit(1, columns - 1, value, 6)
			PlaceBit(2, columns - 1, value, 7)
			PlaceBit(3, columns - 1, value, 8)
		End Sub

		''' <summary>
		''' Bits 1 and 2 go to the bottom-left and bottom-right corners, and bits 3 to 8 fill a
		''' two-by-three block at the top right.
		''' </summary>
		Private Sub PlaceCorner4(ByVal value As Integer)
			PlaceBit(rows - 1, 0, value, 1)
			PlaceBit(rows - 1, columns - 1, value, 2)

			PlaceBit(0, columns - 3, value, 3)
			PlaceBit(0, columns - 2, value, 4)
			PlaceBit(0, columns - 1, value, 5)

			PlaceBit(1, columns - 3, value, 6)
			PlaceBit(1, columns - 2, value, 7)
			PlaceBit(1, columns - 1, value, 8)
		End Sub

		''' <summary>
		'''     Returns the placement of the bits for the given dimensions.
		''' </summary>
		''' <param name="rows">The number of rows</param>
		''' <param name="columns">The number of columns.</param>
		Public Function GetPlacement(ByVal rows As Integer, ByVal columns As Integer) As Integer()

			' The grid size is kept in fields so the helpers can wrap and index without
			' parameters. Each call allocates a fresh map.
			Me.rows = rows
			Me.columns = columns
			values = CType(System.Array.CreateInstance(GetType(Integer), (rows * columns)), Integer())

            Dim r As Integer = 0
            Dim c As Integer
            ' A zero cell is free; the sweeps and the final corner test both rely on this.
            Do While (r < rows) ' Initialize
                c = 0

                Do While (c < columns)
                    values((r * columns) + c) = 0
                    c = c + 1
                Loop

                r = r + 1

            Loop

			' Codeword numbers start at 1, so every placed cell holds at least 11.
			Dim i As Integer = 1
			r = 4
			c = 0

			Do ' Bulding the codeword encodation algorithm sequence.
				' special cases:                          
				' corner 1
				If ((r = rows) AndAlso (c = 0)) Then
					' Corner shapes are tried at fixed points of the walk, and each one uses the
					' next codeword number.
					PlaceCorner1(i)
					i += 1
				End If

				' corner 2
				If ((r = rows - 2) AndAlso (c = 0) AndAlso (columns Mod 4 <> 0)) Then
					' PlaceCorner2 and PlaceCorner3 test the same position but never both fire,
					' because columns Mod 8 = 4 implies columns Mod 4 = 0.
					PlaceCorner2(i)
					i += 1
				End If

				' corner 3
				If ((r = rows - 2) AndAlso (c = 0) AndAlso (columns Mod 8 = 4)) Then
					PlaceCorner3(i)
					i += 1
				End If

				' corner 4
				If ((r = rows + 4) AndAlso (c = 2) AndAlso (columns Mod 8 = 0)) Then
					' This test fires only after the walk has gone four rows past the bottom at
					' column 2, and only when the column count is a multiple of 8.
					PlaceCorner4(i)
					i += 1
				End If

				' sweep upwards
				Do
					' The walk moves up and right two cells at a time. A shape is placed only
					' where the anchor cell is inside the map and still free, so cells taken by a
					' corner or an earlier shape are skipped.
					If ((r < rows) AndAlso (c >= 0) AndAlso (values((r * columns) + c) = 0)) Then
						PlaceUtah(r, c, i)
						i += 1
					End If

					r -= 2
					c += 2
				Loop While ((r >= 0) AndAlso (c < columns))

				' From the position just past the upward sweep, the walk moves one row down and
				' three columns right to start the downward sweep.
				r = r + 1
				c += 3

				' sweep downwards
				Do
					' Mirror of the upward sweep, moving down and left.
					If ((r >= 0) AndAlso (c < columns) AndAlso (values((r * columns) + c) = 0)) Then
						PlaceUtah(r, c, i)
						i += 1
					End If

					r += 2
					c -= 2
				Loop While ((r < rows) AndAlso (c >= 0))

				' The walk turns again, three rows down and one column right, and the outer loop
				' ends once both row and column are past the map.
				r = r + 3
				c = c + 1
			Loop While ((r < rows) OrElse (c < columns))

			' If the walk left the bottom-right cell free, that cell and the cell at row rows - 2,
			' column columns - 2 are set to 1, a value no codeword bit uses.
			If (values((rows * columns) - 1) = 0) Then
				values((rows * columns) - 1) = 1
				values(((rows * columns) - columns) - 2) = 1
			End If
			Return values

		End Function
	End Class

End Namespace

Namespace pdf4net_symbol00008

	''' <summary>
	'''     Encodes digit pairs for DataMatrix symbology.
	''' </summary>
	Friend Class DataMatrixNumericEncoder
        Inherits Global.pdf4net_symbol00001.pdf4net_symbol00005

		Friend Sub New()
		End Sub

		''' <summary>
		'''     Translates characters to a valid codeword for DataMatrix symbology.
		''' </summary>
		''' <param name="data">The data to translate to valid codewords.</param>
		''' <returns>The array of characters translated to valid codewords.</returns>
		Public Function Encode(ByVal data() As Byte) As Byte()
			' Nothing in gives Nothing out.
			If data Is Nothing Then
				Return Nothing
			End If

			Dim input() As Byte = data
			' An odd count is made even by putting an ASCII "0" in front, in a new array, so "123"
			' becomes "0123" and the caller's array is not changed.
			If input.Length Mod 2 = 1 Then
				input = CType(System.Array.CreateInstance(GetType(Byte), (data.Length + 1)), Byte())
				Array.Copy(data, 0, input, 1, data.Length)
				input(0) = CType(AscW("0"c), Byte)
			End If

			Dim codewords() As Byte = CType(System.Array.CreateInstance(GetType(Byte), (input.Length \ 2)), Byte())

            For index As Integer = 0 To codewords.Length - 1
                ' Each byte must be an ASCII digit, 48 to 57. The position in the error message
                ' counts within the padded array, so for odd input it is one more than the index
                ' in data.
                If input((2 * index)) < 48 OrElse input((2 * index)) > 57 Then
                    Throw New BarcodeEncodingException("Data can not be encoded using DataMatrix Numeric encoding because it contains an invalid character in position " & Convert.ToString((2 * index)))
                End If

                If input((2 * index + 1)) < 48 OrElse input((2 * index + 1)) > 57 Then
                    Throw New BarcodeEncodingException("Data can not be encoded using DataMatrix Numeric encoding because it contains an invalid character in position " & Convert.ToString((2 * index + 1)))
                End If

                ' Each pair becomes its two-digit value plus 130, from 130 for "00" to 229 for
                ' "99", so it always fits a byte. "0123" yields 131 and 153.
                codewords(index) = CType((input((2 * index)) - 48) * 10 + (input((2 * index + 1)) - 48) + 130, Byte)
            Next index

			Return codewords
		End Function
	End Class

End Namespace

Namespace pdf4net_symbol00009

    ''' <summary>
    '''     Describes the dimensions and codeword counts of a DataMatrix symbol.
    ''' </summary>
    Friend Class DataMatrixSymbolInfo

        ''' <summary>
        '''     Creates a new instance of DataMatrixSymbolInfo with the given parameters.
        ''' </summary>
        Public Sub New(ByVal symbolRows As Integer, ByVal symbolColumns As Integer, ByVal horizontalDataRegions As Integer, ByVal verticalDataRegions As Integer, ByVal dataCodewords As Integer, ByVal errorCorrectionCodewords As Integer, ByVal interleavedBlocks As Integer, ByVal interleavedDataBlock As Integer)
            Me.m_symbolRows = symbolRows
            Me.m_symbolColumns = symbolColumns
            Me.m_horizontalDataRegions = horizontalDataRegions
            Me.m_verticalDataRegions = verticalDataRegions
            Me.m_dataCodewords = dataCodewords
            Me.m_errorCorrectionCodewords = errorCorrectionCodewords
            Me.m_interleavedBlocks = interleavedBlocks
            Me.m_interleavedDataBlock = interleavedDataBlock
        End Sub


        Public ReadOnly Property SymbolRows() As Integer
            Get
                Return Me.m_symbolRows
            End Get
        End Property
        Public ReadOnly Property SymbolColumns() As Integer
            Get
                Return Me.m_symbolColumns
            End Get
        End Property
        ''' <summary>
        ''' Two rows per vertical region are subtracted before dividing: 10 rows with one region
        ''' leave 8, and 32 rows with two regions leave (32 - 4) \ 2 = 14 per region. A region count
        ''' of 0 raises a DivideByZeroException.
        ''' </summary>
        Public ReadOnly Property RegionRows() As Integer
            Get
                Return (Me.m_symbolRows - 2 * Me.m_verticalDataRegions) \ Me.m_verticalDataRegions
            End Get
        End Property
        Public ReadOnly Property RegionColumns() As Integer
            Get
                Return (Me.m_symbolColumns - 2 * Me.m_horizontalDataRegions) \ Me.m_horizontalDataRegions
            End Get
        End Property
        Public ReadOnly Property HorizontalDataRegions() As Integer
            Get
                Return Me.m_horizontalDataRegions
            End Get
        End Property
        Public ReadOnly Property VerticalDataRegions() As Integer
            Get
                Return Me.m_verticalDataRegions
            End Get
        End Property
        ''' <summary>
        ''' The mapping height puts the regions' rows together, so the 32-row, two-region case gives
        ''' 28.
        ''' </summary>
        Public ReadOnly Property MappingRows() As Integer
            Get
                Return Me.RegionRows * Me.m_verticalDataRegions
            End Get
        End Property
        Public ReadOnly Property MappingColumns() As Integer
            Get
                Return Me.RegionColumns * Me.m_horizontalDataRegions
            End Get
        End Property
        Public ReadOnly Property DataCodewords() As Integer
            Get
                Return Me.m_dataCodewords
            End Get
        End Property
        Public ReadOnly Property ErrorCorrectionCodewords() As Integer
            Get
                Return Me.m_errorCorrectionCodewords
            End Get
        End Property
        Public ReadOnly Property InterleavedBlocks() As Integer
            Get
                Return Me.m_interleavedBlocks
            End Get
        End Property
        Public ReadOnly Property InterleavedDataBlock() As Integer
            Get
                Return Me.m_interleavedDataBlock
            End Get
        End Property


        Private m_symbolRows As Integer
        Private m_symbolColumns As Integer
        Private m_horizontalDataRegions As Integer
        Private m_verticalDataRegions As Integer
        Private m_dataCodewords As Integer
        Private m_errorCorrectionCodewords As Integer
        Private m_interleavedBlocks As Integer
        Private m_interleavedDataBlock As Integer
    End Class
End Namespace

Namespace pdf4net_symbol00006

	''' <summary>
	'''     Describes the dimensions and row address patterns of a MicroPDF417 symbol.
	''' </summary>
	Friend Class MicroPDF417SymbolInfo

		''' <summary>
		''' Takes columns before rows, the reverse of the DataMatrixSymbolInfo constructor.
		''' </summary>
		Public Sub New(ByVal symbolColumns As Byte, ByVal symbolRows As Byte, ByVal errorCorrectionCodewords As Byte, ByVal leftRAPStartIndex As Byte, ByVal centerRAPStartIndex As Byte, ByVal rightRAPStartIndex As Byte, ByVal startClusterIndex As Byte, ByVal eccIndex As Byte)
			Me.m_symbolRows = symbolRows
			Me.m_symbolColumns = symbolColumns
			Me.m_errorCorrectionCodewords = errorCorrectionCodewords
			Me.m_leftRAPStartIndex = leftRAPStartIndex
			Me.m_centerRAPStartIndex = centerRAPStartIndex
			Me.m_rightRAPStartIndex = rightRAPStartIndex
			Me.m_startClusterIndex = startClusterIndex
			Me.m_eccIndex = eccIndex
		End Sub


		Public ReadOnly Property SymbolRows() As Byte
			Get
				Return Me.m_symbolRows
			End Get
		End Property
		Public ReadOnly Property SymbolColumns() As Byte
			Get
				Return Me.m_symbolColumns
			End Get
		End Property
		Public ReadOnly Property DataCodewords() As Byte
			Get
				' CInt widens before the multiply, so two Byte operands can not overflow. For
				' example, 10 rows by 2 columns with 11 error correction codewords leave 9, and
				' And &HFF keeps only the low eight bits before the CType.
				Return CType((CInt(Me.m_symbolRows) * Me.m_symbolColumns - Me.m_errorCorrectionCodewords) And &HFF, Byte)
			End Get
		End Property
		Public ReadOnly Property ErrorCorrectionCodewords() As Byte
			Get
				Return Me.m_errorCorrectionCodewords
			End Get
		End Property
		Public ReadOnly Property LeftRAPStartIndex() As Byte
			Get
				Return Me.m_leftRAPStartIndex
			End Get
		End Property
		Public ReadOnly Property CenterRAPStartIndex() As Byte
			Get
				Return Me.m_centerRAPStartIndex
			End Get
		End Property
		Public ReadOnly Property RightRAPStartIndex() As Byte
			Get
				Return Me.m_rightRAPStartIndex
			End Get
		End Property
		Public ReadOnly Property StartClusterIndex() As Byte
			Get
				Return Me.m_startClusterIndex
			End Get
		End Property
		Public ReadOnly Property EccIndex() As Byte
			Get
				Return Me.m_eccIndex
			End Get
		End Property

		Private m_symbolRows As Byte, m_symbolColumns As Byte, m_errorCorrectionCodewords As Byte, m_leftRAPStartIndex As Byte, m_centerRAPStartIndex As Byte, m_rightRAPStartIndex As Byte, m_startClusterIndex As Byte, m_eccIndex As Byte
	End Class

End Namespace
