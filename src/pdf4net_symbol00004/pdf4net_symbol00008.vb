' Represents one line of text assembled from runs, each run holding its own text and font. The
' properties rebuild their answers from runs on every read: the joined text, the summed measured
' width, the largest font and a count of spaces. The two trim methods edit only the outermost
' runs.
Imports GARSALIX.Components.PDF4NET.Graphics

Namespace pdf4net_symbol00004
    Friend Class pdf4net_symbol00008
        Inherits Global.pdf4net_symbol000041.pdf4net_symbol000031

        ''' <summary>
        ''' Each element must be a pdf4net_symbol00008.pdf4net_symbol00006, because every member
        ''' casts the items back with CType.
        ''' </summary>
        Friend runs As ArrayList

#Region "constructors"

        Friend Sub New()
            runs = New ArrayList
        End Sub

#End Region

#Region "properties"

        Friend ReadOnly Property lineText() As String
            Get
                Dim result As String = ""
                For index As Integer = 0 To runs.Count - 1
                    Dim run As Global.pdf4net_symbol00008.pdf4net_symbol00006 = CType(runs.Item(index), Global.pdf4net_symbol00008.pdf4net_symbol00006)
                    result &= run.text
                Next
                Return result
            End Get
        End Property

        Friend ReadOnly Property lineWidth() As Single
            Get
                Dim result As Single = 0.0F
                For index As Integer = 0 To runs.Count - 1
                    Dim run As Global.pdf4net_symbol00008.pdf4net_symbol00006 = CType(runs.Item(index), Global.pdf4net_symbol00008.pdf4net_symbol00006)
                    ' Each run is measured with its own font and the widths are added, rather than
                    ' measuring the line as one string.
                    result += Global.pdf4net_symbol00010.pdf4net_symbol000061.measureText(run.text, run.font)
                Next
                Return result
            End Get
        End Property

        Friend ReadOnly Property largestFont() As PDFFont
            Get
                ' Needs at least one run, since item 0 seeds the search; on equal sizes the
                ' earliest run's font wins because the comparison is strict.
                Dim result As PDFFont = CType(runs.Item(0), Global.pdf4net_symbol00008.pdf4net_symbol00006).font
                For index As Integer = 0 To runs.Count - 1
                    If result.Size < CType(runs.Item(index), Global.pdf4net_symbol00008.pdf4net_symbol00006).font.Size Then
                        result = CType(runs.Item(index), Global.pdf4net_symbol00008.pdf4net_symbol00006).font
                    End If
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base count so that spaces are counted across all runs instead of in the
        ''' inherited text field; "a b c" gives 2.
        ''' </summary>
        Friend Shadows ReadOnly Property wordCount() As Integer
            Get
                Dim count As Integer = 0
                Dim currentText As String = Me.lineText
                For index As Integer = 0 To currentText.Length - 1
                    If currentText(index) = " "c Then
                        count += 1
                    End If
                Next
                Return count
            End Get
        End Property

#End Region

#Region "methods"

        ''' <summary>
        ''' Trims only the last run: if that run becomes empty, trailing characters in the run
        ''' before it remain. Needs at least one run.
        ''' </summary>
        Friend Sub removeStringFromEnd(ByVal trimChars() As Char)
            Dim run As Global.pdf4net_symbol00008.pdf4net_symbol00006 = CType(runs.Item(runs.Count - 1), Global.pdf4net_symbol00008.pdf4net_symbol00006)

            run.text = run.text.TrimEnd(trimChars)
        End Sub


        ''' <summary>
        ''' Mirror of removeStringFromEnd, acting on the first run only.
        ''' </summary>
        Friend Sub removeStringFromStart(ByVal trimChars() As Char)
            Dim run As Global.pdf4net_symbol00008.pdf4net_symbol00006 = CType(runs.Item(0), Global.pdf4net_symbol00008.pdf4net_symbol00006)

            run.text = run.text.TrimStart(trimChars)
        End Sub

#End Region
    End Class
End Namespace
