' Root of the color types. Clone returns a MemberwiseClone shallow copy, so a subclass's reference
' fields stay shared with the original. The protected constructor lets only subclasses be created.
Namespace GARSALIX.Components.PDF4NET.Graphics

#Region " PDFBaseColor "
    ''' <summary>
    ''' Base class for all colors
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class PDFBaseColor
        Implements ICloneable

        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

        Protected Sub New()
        End Sub

    End Class
#End Region

End Namespace
