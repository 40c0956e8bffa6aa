' World transform modes numbered 1 to 3, matching the Win32 MWT_ constants.
Namespace pdf4net_symbol00006
	Friend Enum WorldTransformMode
		Identity = 1
		LeftMultiply = 2
		RightMultiply = 3
	End Enum
End Namespace
