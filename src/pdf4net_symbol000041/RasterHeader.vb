' Holds a fixed set of Short, Integer and byte-array fields with no methods or constructor, so
' every number starts at zero and both arrays start as Nothing.
Namespace pdf4net_symbol000041
    Friend Class RasterHeader
        ''' <summary>
        ''' Short fields hold only -32768 to 32767, so CShort on a larger Integer such as 40000
        ''' throws an OverflowException.
        ''' </summary>
        Friend Field01 As Short
        Friend Field02 As Integer
        Friend Field03 As Integer
        Friend Field04 As Short
        Friend Field05 As Short
        Friend Field06 As Short
        Friend Field07 As Short
        Friend Field08 As Short
        Friend Field09 As Short
        Friend Field10 As Short
        Friend Field11 As Short
        Friend Field12 As Short
        Friend Field13 As Short
        Friend Field14 As Short
        Friend Field15 As Short
        ''' <summary>
        ''' Callers must assign or check these arrays before indexing them.
        ''' </summary>
        Friend Buffer1 As Byte()
        Friend Buffer2 As Byte()
        Friend Field18 As Integer
        Friend Field19 As Integer
        Friend Field20 As Integer
        Friend Field21 As Short
        Friend Field22 As Short
        Friend Field23 As Short
        Friend Field24 As Short
        Friend Field25 As Integer
        Friend Field26 As Integer
        Friend Field27 As Integer
        Friend Field28 As Integer
        Friend Field29 As Integer
        Friend Field30 As Integer
    End Class
End Namespace
