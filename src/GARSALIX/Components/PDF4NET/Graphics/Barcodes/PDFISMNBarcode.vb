Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes

    ''' <summary>
    ''' Represents an ISMN unidimensional PDF barcode.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>  _
    Public Class PDFISMNBarcode
        Inherits PDFEANBarcode

        Public Sub New()
        End Sub
        Public Sub New(ByVal data As String, ByVal left As Single, ByVal top As Single)
            MyBase.New(data, left, top)
        End Sub
        Public Sub New(ByVal data As String)
            MyClass.New(data, 0.0F, 0.0F)
        End Sub

        Protected Overrides Sub Initialize()
            ' Base setup runs first so the values below replace the inherited ones.
            MyBase.Initialize()
            ' ISMN has no separate check digit
            separateCheckDigit = False
            ' ISMN data must be split
            splitData = True
            ' Required length of the data to encode
            requiredLength = New Integer() {9}
            ' EAN-13 has two barcode groups which consist of 6 digits
            groupEncodeCount = 6
            groupDisplayCount = 6
        End Sub

        ''' <summary>
        ''' Prefix plus the 9 required data digits give 12 digits, and 13 with the check digit as
        ''' EAN-13 needs. Keep the two lengths in step.
        ''' </summary>
        Protected Overrides Function GetDataPrefix() As String
            Return "979"
        End Function
    End Class
End Namespace
