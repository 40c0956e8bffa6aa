' Holds the fixed header of a PFM file; the PFM reader fills these fields one after another,
' straight from the file, in declaration order.
Namespace pdf4net_symbol00008

	''' <summary>
	''' Represents the header of a printer font metrics (PFM) file.
	''' </summary>
	Friend Class Pfm_Header
		Public Version As UShort
		Public Size As ULong
		''' <summary>
		''' Holds 60 raw bytes, read as-is and never decoded.
		''' </summary>
		Public Copyright As Byte()
		Public FontType As UShort
		Public Points As UShort
		Public VertRes As UShort
		Public HorizRes As UShort
		Public Ascent As UShort
		Public InternalLeading As UShort
		Public ExternalLeading As UShort
		Public Italic As Byte
		Public Underline As Byte
		Public StrikeOut As Byte
		Public Weight As UShort
		Public CharSet As Byte
		Public PixWidth As UShort
		Public PixHeight As UShort
		Public PitchAndFamily As Byte
		Public AvgWidth As UShort
		Public MaxWidth As UShort
		Public FirstChar As Byte
		Public LastChar As Byte
		Public DefaultChar As Byte
		Public BreakChar As Byte
		Public WidthBytes As UShort
		Public Device As ULong
		Public Face As ULong
		Public BitsPointer As ULong
		Public BitsOffset As ULong
		Public SizeFields As UShort
		''' <summary>
		''' ExtMetricsOffset, ExtentTable and DriverInfo are absolute file offsets that the reader
		''' seeks to when reading the extended metrics, widths and font name.
		''' </summary>
		Public ExtMetricsOffset As ULong
		Public ExtentTable As ULong
		Public OriginTable As ULong
		Public PairKernTable As ULong
		Public TrackKernTable As ULong
		Public DriverInfo As ULong
	End Class
End Namespace
