' Matches the Win32 stock object indices; 9 is skipped, so OemFixedFont starts at 10 and DcPen is
' 19.
Namespace pdf4net_symbol00006
	Friend Enum StockObject
		WhiteBrush
		LtGrayBrush
		GrayBrush
		DkGrayBrush
		BlackBrush
		NullBrush
		WhitePen
		BlackPen
		NullPen
		OemFixedFont = 10
		AnsiFixedFont
		AnsiVarFont
		SystemFont
		DeviceDefaultFont
		DefaultPalette
		SystemFixedFont
		DefaultGuiFont
		DcBrush
		DcPen
	End Enum
End Namespace
