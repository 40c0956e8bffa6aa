Imports System.Globalization
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00002
#Region "pdfnumber"
Friend Class PdfNumber
Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008

	''' <summary>
	''' Leaves the value at its default of 0.0, which ToString writes as "0".
	''' </summary>
	Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' With no explicit MyBase.New call, Visual Basic calls the base class's parameterless
	''' constructor before storing the value.
	''' </summary>
	Sub New(ByVal _value As Double)
        Me._numberValue = _value
	End Sub

#Region "Properties"
    Private _numberValue As Double
    Public Property NumberValue() As Double
        Get
            Return Me._numberValue
        End Get
        Set(ByVal value As Double)
            Me._numberValue = value
        End Set
    End Property

#End Region

#Region "object override methods"
    ''' <summary>
    ''' Writes at most six decimals with no trailing zeros, no exponent and "." as separator. For
    ''' example, 3.0 gives "3", 0.1234567 gives "0.123457" and 0.0000001 gives "0".
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        ' NaN and infinities come out as the invariant culture's "NaN" and "Infinity" text rather
        ' than digits.
        Return Me._numberValue.ToString("0.######", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The written text depends only on the stored value; xrefId, securityManager and position are
    ''' not used here.
    ''' </summary>
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        ' The formatted value and the stream go to the inherited pdf4net_symbol00004.
        Me.pdf4net_symbol00004(stream, Me.ToString())
    End Sub

#End Region

End Class
#End Region
#Region "pdfnumbercollection"
''' <summary>
''' Holds any pdf4net_symbol000011, not only numbers. Remove throws ArgumentException when the item
''' is absent.
''' </summary>
Friend Class PdfNumberCollection
Inherits CollectionBase
''' <summary>
''' Indexes are zero-based; an index outside 0 to Count-1 makes CollectionBase throw
''' ArgumentOutOfRangeException.
''' </summary>
Default Public Shadows Property Item(ByVal index As Integer) As Global.pdf4net_symbol00008.pdf4net_symbol000011
	Get
		Return CType(List.Item(index), Global.pdf4net_symbol00008.pdf4net_symbol000011)
	End Get
	Set (ByVal value As Global.pdf4net_symbol00008.pdf4net_symbol000011)
		List.Item(index) = value
	End Set
End Property
Public Function Add(ByVal item As Global.pdf4net_symbol00008.pdf4net_symbol000011) As Integer
	' Returns the new item's zero-based index, which equals Count before the call.
	Return List.Add(item)
End Function
Public Function IndexOf(ByVal item As Global.pdf4net_symbol00008.pdf4net_symbol000011) As Integer
	' Returns -1 when no stored item equals the argument.
	Return List.IndexOf(item)
End Function
Public Sub Insert(ByVal index As Integer, ByVal item As Global.pdf4net_symbol00008.pdf4net_symbol000011)
	' An index equal to Count appends the item; a larger one throws.
	List.Insert(index, item)
End Sub
Public Sub Remove(ByVal item As Global.pdf4net_symbol00008.pdf4net_symbol000011)
	List.Remove(item)
End Sub
Public Function Contains(ByVal item As Global.pdf4net_symbol00008.pdf4net_symbol000011) As Boolean
	Return List.Contains(item)
End Function

End Class
#End Region
End Namespace
