Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Graphics
    ''' <summary>
    ''' This class encapsulates a hatched brush.
    ''' </summary>
    <ComVisible(True)> Public Class PDFHatchBrush
        Inherits PDFCustomBrush
        Private hatchStyle As HatchType

        ''' <summary>
        ''' PDFHatchBrush constructor
        ''' </summary>
        ''' <param name="hatchType">the hatch type</param>
        Public Sub New(ByVal hatchType As HatchType)
            Me.hatchStyle = hatchType
            ' The pattern is created before it is sized. All four size values start at 5, giving 5
            ' by 5 cells until the size properties are set.
            MyBase.mPattern = New pdf4net_symbol00004.f()
            Dim hatchPattern As pdf4net_symbol00004.f = CType(MyBase.mPattern, pdf4net_symbol00004.f)
            Dim v As Single = 5.0F
            hatchPattern.pdf4net_symbol00007(v)
            hatchPattern.pdf4net_symbol00006(v)
            DirectCast(hatchPattern, pdf4net_symbol000051.pdf4net_symbol000021).pdf4net_symbol00005(v)
            DirectCast(hatchPattern, pdf4net_symbol000051.pdf4net_symbol000021).pdf4net_symbol00001(v)
            hatchPattern.pdf4net_symbol00001(hatchType)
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
            End Set
        End Property

        ''' <summary>
        ''' HatchColor property
        ''' </summary>
        Public Property HatchColor As PDFBaseColor
            Get
                ' The hatch colour is held only by the pattern. The brush's own Color stays
                ' Nothing.
                Return CType(MyBase.mPattern, pdf4net_symbol00004.f).pdf4net_symbol00002()
            End Get
            Set(ByVal value As PDFBaseColor)
                CType(MyBase.mPattern, pdf4net_symbol00004.f).pdf4net_symbol00002(value)
            End Set
        End Property

        ''' <summary>
        ''' HatchHorizontalSize property
        ''' </summary>
        Public Property HatchHorizontalSize As Single
            Get
                Return DirectCast(CType(MyBase.mPattern, pdf4net_symbol00004.f), pdf4net_symbol000051.pdf4net_symbol000021).pdf4net_symbol00001()
            End Get
            Set(ByVal value As Single)
                ' The horizontal size is held twice on the pattern, once through its base pattern
                ' type and once through the hatch type. The setter writes both so they stay equal.
                ' The getter reads the base one.
                DirectCast(CType(MyBase.mPattern, pdf4net_symbol00004.f), pdf4net_symbol000051.pdf4net_symbol000021).pdf4net_symbol00001(value)
                CType(MyBase.mPattern, pdf4net_symbol00004.f).pdf4net_symbol00006(value)
            End Set
        End Property


        ''' <summary>
        ''' HatchVerticalSize property
        ''' </summary>
        Public Property HatchVerticalSize As Single
            Get
                Return DirectCast(CType(MyBase.mPattern, pdf4net_symbol00004.f), pdf4net_symbol000051.pdf4net_symbol000021).pdf4net_symbol00005()
            End Get
            Set(ByVal value As Single)
                ' The vertical size is held twice as well, and the setter writes both copies.
                DirectCast(CType(MyBase.mPattern, pdf4net_symbol00004.f), pdf4net_symbol000051.pdf4net_symbol000021).pdf4net_symbol00005(value)
                CType(MyBase.mPattern, pdf4net_symbol00004.f).pdf4net_symbol00007(value)
            End Set
        End Property


    End Class
End Namespace
