' A stream contract with a Long Length, Flush, Skip by count, and writes of a whole buffer or an
' offset-and-count slice.
Namespace pdf4net_symbol000041
	Friend Interface IChunkStream
		ReadOnly Property Length() As Long
		Sub Flush()
		Sub Skip(ByVal count As Integer)
		Sub Write(ByVal buffer() As Byte)
		Sub WriteRange(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
	End Interface
End Namespace
