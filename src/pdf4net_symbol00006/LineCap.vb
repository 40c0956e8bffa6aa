' Win32 pen end-cap bits, where Round is 0, Square is 256 and Flat is 512.
Namespace pdf4net_symbol00006
	Friend Enum LineCap
		Round = 0
		Square = 256
		Flat = 512
	End Enum
End Namespace
