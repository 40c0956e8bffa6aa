' Parameter kinds numbered 0 to 4, with Custom last at 4.
Namespace pdf4net_symbol00007
	Friend Enum ParameterKind
		HF
		BG
		FG
		L
		Custom
	End Enum
End Namespace
