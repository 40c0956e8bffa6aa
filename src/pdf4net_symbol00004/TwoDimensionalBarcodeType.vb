' Picks the two-dimensional symbology, with PDF417 at 0 and DataMatrix at 1.
Namespace pdf4net_symbol00004
	Friend Enum TwoDimensionalBarcodeType
		PDF417
		DataMatrix
	End Enum
End Namespace
