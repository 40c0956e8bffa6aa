' Defines page-number settings in three parts. PageNumber holds placement offsets and drawing
' tools. PageNumberingRange holds where a numbering run starts and how its labels look.
' PageNumberingRangeCollection keeps ranges ordered by StartPageIndex as Add inserts them, and
' entries put in through InnerList are not sorted. The collection is its own enumerator and keeps
' a single shared position in enumIndex, which GetEnumerator and MoveNext reset.
Namespace GARSALIX.Components.PDF4NET
<System.Runtime.InteropServices.ComVisible(True)> _
Public NotInheritable Class PageNumber
    Inherits PDFObject
    'Position related
    Private vertOffset As Single = 0
    Private horzOffset As Single = 0
    'Paint related
    Private pageNumFont As Graphics.PDFFont
    Private pageNumPen As Graphics.PDFPen
    Private pageNumBrush As Graphics.PDFBrush
    ''' <summary>
    ''' This is not set in the constructor, so it holds the enum's default zero value until Align is
    ''' assigned.
    ''' </summary>
    Private textAlign As Graphics.Shapes.TextAlign

    Public Sub New()
        ' The defaults are Helvetica at size 10, no pen, and a brush made from a PDFColor built by
        ' its parameterless constructor.
        pageNumFont = New Graphics.PDFFont(Graphics.FontFace.Helvetica, 10)
        pageNumPen = Nothing
        pageNumBrush = New Graphics.PDFBrush(New Graphics.PDFColor)
    End Sub

    Public Property VerticalOffset() As Single
        Get
            Return vertOffset
        End Get
        Set(ByVal Value As Single)
            vertOffset = Value
        End Set
    End Property
    Public Property HorizontalOffset() As Single
        Get
            Return horzOffset
        End Get
        Set(ByVal Value As Single)
            horzOffset = Value
        End Set
    End Property
    Public Property Font() As Graphics.PDFFont
        Get
            Return pageNumFont
        End Get
        Set(ByVal Value As Graphics.PDFFont)
            pageNumFont = Value
        End Set
    End Property
    Public Property Pen() As Graphics.PDFPen
        Get
            Return pageNumPen
        End Get
        Set(ByVal Value As Graphics.PDFPen)
            pageNumPen = Value
        End Set
    End Property
    Public Property Brush() As Graphics.PDFBrush
        Get
            Return pageNumBrush
        End Get
        Set(ByVal Value As Graphics.PDFBrush)
            pageNumBrush = Value
        End Set
    End Property
    Public Property Align() As Graphics.Shapes.TextAlign
        Get
            Return textAlign
        End Get
        Set(ByVal Value As Graphics.Shapes.TextAlign)
            textAlign = Value
        End Set
    End Property

End Class

#Region "PDF Page Numbering"
<System.Runtime.InteropServices.ComVisible(True)> _
Public NotInheritable Class PageNumberingRange
    Inherits PDFObject
    Private rangeStartIndex As Integer = 0
    ''' <summary>
    ''' A new range starts at page index 0, counts from 1, uses the Arabic style and has an empty
    ''' prefix and suffix.
    ''' </summary>
    Private rangeStartNumber As Integer = 1
    Private prefix As String = ""
    Private suffix As String = ""
    Private rangeStyle As NumberingStyle = NumberingStyle.Arabic

    Public Sub New()

    End Sub

    Public Property StartPageIndex() As Integer
        Get
            Return rangeStartIndex
        End Get
        Set(ByVal Value As Integer)
            ' Changing this after the range is in a collection does not move it. The collection's
            ' order is fixed only when Add runs.
            rangeStartIndex = Value
        End Set
    End Property
    Public Property StartPageNumber() As Integer
        Get
            Return rangeStartNumber
        End Get
        Set(ByVal Value As Integer)
            rangeStartNumber = Value
        End Set
    End Property
    Public Property PageNumberPrefix() As String
        Get
            Return prefix
        End Get
        Set(ByVal Value As String)
            prefix = Value
        End Set
    End Property
    Public Property PageNumberSuffix() As String
        Get
            Return suffix
        End Get
        Set(ByVal Value As String)
            suffix = Value
        End Set
    End Property
    Public Property NumberingStyle() As NumberingStyle
        Get
            Return rangeStyle
        End Get
        Set(ByVal Value As NumberingStyle)
            rangeStyle = Value
        End Set
    End Property
End Class

<System.Runtime.InteropServices.ComVisible(True)> _
Public NotInheritable Class PageNumberingRangeCollection
    Inherits PDFObject
    Implements IEnumerator, IEnumerable
    ''' <summary>
    ''' GetEnumerator returns this object, so every enumeration of the collection uses this one
    ''' position. A second loop begun before the first ends moves the same index.
    ''' </summary>
    Private enumIndex As Integer = -1
    Private pages As ArrayList = New ArrayList

    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Gives callers inside the assembly the list itself. Items inserted through it bypass the
    ''' ordering that Add keeps.
    ''' </summary>
    Friend ReadOnly Property InnerList() As ArrayList
        Get
            Return pages
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return pages.Count
        End Get
    End Property

    Public Default ReadOnly Property Item(ByVal index As Integer) As PageNumberingRange
        Get
            ' Valid indexes run from 0 to Count - 1. Any other index throws
            ' ArgumentOutOfRangeException.
            If index < 0 OrElse index >= pages.Count Then
                Throw New ArgumentOutOfRangeException("index", index, "The index is out of range.")
            Else
                Return DirectCast(pages(index), PageNumberingRange)
            End If
        End Get
    End Property

#Region "Enumerator"
    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Before the first MoveNext the index is -1, and ArrayList then throws
            ' ArgumentOutOfRangeException.
            Return pages(enumIndex)
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        enumIndex += 1
        ' Running off the end resets the position, so a finished loop leaves the collection ready
        ' for the next one. With two items, the calls return True, True, then False, and the index
        ' resets to -1.
        If enumIndex >= pages.Count Then
            Reset()
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        enumIndex = -1
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Reset()
        Return Me
    End Function
#End Region

    ''' <summary>
    ''' Performs an insertion sort by StartPageIndex. The loop stops at the first entry with a
    ''' larger index, so equal indexes keep the order they were added in. With indexes 0, 5 and 10,
    ''' adding another 5 places it at position 2.
    ''' </summary>
    Public Sub Add(ByVal pageNumberingRange As PageNumberingRange)
        Dim index As Integer = 0
        Dim entry As PageNumberingRange
        While index < pages.Count
            entry = TryCast(pages(index), PageNumberingRange)
            ' Passing Nothing throws NullReferenceException here when the list has entries. Into
            ' an empty list, Nothing is inserted as is.
            If entry.StartPageIndex > pageNumberingRange.StartPageIndex Then
                Exit While
            End If

            index += 1
        End While

        pages.Insert(index, pageNumberingRange)
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        pages.RemoveAt(index)
    End Sub

    Public Sub Remove(ByVal pageNumberingRange As PageNumberingRange)
        ' Removes the first entry equal to the argument and does nothing when no entry matches.
        pages.Remove(pageNumberingRange)
    End Sub

    Public Sub Clear()
        pages.Clear()
    End Sub
End Class
#End Region
End Namespace
