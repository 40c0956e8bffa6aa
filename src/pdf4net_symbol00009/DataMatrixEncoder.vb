Namespace pdf4net_symbol00001

	''' <summary>
	'''     The base of the DataMatrix encoders; each turns data bytes into codewords with its
	'''     own Encode.
	''' </summary>
	Friend MustInherit Class pdf4net_symbol00005
	End Class

End Namespace
