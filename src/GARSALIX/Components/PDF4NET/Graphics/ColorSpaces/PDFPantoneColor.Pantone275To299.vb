' Supplies a fixed set of named spot colours as shared read-only properties on PDFPantoneColor,
' and every property builds its colour the same way on every read. A getter creates a
' PDFType2Function and sets its C1 array to four output values. It then attaches that function as
' the tint transform of a new PDFSeparationColorSpace, whose Colorant carries the ink name, and
' passes that space to the PDFPantoneColor constructor. No field stores a result, so each access
' produces a new function, colour space and colour. The properties share no state and need no call
' order. This part of the partial class only adds members to the type that inherits
' PDFSeparationColor.
Option Strict On
Option Explicit On
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

#Region "Pantone"

    ''' <summary>Pantone 275 C color</summary> 
    Public Shared ReadOnly Property PANTONE275() As PDFPantoneColor
        Get
            ' PDFType2Function stands for the PDF exponential interpolation function, which maps
            ' an input tint t to C0 + t^N × (C1 − C0) for each output component. That class
            ' decides what the Boolean passed to its constructor means, and every getter here
            ' passes True.
            Dim tintFunction As New PDFType2Function(True)
            ' C1 is the function's output at tint 1. Since 1 raised to any N is 1, full tint
            ' returns {0.98, 1, 0, 0.43} whatever C0 and N hold. The literals are Double constants
            ' narrowed to Single, so each stored value is the nearest Single rather than the exact
            ' decimal.
            tintFunction.C1 = New Single() {0.98, 1, 0, 0.43}
            ' A new separation space is constructed on each read, so the space built here belongs
            ' to one read of PANTONE275 only.
            Dim tintTransform As New PDFSeparationColorSpace
            ' The Colorant string is the separation name emitted for the ink. Under the PDF
            ' Separation rules, an output device chooses the plate by this exact name. Spelling,
            ' spacing and case must stay as written, or the colour goes onto a differently named
            ' separation.
            tintTransform.Colorant = "PANTONE 275 C"
            ' In the PDF Separation model, the tint transform turns the single tint component into
            ' values in the alternate colour space. The four entries of C1 therefore need an
            ' alternate space with exactly four components.
            tintTransform.TintTransform = tintFunction
            ' The result is a PDFSeparationColor by inheritance and can be passed wherever one is
            ' accepted. The tint it starts with is decided inside that constructor, not in this
            ' getter.
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 276 C color</summary> 
    Public Shared ReadOnly Property PANTONE276() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint yields {1, 1, 0, 0.58}. Compared with PANTONE275, the first component
            ' rises from 0.98 to 1 and the fourth from 0.43 to 0.58.
            tintFunction.C1 = New Single() {1, 1, 0, 0.58}
            Dim tintTransform As New PDFSeparationColorSpace
            ' Every getter in this file sets a different colorant string. If two properties shared
            ' one, both would refer to the same separation while possibly supplying different
            ' alternate values.
            tintTransform.Colorant = "PANTONE 276 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2705 C color</summary> 
    Public Shared ReadOnly Property PANTONE2705() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' If C0 is all zeros and N is 1, tint 0.5 gives {0.2, 0.15, 0, 0}. Other C0 or N
            ' values change intermediate tints but never the full-tint result.
            tintFunction.C1 = New Single() {0.4, 0.3, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2705 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2715 C color</summary> 
    Public Shared ReadOnly Property PANTONE2715() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The last two components are 0, so with a zero C0 they stay 0 at every tint. Only the
            ' first two grow, reaching 0.57 and 0.45 at full tint.
            tintFunction.C1 = New Single() {0.57, 0.45, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2715 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2725 C color</summary> 
    Public Shared ReadOnly Property PANTONE2725() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Colour-space components run from 0 to 1, and PDF consumers bring out-of-range values
            ' back to the nearest valid one. The largest value here, 0.77, stays inside that span,
            ' and any edited value should as well.
            tintFunction.C1 = New Single() {0.77, 0.68, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2725 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2735 C color</summary> 
    Public Shared ReadOnly Property PANTONE2735() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.2 gives {0.2, 0.19, 0, 0.006}, each entry of C1
            ' scaled by 0.2.
            tintFunction.C1 = New Single() {1, 0.95, 0, 0.03}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2735 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2745 C color</summary> 
    Public Shared ReadOnly Property PANTONE2745() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The first three components match PANTONE2735; only the fourth changes, from 0.03 to
            ' 0.15.
            tintFunction.C1 = New Single() {1, 0.95, 0, 0.15}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2745 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2755 C color</summary> 
    Public Shared ReadOnly Property PANTONE2755() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint gives {1, 0.97, 0, 0.3}. PANTONE2765 below keeps the first three values
            ' and sets the fourth to 0.45.
            tintFunction.C1 = New Single() {1, 0.97, 0, 0.3}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2755 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2765 C color</summary> 
    Public Shared ReadOnly Property PANTONE2765() As PDFPantoneColor
        Get
            ' Properties in this region are not declared in the numeric order of their names. Each
            ' getter stands alone, so moving or inserting entries changes no behaviour.
            Dim tintFunction As New PDFType2Function(True)
            ' With N of 2 and a zero C0, tint 0.5 scales C1 by 0.25 instead of 0.5, giving {0.25,
            ' 0.2425, 0, 0.1125}. The exponent bends intermediate tints but leaves both endpoints
            ' fixed.
            tintFunction.C1 = New Single() {1, 0.97, 0, 0.45}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2765 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2706 C color</summary> 
    Public Shared ReadOnly Property PANTONE2706() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' This has the smallest first component so far, 0.19. With a zero C0 and N of 1, tint
            ' 0.5 yields {0.095, 0.045, 0, 0}.
            tintFunction.C1 = New Single() {0.19, 0.09, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2706 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2716 C color</summary> 
    Public Shared ReadOnly Property PANTONE2716() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {0.45, 0.29, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2716 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2726 C color</summary> 
    Public Shared ReadOnly Property PANTONE2726() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.25 yields {0.1975, 0.165, 0, 0}.
            tintFunction.C1 = New Single() {0.79, 0.66, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2726 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2736 C color</summary> 
    Public Shared ReadOnly Property PANTONE2736() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The first component is 1 and the last two are 0, so full tint gives {1, 0.91, 0, 0}.
            tintFunction.C1 = New Single() {1, 0.91, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2736 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2746 C color</summary> 
    Public Shared ReadOnly Property PANTONE2746() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Compared with PANTONE2736, the second component rises from 0.91 to 0.92 and the
            ' fourth goes from 0 to 0.1.
            tintFunction.C1 = New Single() {1, 0.92, 0, 0.1}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2746 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2756 C color</summary> 
    Public Shared ReadOnly Property PANTONE2756() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.1 gives {0.1, 0.094, 0, 0.029}.
            tintFunction.C1 = New Single() {1, 0.94, 0, 0.29}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2756 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2766 C color</summary> 
    Public Shared ReadOnly Property PANTONE2766() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The first three components match PANTONE2756; the fourth is 0.47 instead of 0.29.
            tintFunction.C1 = New Single() {1, 0.94, 0, 0.47}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2766 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2707 C color</summary> 
    Public Shared ReadOnly Property PANTONE2707() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint yields {0.17, 0.06, 0, 0} as Single values. Widening one back to Double
            ' does not give exactly 0.17, so equality tests against these Double literals can
            ' fail.
            tintFunction.C1 = New Single() {0.17, 0.06, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2707 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2717 C color</summary> 
    Public Shared ReadOnly Property PANTONE2717() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {0.29, 0.12, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2717 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2727 C color</summary> 
    Public Shared ReadOnly Property PANTONE2727() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.355, 0.21, 0, 0}.
            tintFunction.C1 = New Single() {0.71, 0.42, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2727 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2747 C color</summary> 
    Public Shared ReadOnly Property PANTONE2747() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {1, 0.85, 0, 0.13}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2747 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2757 C color</summary> 
    Public Shared ReadOnly Property PANTONE2757() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 gives {0.5, 0.41, 0, 0.15}.
            tintFunction.C1 = New Single() {1, 0.82, 0, 0.3}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2757 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2767 C color</summary> 
    Public Shared ReadOnly Property PANTONE2767() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Among PANTONE2747, PANTONE2757 and this entry, the fourth component climbs from 0.13
            ' through 0.3 to 0.54, while the second falls from 0.85 to 0.78.
            tintFunction.C1 = New Single() {1, 0.78, 0, 0.54}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2767 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2708 C color</summary> 
    Public Shared ReadOnly Property PANTONE2708() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint returns {0.26, 0.1, 0, 0}. Both trailing entries are 0, as in the other
            ' lighter entries of this file.
            tintFunction.C1 = New Single() {0.26, 0.1, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2708 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2718 C color</summary> 
    Public Shared ReadOnly Property PANTONE2718() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.335, 0.205, 0, 0}.
            tintFunction.C1 = New Single() {0.67, 0.41, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2718 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2728 C color</summary> 
    Public Shared ReadOnly Property PANTONE2728() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.25 yields {0.24, 0.1725, 0, 0}.
            tintFunction.C1 = New Single() {0.96, 0.69, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2728 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2738 C color</summary> 
    Public Shared ReadOnly Property PANTONE2738() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint gives {1, 0.87, 0, 0.02}; the small fourth value 0.02 is stored as the
            ' nearest Single.
            tintFunction.C1 = New Single() {1, 0.87, 0, 0.02}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2738 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2748 C color</summary> 
    Public Shared ReadOnly Property PANTONE2748() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {1, 0.88, 0, 0.14}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2748 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2758 C color</summary> 
    Public Shared ReadOnly Property PANTONE2758() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.5, 0.4, 0, 0.13}.
            tintFunction.C1 = New Single() {1, 0.8, 0, 0.26}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2758 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2768 C color</summary> 
    Public Shared ReadOnly Property PANTONE2768() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.5, 0.39, 0, 0.22}.
            tintFunction.C1 = New Single() {1, 0.78, 0, 0.44}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2768 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 277 C color</summary> 
    Public Shared ReadOnly Property PANTONE277() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.135, 0.035, 0, 0}.
            tintFunction.C1 = New Single() {0.27, 0.07, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 277 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 278 C color</summary> 
    Public Shared ReadOnly Property PANTONE278() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {0.39, 0.14, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 278 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 279 C color</summary> 
    Public Shared ReadOnly Property PANTONE279() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.34, 0.17, 0, 0}.
            tintFunction.C1 = New Single() {0.68, 0.34, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 279 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 280 C color</summary> 
    Public Shared ReadOnly Property PANTONE280() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint gives {1, 0.72, 0, 0.18}. PANTONE281 keeps the first three values and
            ' changes only the fourth.
            tintFunction.C1 = New Single() {1, 0.72, 0, 0.18}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 280 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 281 C color</summary> 
    Public Shared ReadOnly Property PANTONE281() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The fourth component is 0.32 here, against 0.18 in PANTONE280; the other three are
            ' identical.
            tintFunction.C1 = New Single() {1, 0.72, 0, 0.32}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 281 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 282 C color</summary> 
    Public Shared ReadOnly Property PANTONE282() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.5, 0.34, 0, 0.27}.
            tintFunction.C1 = New Single() {1, 0.68, 0, 0.54}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 282 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 283 C color</summary> 
    Public Shared ReadOnly Property PANTONE283() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.2 yields {0.07, 0.018, 0, 0}.
            tintFunction.C1 = New Single() {0.35, 0.09, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 283 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 284 C color</summary> 
    Public Shared ReadOnly Property PANTONE284() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {0.55, 0.19, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 284 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 285 C color</summary> 
    Public Shared ReadOnly Property PANTONE285() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.445, 0.215, 0, 0}.
            tintFunction.C1 = New Single() {0.89, 0.43, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 285 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 286 C color</summary> 
    Public Shared ReadOnly Property PANTONE286() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint returns {1, 0.66, 0, 0.02}.
            tintFunction.C1 = New Single() {1, 0.66, 0, 0.02}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 286 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 287 C color</summary> 
    Public Shared ReadOnly Property PANTONE287() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {1, 0.68, 0, 0.12}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 287 C"
            tintTransform.TintTransform = tintFunction
            ' Comparing two reads of this property with Is gives False, because each read returns
            ' an object made by New here.
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 288 C color</summary> 
    Public Shared ReadOnly Property PANTONE288() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.75 yields {0.75, 0.5025, 0, 0.1725}.
            tintFunction.C1 = New Single() {1, 0.67, 0, 0.23}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 288 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 289 C color</summary> 
    Public Shared ReadOnly Property PANTONE289() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint returns {1, 0.64, 0, 0.6}, which has one of the larger fourth components
            ' in the file.
            tintFunction.C1 = New Single() {1, 0.64, 0, 0.6}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 289 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 290 C color</summary> 
    Public Shared ReadOnly Property PANTONE290() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.125, 0.01, 0, 0}.
            tintFunction.C1 = New Single() {0.25, 0.02, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 290 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 291 C color</summary> 
    Public Shared ReadOnly Property PANTONE291() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {0.33, 0.03, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 291 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 292 C color</summary> 
    Public Shared ReadOnly Property PANTONE292() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.245, 0.055, 0, 0}.
            tintFunction.C1 = New Single() {0.49, 0.11, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 292 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 293 C color</summary> 
    Public Shared ReadOnly Property PANTONE293() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint gives {1, 0.57, 0, 0.02}. PANTONE295 reuses the same first three values,
            ' with 0.4 as the fourth.
            tintFunction.C1 = New Single() {1, 0.57, 0, 0.02}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 293 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 294 C color</summary> 
    Public Shared ReadOnly Property PANTONE294() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The second component is 0.58, one step above PANTONE293's 0.57, and the fourth is
            ' 0.21.
            tintFunction.C1 = New Single() {1, 0.58, 0, 0.21}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 294 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 295 C color</summary> 
    Public Shared ReadOnly Property PANTONE295() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The first three components equal those of PANTONE293; only the fourth differs.
            tintFunction.C1 = New Single() {1, 0.57, 0, 0.4}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 295 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 296 C color</summary> 
    Public Shared ReadOnly Property PANTONE296() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The fourth component, 0.7, is the largest in this file, and the second falls to
            ' 0.46.
            tintFunction.C1 = New Single() {1, 0.46, 0, 0.7}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 296 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2905 C color</summary> 
    Public Shared ReadOnly Property PANTONE2905() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.205, 0.01, 0, 0}.
            tintFunction.C1 = New Single() {0.41, 0.02, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2905 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2915 C color</summary> 
    Public Shared ReadOnly Property PANTONE2915() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            tintFunction.C1 = New Single() {0.59, 0.07, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2915 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2925 C color</summary> 
    Public Shared ReadOnly Property PANTONE2925() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.4 yields {0.34, 0.096, 0, 0}.
            tintFunction.C1 = New Single() {0.85, 0.24, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2925 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2935 C color</summary> 
    Public Shared ReadOnly Property PANTONE2935() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint gives {1, 0.46, 0, 0}, with no fourth component, unlike PANTONE2945 and
            ' PANTONE2955 that follow.
            tintFunction.C1 = New Single() {1, 0.46, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2935 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2945 C color</summary> 
    Public Shared ReadOnly Property PANTONE2945() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The first three components match PANTONE2955; the fourth is 0.14 here and 0.37
            ' there.
            tintFunction.C1 = New Single() {1, 0.45, 0, 0.14}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2945 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2955 C color</summary> 
    Public Shared ReadOnly Property PANTONE2955() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With N of 2 and a zero C0, tint 0.5 scales by 0.25, giving {0.25, 0.1125, 0,
            ' 0.0925}.
            tintFunction.C1 = New Single() {1, 0.45, 0, 0.37}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2955 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 2965 C color</summary> 
    Public Shared ReadOnly Property PANTONE2965() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Of the entries whose first component is 1, this has the smallest second component,
            ' 0.38, and its fourth is 0.64.
            tintFunction.C1 = New Single() {1, 0.38, 0, 0.64}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 2965 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 297 C color</summary> 
    Public Shared ReadOnly Property PANTONE297() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' The second component, 0.01, is the smallest non-zero value in this file.
            tintFunction.C1 = New Single() {0.49, 0.01, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 297 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 298 C color</summary> 
    Public Shared ReadOnly Property PANTONE298() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' With a zero C0 and N of 1, tint 0.5 yields {0.345, 0.035, 0, 0}.
            tintFunction.C1 = New Single() {0.69, 0.07, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            tintTransform.Colorant = "PANTONE 298 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

    ''' <summary>Pantone 299 C color</summary> 
    Public Shared ReadOnly Property PANTONE299() As PDFPantoneColor
        Get
            Dim tintFunction As New PDFType2Function(True)
            ' Full tint returns {0.85, 0.19, 0, 0}. The first value equals PANTONE2925's, and the
            ' second is lower than its 0.24.
            tintFunction.C1 = New Single() {0.85, 0.19, 0, 0}
            Dim tintTransform As New PDFSeparationColorSpace
            ' This is the last colorant set in the region. Like the others, it names a separation
            ' that the returned colour's tint is applied to.
            tintTransform.Colorant = "PANTONE 299 C"
            tintTransform.TintTransform = tintFunction
            Return New PDFPantoneColor(tintTransform)
        End Get
    End Property

#End Region

End Class

End Namespace
