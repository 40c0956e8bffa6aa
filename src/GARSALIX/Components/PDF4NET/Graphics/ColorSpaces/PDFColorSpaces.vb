Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

''' <summary>
''' Represents color with defined RGB components.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)>  _
Public Class PDFRgbColor
	Inherits PDFExtendedColor

''' <summary>
''' All three components start at 0, so a default instance prints as "0 0 0".
''' </summary>
Public Sub New()
	MyBase.New(New PDFDeviceColorSpace(PDFDeviceColorSpaceType.Rgb))
End Sub

''' <summary>
''' The Byte parameters already limit each component to 0 to 255, so no range check is needed.
''' </summary>
Public Sub New(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
	Me.New()
	redComponent = r
	greenComponent = g
	blueComponent = b
End Sub

''' <summary>
''' Red component
''' </summary>
Public Property R() As Byte
    Get
        Return Me.redComponent
    End Get
    Set(ByVal value As Byte)
        Me.redComponent = value
    End Set
End Property
Private redComponent As Byte

''' <summary>
''' Green component
''' </summary>
Public Property G() As Byte
    Get
        Return Me.greenComponent
    End Get
    Set(ByVal value As Byte)
        Me.greenComponent = value
    End Set
End Property
Private greenComponent As Byte

''' <summary>
''' Blue component
''' </summary>
Public Property B() As Byte
    Get
        Return Me.blueComponent
    End Get
    Set(ByVal value As Byte)
        Me.blueComponent = value
    End Set
End Property
Private blueComponent As Byte

Public Overrides Function ToString() As String
    ' Each byte is scaled to a fraction from 0 to 1 with up to six decimals. For example, 255,
    ' 128, 0 prints as "1 0.501961 0".
    Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.######} {1:0.######} {2:0.######}", Me.redComponent / 255.0, Me.greenComponent / 255.0, Me.blueComponent / 255.0)
End Function
''' <summary>
''' Determines whether two colors are equal
''' </summary>
Public Overrides Function Equals(ByVal obj As Object) As Boolean
    ' TryCast yields Nothing for a null argument or another type, so those cases return False
    ' instead of throwing.
    Dim colorToCompare As PDFRgbColor = TryCast(obj, PDFRgbColor)
    If colorToCompare Is Nothing Then
        Return False
    End If
    ' Only the three bytes are compared; the colour space is not.
    Return (colorToCompare.R = Me.redComponent) AndAlso (colorToCompare.G = Me.greenComponent) AndAlso (colorToCompare.B = Me.blueComponent)
End Function

''' <summary>
''' Gets hash code
''' </summary>
Public Overrides Function GetHashCode() As Integer
    ' The result depends only on the three bytes, so equal colours always give equal hash codes.
    Return (CInt(Me.redComponent) << (16 + Me.greenComponent) << (8 + Me.blueComponent)).GetHashCode
End Function

Friend Overrides Function StrokeColorCommand() As String
    ' In PDF, SC sets the stroking colour, giving text such as "1 0 0 SC".
    Return (Me.ToString + " SC")
End Function

Friend Overrides Function FillColorCommand() As String
    ' In PDF, sc sets the non-stroking (fill) colour, using the same component text as SC.
    Return (Me.ToString + " sc")
End Function

End Class


''' <summary>
''' Represents collection of the separation color space
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class PDFSeparationColorSpaceCollection
    Inherits System.Collections.CollectionBase

	Public Sub New()
		MyBase.New()
	End Sub
#Region "Public members"


	''' <summary>
	''' Gets or sets the element at the specified index
	''' </summary>
	Default Public Property Item(ByVal index As Integer) As PDFSeparationColorSpace
		Get
			' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException.
			Return CType(List(index), PDFSeparationColorSpace)
		End Get
		Set(ByVal value As PDFSeparationColorSpace)
			List(index) = value
		End Set
	End Property

	''' <summary>
	''' Adds an spot color space at the end of the collection
	''' </summary>
	Public Function Add(ByVal value As PDFSeparationColorSpace) As Integer
		' Returns the index of the new item. Duplicates are accepted, but CollectionBase rejects
		' Nothing with ArgumentNullException.
		Return List.Add(value)
	End Function

	''' <summary>
	''' Determines the index of a specific color space in the collection
	''' </summary>
	Public Function IndexOf(ByVal value As PDFSeparationColorSpace) As Integer
		' Returns -1 when no item matches under Equals.
		Return List.IndexOf(value)
	End Function

	''' <summary>
	''' Inserts an color space into the collection at the specified index
	''' </summary>
	Public Sub Insert(ByVal index As Integer, ByVal value As PDFSeparationColorSpace)
		' The index may range from 0 to Count, and Count appends at the end.
		List.Insert(index, value)
	End Sub

	''' <summary>
	''' Removes the first occurrence of a specific color space from the collection
	''' </summary>
	Public Sub Remove(ByVal value As PDFSeparationColorSpace)
		' CollectionBase throws ArgumentException when the value is not present.
		List.Remove(value)
	End Sub

	''' <summary>
	''' Determines whether collection contains a specific color space
	''' </summary>
	Public Function Contains(ByVal value As PDFSeparationColorSpace) As Boolean
		Return List.Contains(value)
	End Function
#End Region
End Class

End Namespace
