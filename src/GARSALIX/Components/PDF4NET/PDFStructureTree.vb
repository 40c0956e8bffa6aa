Namespace GARSALIX.Components.PDF4NET

    ''' <summary>
    ''' The root of the document's logical structure (tagged PDF). It holds the structure elements
    ''' added to it; a document without any has no structure tree in the file.
    ''' </summary>
    Friend NotInheritable Class PDFStructureTree
        Inherits PDFObject

        Private m_Kids As New ArrayList

        Friend ReadOnly Property IsEmpty() As Boolean
            Get
                Return m_Kids.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' The number of objects the structure elements write, each counted once in the counting
        ''' session given.
        ''' </summary>
        Friend Function GetObjectCount(ByVal countingSessionID As Guid) As Integer
            Dim count As Integer = 0
            For Each kid As Object In m_Kids
                Dim element As PDFObject = TryCast(kid, PDFObject)
                If element IsNot Nothing AndAlso Not element._IsCounted(countingSessionID) Then
                    element.CountingSessionID = countingSessionID
                    count += 1 + element._CountRefs(countingSessionID)
                End If
            Next
            Return count
        End Function

    End Class

End Namespace
