' PDF token kinds; Invalid is 0, so a token left at its default value reads as Invalid.
Namespace pdf4net_symbol00006
	Friend Enum PdfTokenType
		Invalid
		None
		[Null]
		Name
		Number
		[String]
		[Boolean]
		Array
		Dictionary
		IndirectReference
		Stream
		ObjectStart
		ObjectEnd
		Trailer
		Comment
		ArrayEnd
	End Enum
End Namespace
