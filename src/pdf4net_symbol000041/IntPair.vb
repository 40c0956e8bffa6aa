' Distinct from the other namespace's IntPair, though it also holds two zero-initialized Integers.
Namespace pdf4net_symbol000041

    Friend Class IntPair
        Friend First As Integer
        Friend Second As Integer

    End Class
End Namespace
