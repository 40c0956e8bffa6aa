' Hatch-pattern brush. The constructor builds a HatchPattern, and every property after it reads or
' writes that pattern, so the style, color and cell size live in the pattern object.
' PDFGraphic.writeGraphicSettings selects that pattern with "/Pattern cs" and "/name scn" when
' this brush fills a shape. Only the hatch style is also kept in a field here.
Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' This class encapsulates a hatched brush.
    ''' </summary>
    <ComVisible(True)> Public Class PDFHatchBrush
        Inherits PDFCustomBrush
        ''' <summary>
        ''' Holds the hatch style for the HatchType getter; the setter writes both this field and
        ''' the pattern so the two stay equal.
        ''' </summary>
        Private hatchStyle As HatchType

        ''' <summary>
        ''' PDFHatchBrush constructor
        ''' </summary>
        ''' <param name="hatchType">the hatch type</param>
        Public Sub New(ByVal hatchType As HatchType)
            Me.hatchStyle = hatchType
            MyBase.mPattern = New Global.pdf4net_symbol00004.HatchPattern()
            Dim hatchPattern As Global.pdf4net_symbol00004.HatchPattern = CType(MyBase.mPattern, Global.pdf4net_symbol00004.HatchPattern)
            ' A 5-unit cell whose steps equal its size, so each tile starts where the previous one
            ' ends and the hatch repeats without gaps or overlap.
            Dim v As Single = 5.0F
            hatchPattern.CellHeight = v
            hatchPattern.CellWidth = v
            hatchPattern.YStep = v
            hatchPattern.XStep = v
            hatchPattern.HatchStyle = hatchType
        End Sub

        ''' <summary>
        ''' HatchType property
        ''' </summary>
        Public Property HatchType As HatchType
            Get
                Return Me.hatchStyle
            End Get
            Set(ByVal value As HatchType)
                Me.hatchStyle = value
                HatchPattern.HatchStyle = value
            End Set
        End Property

        ''' <summary>
        ''' HatchColor property
        ''' </summary>
        Public Property HatchColor As PDFBaseColor
            Get
                ' The constructor assigns no color, so this returns whatever the pattern holds
                ' until a color is set.
                Return HatchPattern.ForegroundColor
            End Get
            Set(ByVal value As PDFBaseColor)
                HatchPattern.ForegroundColor = value
            End Set
        End Property

        ''' <summary>
        ''' HatchHorizontalSize property
        ''' </summary>
        Public Property HatchHorizontalSize As Single
            Get
                Return HatchPattern.XStep
            End Get
            Set(ByVal value As Single)
                ' Step and cell width change together to keep the tiles abutting; setting 8 makes
                ' each tile 8 wide and repeats it every 8 units.
                HatchPattern.XStep = value
                HatchPattern.CellWidth = value
            End Set
        End Property


        ''' <summary>
        ''' HatchVerticalSize property
        ''' </summary>
        Public Property HatchVerticalSize As Single
            Get
                Return HatchPattern.YStep
            End Get
            Set(ByVal value As Single)
                HatchPattern.YStep = value
                HatchPattern.CellHeight = value
            End Set
        End Property



        ''' <summary>
        ''' The cast relies on mPattern still holding the HatchPattern that the constructor created.
        ''' </summary>
        Private ReadOnly Property HatchPattern() As Global.pdf4net_symbol00004.HatchPattern
            Get
                Return CType(MyBase.mPattern, Global.pdf4net_symbol00004.HatchPattern)
            End Get
        End Property

    End Class
End Namespace
