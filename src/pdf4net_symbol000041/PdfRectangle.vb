' Keeps four coordinates, Llx, Lly, Urx and Ury, and derives width, height, a point pair and a
' flat array from them.
Namespace pdf4net_symbol000041
Friend Class PdfRectangle

	''' <summary>
	''' Values are stored exactly as given; nothing reorders them, so an Urx smaller than Llx is
	''' kept.
	''' </summary>
	Sub New(ByVal llx As Single, ByVal lly As Single, ByVal urx As Single, ByVal ury As Single)
		_llx = llx
		_lly = lly
		_urx = urx
		_ury = ury
	End Sub
#Region "Properties"
    Private _llx As Single
    Public Property Llx() As Single
        Get
            Return Me._llx
        End Get
        Set(ByVal value As Single)
            Me._llx = value
        End Set
    End Property
    Private _lly As Single

    Public Property Lly() As Single
        Get
            Return Me._lly
        End Get
        Set(ByVal value As Single)
            Me._lly = value
        End Set
    End Property
    Private _urx As Single

    Public Property Urx() As Single
        Get
            Return Me._urx
        End Get
        Set(ByVal value As Single)
            Me._urx = value
        End Set
    End Property
    Private _ury As Single

    Public Property Ury() As Single
        Get
            Return Me._ury
        End Get
        Set(ByVal value As Single)
            Me._ury = value
        End Set
    End Property
    ''' <summary>
    ''' Width is Urx minus Llx, so 10 and 110 give 100; if the pair is reversed, the result is
    ''' negative. Height uses Ury minus Lly in the same way.
    ''' </summary>
    Public ReadOnly Property Width() As Single
        Get
            Return Me._urx - Me._llx
        End Get
    End Property
    Public ReadOnly Property Height() As Single
        Get
            Return Me._ury - Me._lly
        End Get
    End Property
#End Region

#Region "methods"
    ''' <summary>
    ''' Returns two points: (Llx, Lly) first and (Urx, Ury) second.
    ''' </summary>
    Public Function ToPoints() As Drawing.PointF()
        Return New Drawing.PointF() {New Drawing.PointF(Me._llx, Me._lly), New Drawing.PointF(Me._urx, Me._ury)}
    End Function
    ''' <summary>
    ''' Each call builds a new array in the order Llx, Lly, Urx, Ury, so changing the array leaves
    ''' the rectangle untouched.
    ''' </summary>
    Public Function ToArray() As Single()
        Return New Single() {Me._llx, Me._lly, Me._urx, Me._ury}
    End Function
#End Region

End Class
End Namespace
