' The values 3, 4 and 5 are the TIFF field type codes for SHORT, LONG and RATIONAL.
Namespace pdf4net_symbol00002
	Friend Enum TagType
		[Short] = 3
		[Long] = 4
		Rational = 5
	End Enum
End Namespace
