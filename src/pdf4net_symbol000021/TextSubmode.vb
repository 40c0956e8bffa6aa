' Text submodes numbered 0 to 4, and Byte is the last at 4.
Namespace pdf4net_symbol000021
	Friend Enum TextSubmode
		Alpha = 0
		Lower = 1
		Mixed = 2
		Punctuation = 3
		[Byte] = 4
	End Enum
End Namespace
