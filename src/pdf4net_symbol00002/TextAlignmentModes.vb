' Win32 text alignment flags: Left and Top are both 0, and Center includes Right's bit.
Namespace pdf4net_symbol00002
	<Flags()>
	Friend Enum TextAlignmentModes As Integer
		Left = 0
		Right = 2
		Center = 6
		Top = 0
		Bottom = 8
		[Baseline] = 24
	End Enum
End Namespace
