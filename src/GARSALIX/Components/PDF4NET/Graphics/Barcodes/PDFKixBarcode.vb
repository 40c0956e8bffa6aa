Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents a KIX (Klant Index) PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFKixBarcode
        Inherits PDFRM4SCCBarcode
        Public Sub New()
        End Sub
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            MyBase.Initialize()
            ' KIX prohibits start and stop symbols
            Me.startSymbol = Chr(0)
            ' Chr(0) replaces the parentheses set by the RM4SCC setup. This must follow
            ' MyBase.Initialize, which assigns them.
            Me.stopSymbol = Chr(0)
        End Sub
        ' KIX prohibits displaying a check sum
        Protected Friend Overrides Function GetCheckSumSymbols() As Char()
            ' enableCheckSum stays True from the base, but this override ignores it.
            Return Nothing
        End Function

    End Class
End Namespace
