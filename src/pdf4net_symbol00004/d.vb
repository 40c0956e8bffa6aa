Namespace pdf4net_symbol00004

    ''' <summary>
    ''' A symbol of the PLANET and RM4SCC tables. Its value holds, for RM4SCC, the row in the
    ''' high byte and the column in the low byte of the check character table.
    ''' </summary>
    Friend Class d
        Inherits GARSALIX.Components.PDF4NET.Graphics.Barcodes.HeightModulatedSymbol

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            MyBase.New(symbol, value, lines)
        End Sub
    End Class

End Namespace
