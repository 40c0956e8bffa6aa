' Orders PDFImportedStream objects so that a stream with no Parent sorts first and a stream sorts
' before its direct child. Any other pair of streams compares equal. Arguments that are not
' PDFImportedStream become Nothing through TryCast and sort ahead of streams.
Namespace pdf4net_symbol00001

Friend Class ParentFirstComparer
    Implements System.Collections.IComparer


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim c1 As Global.GARSALIX.Components.PDF4NET.PDFFile.PDFImportedStream
        Dim c2 As Global.GARSALIX.Components.PDF4NET.PDFFile.PDFImportedStream
        c1 = TryCast(x, Global.GARSALIX.Components.PDF4NET.PDFFile.PDFImportedStream)
        c2 = TryCast(y, Global.GARSALIX.Components.PDF4NET.PDFFile.PDFImportedStream)
        If c1 IsNot Nothing AndAlso c2 IsNot Nothing Then
            ' Classes are same.
            If c1.Parent Is Nothing AndAlso c2.Parent Is Nothing Then
                Return 0
            End If
            If c1.Parent Is Nothing Then
                Return -1
            End If
            If c2.Parent Is Nothing Then
                Return 1
            End If
            If c1.Parent Is c2.Parent Then
                Return 0
            End If
            ' Only a direct parent link counts here: if x is y's Parent, x goes first, and
            ' grandparents are never followed.
            If c1 Is c2.Parent Then
                Return -1
            End If
            If c1.Parent Is c2 Then
                Return 1
            End If
            Return 0
        End If
        ' Classes are not the same. Sort null classes first.
        If c1 Is Nothing AndAlso c2 Is Nothing Then
            Return 0
        End If
        ' At this point exactly one side is a stream, and the non-stream side goes first.
        If c1 Is Nothing Then
            Return -1
        End If
        Return 1
    End Function
End Class

End Namespace
