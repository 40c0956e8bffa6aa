Namespace pdf4net_symbol00005
    ''' <summary>
    ''' Base of the direct PDF values: a dictionary, name, number, string, reference or null is
    ''' written where it stands, with no number of its own.
    ''' </summary>
    Friend MustInherit Class pdf4net_symbol00008
        Inherits Global.pdf4net_symbol00008.pdf4net_symbol000011

        Public Sub New()
        End Sub

    End Class
End Namespace
