' Drawing commands numbered 1 to 10, with CloseSubpath set apart at 99.
Namespace pdf4net_symbol00005
	Friend Enum PathCommand
		MoveTo = 1
		LineTo = 2
		PolyLineTo = 3
		Polygon = 4
		Rectangle = 5
		BezierTo = 6
		PolyBezierTo = 7
		Ellipse = 8
		Pie = 9
		RoundRectangle = 10
		CloseSubpath = 99
	End Enum
End Namespace
