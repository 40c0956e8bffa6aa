' Names the PDF name trees handled here, with Dests at 0 and Javascript at 1.
Namespace pdf4net_symbol00005
	Friend Enum NameTreeType
		Dests
		Javascript
	End Enum
End Namespace
