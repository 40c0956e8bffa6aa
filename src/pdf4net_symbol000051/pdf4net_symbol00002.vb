Namespace pdf4net_symbol000051

    ''' <summary>
    ''' A symbol of the Code 93, MSI, Pharmacode and 2 of 5 tables, whose elements are narrow
    ''' (1) or wide (more than 1).
    ''' </summary>
    Friend Class pdf4net_symbol00002
        Inherits GARSALIX.Components.PDF4NET.Graphics.Barcodes.PDFUnidimensionalBarcode.PDFCodeSymbol

        Public Sub New(ByVal symbol As Char, ByVal value As Integer, ByVal lines() As Byte)
            MyBase.New(symbol, value, lines)
        End Sub
    End Class

End Namespace
