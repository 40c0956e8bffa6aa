' Picks a text script, with Chinese at 0 through Western at 3.
Namespace pdf4net_symbol000021
	Friend Enum TextScript
		Chinese = 0
		Japanese = 1
		Korean = 2
		Western = 3
	End Enum
End Namespace
