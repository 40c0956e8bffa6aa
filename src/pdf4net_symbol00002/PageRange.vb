' Says which pages an assignment applies to, and AssignIfAnyPage is the zero default.
Namespace pdf4net_symbol00002
	Friend Enum PageRange
		AssignIfPrimaryPage = 1
		AssignIfSecondaryPage = 2
		AssignIfAnyPage = 0
	End Enum
End Namespace
