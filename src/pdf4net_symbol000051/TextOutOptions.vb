' Win32 ExtTextOut option flags, which can be combined, such as Opaque or Clipped giving 6.
Namespace pdf4net_symbol000051
	<Flags()>
	Friend Enum TextOutOptions
		Opaque = 2
		Clipped = 4
		GlyphIndex = 16
	End Enum
End Namespace
