Imports System.IO

Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' The font resource of a page or form: the font dictionary written once for all texts that
    ''' use the same font. Its name is the key in the /Font resource dictionary; numbering and
    ''' writing go to the font definition, which writes the descriptor, descendant font and
    ''' ToUnicode map it needs.
    ''' </summary>
    Friend Class PDFFontResource
        Inherits PDFObject

        Private m_definition As pdf4net_symbol00004.pdf4net_symbol000021

        Friend Sub New(ByVal definition As pdf4net_symbol00004.pdf4net_symbol000021)
            m_definition = definition
        End Sub

        Friend ReadOnly Property Definition() As pdf4net_symbol00004.pdf4net_symbol000021
            Get
                Return m_definition
            End Get
        End Property

        ''' <summary>
        ''' The resource name the content stream selects the font by (/Name Size Tf).
        ''' </summary>
        Friend ReadOnly Property Name() As String
            Get
                Return m_definition.FontID
            End Get
        End Property

        Friend Function GetName() As String
            Return m_definition.FontID
        End Function

        ''' <summary>
        ''' BuiltIn, Type1, TrueType, Type0 or CJK.
        ''' </summary>
        Friend ReadOnly Property Subtype() As String
            Get
                Return m_definition.FontType
            End Get
        End Property

        Friend ReadOnly Property BaseFont() As String
            Get
                Return m_definition.BaseFont
            End Get
        End Property

        Friend ReadOnly Property pdfFontDescriptor() As Global.pdf4net_symbol00005.pdf4net_symbol000041
            Get
                Return m_definition.FontDescriptor
            End Get
        End Property

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            m_definition.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' The definition takes its numbers (descriptor, descendant, ToUnicode, then the font);
        ''' the resource carries the font's number.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            m_definition.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            objectID = m_definition.ObjectNumber
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            m_definition.Document = doc
            m_definition.SaveObject(doc, pdfStream)
        End Sub

        ''' <summary>
        ''' The stream-order writer: the definition writes its objects numbered from objectNumber
        ''' (its Document must be set); the resource carries the font's number.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outStream As Stream, ByRef objectNumber As Integer)
            m_definition.pdf4net_symbol00003(outStream, objectNumber)
            objectID = m_definition.ObjectNumber
        End Sub

        Friend Overrides Sub pdf4net_symbol00004(ByVal outStream As Stream)
            m_definition.pdf4net_symbol00004(outStream)
        End Sub

    End Class
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics
    Partial Public Class PDFFont

        Private m_resource As PDFFontResource
        Private m_underlyingFont As PDFFont

        ''' <summary>
        ''' The font resource the texts of this font are written with; fonts with the same
        ''' definition on one page share one resource (SetCacheFont).
        ''' </summary>
        Friend Property pdfFont() As PDFFontResource
            Get
                If m_resource Is Nothing Then m_resource = New PDFFontResource(Me.FontDefinition)
                Return m_resource
            End Get
            Set(ByVal value As PDFFontResource)
                m_resource = value
            End Set
        End Property

        Friend Function GetResource() As PDFFontResource
            Return Me.pdfFont
        End Function

        ''' <summary>
        ''' Makes the font write its texts with a resource already in use.
        ''' </summary>
        Friend Sub SetCacheFont(ByVal resource As PDFFontResource)
            m_resource = resource
        End Sub

        ''' <summary>
        ''' Builds the font dictionary, with its widths, from the current definition.
        ''' </summary>
        Friend Sub CreateFontWidths()
            m_resource = New PDFFontResource(Me.FontDefinition)
        End Sub

        Friend Sub CountWords()
            CreateFontWidths()
        End Sub

        Friend Function pdf4net_symbol00005() As pdf4net_symbol00004.pdf4net_symbol000021
            Return Me.FontDefinition
        End Function

        ''' <summary>
        ''' The font whose resource this font uses; itself until another font is found equal.
        ''' </summary>
        Friend Property UnderlyingFont() As PDFFont
            Get
                If m_underlyingFont Is Nothing Then Return Me
                Return m_underlyingFont
            End Get
            Set(ByVal value As PDFFont)
                m_underlyingFont = value
            End Set
        End Property

        ''' <summary>
        ''' BuiltIn for a standard font, else the subtype of the font dictionary.
        ''' </summary>
        Friend ReadOnly Property FontSource() As String
            Get
                Return Me.FontDefinition.FontType
            End Get
        End Property

        ''' <summary>
        ''' The key under which the font is listed among the used fonts: its resource name.
        ''' </summary>
        Friend ReadOnly Property FontKey() As String
            Get
                Return Me.FontDefinition.FontID
            End Get
        End Property

        Friend ReadOnly Property Name() As String
            Get
                Return Me.FontDefinition.FontID
            End Get
        End Property

        Friend ReadOnly Property FontDescriptor() As Global.pdf4net_symbol00005.pdf4net_symbol000041
            Get
                Return Me.FontDefinition.FontDescriptor
            End Get
        End Property

        ''' <summary>
        ''' Drops the resource and the glyph tables; the font builds them again when used.
        ''' </summary>
        Friend Sub ReleaseMemory(ByVal all As Boolean)
            If all Then m_resource = Nothing
            m_underlyingFont = Nothing
        End Sub

    End Class
End Namespace
