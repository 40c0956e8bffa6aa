' Values 1 to 13 match the Win32 GetObjectType codes, and there is no named zero member.
Namespace pdf4net_symbol000031
	Friend Enum GdiObjectType
		ObjPen = 1
		ObjBrush = 2
		ObjDC = 3
		ObjMetaDC = 4
		ObjPal = 5
		ObjFont = 6
		ObjBitmap = 7
		ObjRegin = 8
		ObjMetafile = 9
		ObjMemDC = 10
		ObjExtPen = 11
		ObjEnhMetaDC = 12
		ObjEnhMetafile = 13
	End Enum
End Namespace
