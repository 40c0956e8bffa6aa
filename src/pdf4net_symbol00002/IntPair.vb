' Holds two mutable Integer fields with no behavior; both start at zero.
Namespace pdf4net_symbol00002
    Friend Class IntPair
        Friend First As Integer
        Friend Second As Integer

    End Class
End Namespace
