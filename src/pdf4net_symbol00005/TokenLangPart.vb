' Subclass of PDFStream that adds no state or behaviour of its own.
Namespace pdf4net_symbol00005
	Friend Class TokenLangPart
		Inherits Global.pdf4net_symbol00008.PDFStream
		Public Sub New()
		End Sub
	End Class
End Namespace
