' Win32 pen join bits, where Round is 0, Bevel is 4096 and Miter is 8192.
Namespace pdf4net_symbol00006
	Friend Enum LineJoin
		Round = 0
		Bevel = 4096
		Miter = 8192
	End Enum
End Namespace
