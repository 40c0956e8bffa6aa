' Each value is the bar width in thirtieths of an inch; for example, 3 times 1/30 gives 0.100.
Namespace pdf4net_symbol00003
	Friend Enum BarWidth
		Inch0067 = 2
		Inch0100 = 3
		Inch0133 = 4
		Inch0167 = 5
		Inch0200 = 6
		Inch0233 = 7
		Inch0267 = 8
		Inch0300 = 9
		Inch0333 = 10
		Inch0367 = 11
		Inch0400 = 12
	End Enum
End Namespace
