Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' base class for custom brush types
    ''' </summary>
    <ComVisible(True)> Public MustInherit Class PDFCustomBrush
        Inherits PDFBrush
        ''' <summary>
        ''' pattern type used in shaded canvas
        ''' </summary>
        Friend mPattern As Global.pdf4net_symbol000051.PatternObject

        ''' <summary>
        ''' custom brush constructor
        ''' </summary>
        Public Sub New()
            ' A custom brush passes no base colour because it paints through its pattern.
            ' writeGraphicSettings selects "/Pattern cs" for any PDFCustomBrush before it reads
            ' Color, so Color stays Nothing for these brushes.
            MyBase.New(CType(Nothing, PDFBaseColor))
        End Sub

        ''' <summary>
        ''' the pattern that paints with this brush
        ''' </summary>
        Friend ReadOnly Property Pattern As Global.pdf4net_symbol000051.PatternObject
            Get
                ' Derived constructors must set mPattern. writeGraphicSettings reads the pattern's
                ' name for the scn operator and dereferences it without a null check.
                Return mPattern
            End Get
        End Property
    End Class

    ''' <summary>
    ''' represents a gradient brush used on shaded text
    ''' </summary>
    <ComVisible(True)> Public Class PDFGradientBrush
        Inherits PDFCustomBrush

        ''' <summary>
        ''' the graphic object that the gradient fills
        ''' </summary>
        Protected graphic As PDFGraphic

        ''' <summary>
        ''' the start color of the gradient pattern
        ''' </summary>
        Protected mStartColor As PDFColor

        ''' <summary>
        ''' the end color of the gradient pattern
        ''' </summary>
        Protected mEndColor As PDFColor

        ''' <summary>
        ''' PDFGradientBrush default constructor
        ''' </summary>
        Public Sub New()
            ' The pattern is built with a reference to this brush. A derived brush such as
            ' PDFHorizontalGradientBrush therefore hands its own instance to the pattern.
            MyBase.mPattern = New Global.pdf4net_symbol00009.GradientPattern(Me)
        End Sub

        ''' <summary>
        ''' PDFGradientBrush copy constructor
        ''' </summary>
        ''' <param name="gradientBrush">the PDFGradientBrush item to be cloned</param>
        Public Sub New(ByVal gradientBrush As PDFGradientBrush)
            Me.New()
            Me.graphic = gradientBrush.FilledGraphic
            Me.mStartColor = gradientBrush.StartColor
            Me.mEndColor = gradientBrush.EndColor
            ' This replaces the pattern made by Me.New(). The new pattern is created after the
            ' copied fields are set, and it is bound to this brush rather than to the source
            ' brush.
            MyBase.mPattern = New Global.pdf4net_symbol00009.GradientPattern(Me)
        End Sub

        ''' <summary>
        ''' reference to the graphic object that is shaded with the gradient
        ''' </summary>
        Friend Property FilledGraphic As PDFGraphic
            Get
                Return graphic
            End Get
            Set(ByVal value As PDFGraphic)
                graphic = value
            End Set
        End Property

        ''' <summary>
        ''' Paint the artifacts with the color of this brush
        ''' </summary>
        Private Property BrushColor As PDFBaseColor
            Get
                Return color
            End Get
            Set(ByVal value As PDFBaseColor)
                color = value
            End Set
        End Property

        ''' <summary>
        ''' Gradient pattern start color
        ''' </summary>
        Public Property StartColor As PDFColor
            Get
                Return Me.mStartColor
            End Get
            Set(ByVal value As PDFColor)
                Me.mStartColor = value
            End Set
        End Property


        ''' <summary>
        ''' Gradient pattern end color
        ''' </summary>
        Public Property EndColor As PDFColor
            Get
                Return Me.mEndColor
            End Get
            Set(ByVal value As PDFColor)
                Me.mEndColor = value
            End Set
        End Property


    End Class

End Namespace
