' Compression strategy choices, numbered 0, 1 and 2 in the order declared.
Namespace pdf4net_symbol00004
	Friend Enum CompressionStrategy
		[Default]
		Filtered
		HuffmanOnly
	End Enum
End Namespace
