' Holds an imported page's rotation, its five page boxes and its separation info exactly as given
' to the constructor, and exposes them read-only. Only the resources can be replaced, and only
' from inside the assembly. FixColorSpace reads those resources and registers each "/Separation"
' color space in ResourceManager under its resource name, so the page's spot colors can be looked
' up after import.
#Region "Imports"

Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.PDFTypes
Imports GARSALIX.Components.PDF4NET.Resources

#End Region


Namespace GARSALIX.Components.PDF4NET.PDFFile
	<System.Runtime.InteropServices.ComVisible(True)> Public Class PDFImportedPageInfo
		Private _Rotate As Integer
		Private _MediaBox As PDFRect
		Private _CropBox As PDFRect
		Private _ArtBox As PDFRect
		Private _TrimBox As PDFRect
		Private _BleedBox As PDFRect
		Private _SeparationInfo As PDFSeparationInfo
		Private _Resources As PDFPageResources
		''' <summary>
		''' Starts empty and is filled only by FixColorSpace. Nothing is added when the page has no
		''' resources or no separation color spaces.
		''' </summary>
		Private _ResourceManager As Resources.PDFResourceManager = New Resources.PDFResourceManager()

		' <summary>
		' Creates new instance of PDFImportedPageInfo.
		' </summary>
		Friend Sub New(ByVal rotate As Integer, ByVal mediaBox As PDFRect, ByVal cropBox As PDFRect, ByVal artBox As PDFRect, ByVal trimBox As PDFRect, ByVal bleedBox As PDFRect, ByVal separationInfo As PDFSeparationInfo, ByVal resources As PDFPageResources)
			_Rotate = rotate
			_MediaBox = mediaBox
			_CropBox = cropBox
			_ArtBox = artBox
			_TrimBox = trimBox
			_BleedBox = bleedBox
			_SeparationInfo = separationInfo
			_Resources = resources
		End Sub

		' <summary>
		' Gets rotation of a page, clock wise. Rotate angle can be 0, 90, 180 or 270.
		' </summary>
		Public ReadOnly Property Rotate() As Integer
			Get
				Return _Rotate
			End Get
		End Property

		Public ReadOnly Property MediaBox() As PDFRect
			Get
				Return _MediaBox
			End Get
		End Property

		Public ReadOnly Property CropBox() As PDFRect
			Get
				Return _CropBox
			End Get
		End Property

		Public ReadOnly Property ArtBox() As PDFRect
			Get
				Return _ArtBox
			End Get
		End Property

		Public ReadOnly Property TrimBox() As PDFRect
			Get
				Return _TrimBox
			End Get
		End Property

		Public ReadOnly Property BleedBox() As PDFRect
			Get
				Return _BleedBox
			End Get
		End Property

		Public ReadOnly Property SeparationInfo() As PDFSeparationInfo
			Get
				Return _SeparationInfo
			End Get
		End Property

		Friend Property Resources() As PDFPageResources
			Get
				Return _Resources
			End Get
			Set(ByVal Value As PDFPageResources)
				_Resources = Value
			End Set
		End Property

		Public ReadOnly Property ResourceManager() As Resources.PDFResourceManager
			Get
				Return _ResourceManager
			End Get
		End Property

		''' <summary>
		''' Walks the color space references and keeps those whose target is an imported
		''' "/Separation" space with a second element. That element is read as ASCII, trimmed, and
		''' its first character dropped, so " /Spot1 " becomes "Spot1". The result is wrapped in a
		''' PDFImportedSeparationColorSpace that keeps the original imported object. References of
		''' other families are skipped. An element that is empty after trimming would fail in
		''' Substring.
		''' </summary>
		Friend Sub FixColorSpace()
			If _Resources Is Nothing Then
				Return
			End If
			If _Resources.ColorSpacesReferences IsNot Nothing AndAlso _Resources.ColorSpacesReferences.Count > 0 Then
				For i As Integer = 0 To _Resources.ColorSpacesReferences.Count - 1
					Dim nameObject As GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject
					Dim imported As PDFImportedColorSpace
					Dim obj As Byte()
					Dim separationColorSpace As GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.PDFImportedSeparationColorSpace
					nameObject = CType(_Resources.ColorSpacesReferences(i), GARSALIX.Components.PDF4NET.PDFFile.NonModel_Items.PDFNameObject)
					imported = TryCast(nameObject.ReferedObject, PDFImportedColorSpace)
					obj = If(imported Is Nothing, Nothing, imported.GetElement(1))
					If imported IsNot Nothing AndAlso imported.Family = "/Separation" AndAlso obj IsNot Nothing Then
						separationColorSpace = New Graphics.ColorSpaces.PDFImportedSeparationColorSpace(System.Text.Encoding.ASCII.GetString(obj).Trim().Substring(1), nameObject.ReferenceName, Nothing)
						separationColorSpace.ImportedObject = imported
						Me._ResourceManager.ColorSpaces.AddColorSpace(separationColorSpace)
					End If
				Next
			End If
		End Sub
	End Class
End Namespace
