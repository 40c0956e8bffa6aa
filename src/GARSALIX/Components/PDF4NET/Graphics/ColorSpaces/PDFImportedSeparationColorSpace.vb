Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    ''' <summary>
    ''' The imported spot color that can be used to draw with spot colors in pdf file
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFImportedSeparationColorSpace
        Inherits PDFSeparationColorSpace

#Region " Private fields "

        Private _name As String
        Private _colorSpace As Shading.PDFSeparationColorSpace

#End Region

#Region " Friend constructors "

        ''' <summary>
        ''' The base constructor still runs, so the inherited defaults ("All", a CMYK alternate and
        ''' the default tint function) stay in place alongside the wrapped space.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal colorSpaceID As String, ByVal baseColorSpace As Shading.PDFSeparationColorSpace)
            _name = name
            ' Drops the first character, so colorSpaceID must have at least one character. For
            ' example, "/CS0" becomes "CS0".
            Me.m_uniqueID = colorSpaceID.Substring(1) ' We remove the slash.
            _colorSpace = baseColorSpace
        End Sub

#End Region

#Region " Public properties "

        ''' <summary>
        ''' Gets the name of the spot color.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

#End Region

#Region " Friend properties "

        Friend ReadOnly Property ColorSpace() As Shading.PDFSeparationColorSpace
            Get
                Return _colorSpace
            End Get
        End Property

#End Region

#Region " Public properties "

        ''' <summary>
        ''' Gets the transform function of the colospace
        ''' </summary>
        Public ReadOnly Property TintTransformation() As PDFFunction
            Get
                ' The tint function comes from the wrapped space, not from the inherited
                ' TintTransform. It is Nothing when no wrapped space was supplied.
                If _colorSpace Is Nothing Then
                    Return Nothing
                End If

                Return _colorSpace.TintTransform
            End Get
        End Property

#End Region

#Region " Protected methods "

        ''' <summary>
        ''' Assigns the current object on the first page of the document. This object will be saved with the first page.
        ''' This prevents the object to be stored in the last xref section which makes the pdf read faster.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)

            ' The wrapped space is placed on the first page together with this object, but only
            ' when it exists.
            If Not _colorSpace Is Nothing Then
                _colorSpace.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

#End Region

    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
    Partial Public Class PDFImportedSeparationColorSpace

        Private m_importedObject As PDFFile.PDFImportedObject

        ''' <summary>
        ''' The copy of the imported colour space that is written for it.
        ''' </summary>
        Friend Property ImportedObject() As PDFFile.PDFImportedObject
            Get
                Return m_importedObject
            End Get
            Set(ByVal value As PDFFile.PDFImportedObject)
                m_importedObject = value
            End Set
        End Property

    End Class
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Shading
    ''' <summary>
    ''' A separation colour space read from a shading or page resource of an imported document.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFSeparationColorSpace
        Inherits ColorSpaces.PDFSeparationColorSpace
    End Class
End Namespace
