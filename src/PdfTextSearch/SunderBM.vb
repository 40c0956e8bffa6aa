Namespace PdfTextSearch
''' <summary>
''' Boyer-Moore search that uses only the bad-character shift table.
''' </summary>
Friend Class SunderBM
    ''' <param name="pattern">the sequence of bytes we are looking for
    ''' </param>
    ''' <param name="text">the sequence of bytes considered as the text
    ''' </param>
    ''' <returns> the offset from 0 where first occurrence starts, -1 if pattern was not found
    ''' </returns>
    Public Shared Function search(ByVal pattern As Byte(), ByVal text As Byte()) As Integer
        Dim delta1 As Integer() = preprocess1(pattern)
        Dim patternLength As Integer = pattern.Length
        Dim textLength As Integer = text.Length
        ' i is one past the text position currently being compared, and limit is one past the
        ' pattern position. Comparison runs from right to left.
        Dim i As Integer = patternLength
        Dim limit As Integer = patternLength

        If textLength < patternLength Then
            Return -1
        End If

        While True
            If text(i - 1) = pattern(limit - 1) Then
                i -= 1
                limit -= 1
                If limit < 1 Then
                    Exit While
                End If
            Else
                ' The shift is the larger of the table value and the matched length plus one, so
                ' the window always moves forward.
                If patternLength - limit + 1 > delta1(text(i - 1)) Then
                    i += patternLength - limit + 1
                Else
                    i += delta1(text(i - 1))
                End If
                limit = patternLength
            End If

            If i > textLength Then
                Exit While
            End If
        End While

        ' When limit reaches zero, i has moved back to the start of the match and is returned.
        ' Otherwise the search ran off the end.
        If i >= textLength Then
            Return -1
        End If
        Return i

    End Function

    Private Shared Function preprocess1(ByVal pat As Byte()) As Integer()
        ' Each byte maps to its distance from its last occurrence to the pattern end; absent bytes
        ' get the pattern length. For example, pattern {1,2,3} gives 1→2, 2→1, 3→0 and all others
        ' 3.
        Dim pt As Integer() = New Integer(255) {}
        For i As Integer = 0 To 256 - 1
            pt(i) = pat.Length
        Next i
        For j As Integer = 1 To pat.Length
            pt(pat(j - 1)) = pat.Length - j
        Next j
        Return pt
    End Function
End Class
End Namespace
