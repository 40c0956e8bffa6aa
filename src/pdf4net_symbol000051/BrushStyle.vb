' Win32 brush styles numbered 0 to 9, following the BS_ constant order.
Namespace pdf4net_symbol000051
	Friend Enum BrushStyle
		[Solid]
		[Null]
		[Hatched]
		[Pattern]
		[Indexed]
		[DibPattern]
		[BibPatternPT]
		[Pattern8x8]
		[DibPattern8x8]
		[MonoPattern]
	End Enum
End Namespace
