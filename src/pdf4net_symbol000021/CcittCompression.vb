' Names the CCITT compression variants using the explicit numbers 31, 32 and 4.
Namespace pdf4net_symbol000021
	Friend Enum CcittCompression
		CCITTG31 = 31
		CCITTG32 = 32
		CCITTG4 = 4
	End Enum
End Namespace
