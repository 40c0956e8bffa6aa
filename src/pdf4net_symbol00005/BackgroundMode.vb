' Matches the Win32 background modes, where Transparent is 1 and Opaque is 2, and no member is
' zero.
Namespace pdf4net_symbol00005
	Friend Enum BackgroundMode
		Transparent = 1
		Opaque = 2
	End Enum
End Namespace
