Option Explicit On
Option Strict On

Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol00004
    ''' <summary>
    ''' A tiling pattern (PatternType 1) whose cell content is drawn by the subclass: the cell is
    ''' CellWidth x CellHeight, repeated every XStep x YStep (the cell size when no step is set).
    ''' </summary>
    Friend MustInherit Class PDFTilingPattern
        Inherits TilingPatternObject

        ''' <summary>1 coloured (the cell sets its colours), 2 uncoloured.</summary>
        Protected m_paintType As Integer = 1
        ''' <summary>1 constant spacing, 2 no distortion, 3 constant spacing and faster tiling.</summary>
        Protected m_tilingType As Integer = 1
        Protected m_cellWidth As Single = 5
        Protected m_cellHeight As Single = 5

        Friend Sub New()
            MyBase.New()
        End Sub

        Friend Property CellWidth() As Single
            Get
                Return m_cellWidth
            End Get
            Set(ByVal value As Single)
                m_cellWidth = value
            End Set
        End Property

        Friend Property CellHeight() As Single
            Get
                Return m_cellHeight
            End Get
            Set(ByVal value As Single)
                m_cellHeight = value
            End Set
        End Property

        ''' <summary>
        ''' The operators that draw one cell, in the document's colour space.
        ''' </summary>
        Friend MustOverride Function GetContentBytes(ByVal colorSpace As ColorSpace) As Byte()

        ''' <summary>
        ''' Sets the dictionary entries from the cell (paint and tiling type, /BBox, steps) and
        ''' gives the cell content.
        ''' </summary>
        Friend Overrides Function GetPatternContent(ByVal colorSpace As ColorSpace) As Byte()
            Dim content As Byte() = GetContentBytes(colorSpace)
            intPaintType = m_paintType
            intTilingType = m_tilingType
            sngXPos = m_cellWidth
            sngYPos = m_cellHeight
            If sngXStep <= 0 Then sngXStep = m_cellWidth
            If sngYStep <= 0 Then sngYStep = m_cellHeight
            Return content
        End Function
    End Class
End Namespace

Namespace pdf4net_symbol000051
    Partial Friend Class PatternObject
        ''' <summary>
        ''' Sets the document whose colour space, compression and security the pattern is written
        ''' with.
        ''' </summary>
        Friend Overloads Sub pdf4net_symbol00001(ByVal document As PDFDocument)
            pdfDocument = document
        End Sub

        ''' <summary>
        ''' The object number of the written pattern.
        ''' </summary>
        Friend ReadOnly Property ObjectBase() As Long
            Get
                Return ObjectNumber
            End Get
        End Property
    End Class
End Namespace
