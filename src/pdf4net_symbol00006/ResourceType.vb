' PDF resource categories numbered 0 to 6, with All at 7 after them.
Namespace pdf4net_symbol00006
	Friend Enum ResourceType
		ColorSpace = 0
		ExtGState = 1
		Font = 2
		Image = 3
		Pattern = 4
		[Property] = 5
		Shading = 6
		All = 7
	End Enum
End Namespace
