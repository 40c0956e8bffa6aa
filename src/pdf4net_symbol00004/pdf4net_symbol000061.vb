Namespace pdf4net_symbol00004
    ''' <summary>
    ''' Text bytes and dates in the PDF form D:YYYYMMDDHHmmSSOHH'mm', under the names the writers
    ''' call.
    ''' </summary>
    Friend NotInheritable Class pdf4net_symbol000061

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Bytes of a PDF text string (pdf4net_symbol00009's).
        ''' </summary>
        Public Shared Function ehi(ByVal text As String) As Byte()
            Return Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(text)
        End Function

        ''' <summary>
        ''' The date as a PDF date string with its offset from UTC (PdfUtils.FormatPdfDate).
        ''' </summary>
        Public Shared Function pdf4net_symbol00001(ByVal value As Date) As String
            Return Global.PdfCore.PdfUtils.FormatPdfDate(value)
        End Function

    End Class
End Namespace
