' A metafile record holding a type, raw bytes, four unsigned words, six signed values and one
' extra value.
Namespace pdf4net_symbol000021
	Friend Structure MetafileHeaderObject
		Public RecordType As UShort
		''' <summary>
		''' This is an array field, so copying the structure shares one array.
		''' </summary>
		Public Data() As Byte
		Public Word1 As UShort
		Public Word2 As UShort
		Public Word3 As UShort
		Public Word4 As UShort
		Public Value1 As Short
		Public Value2 As Short
		Public Value3 As Short
		Public Value4 As Short
		Public Value5 As Short
		Public Value6 As Short
		Public ExtraValue As Short
	End Structure
End Namespace
