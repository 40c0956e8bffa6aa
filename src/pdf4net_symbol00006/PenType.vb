' Win32 pen type bits, where Cosmetic is 0 and Geometric is 65536.
Namespace pdf4net_symbol00006
	Friend Enum PenType
		Cosmetic = 0
		Geometric = 65536
	End Enum
End Namespace
