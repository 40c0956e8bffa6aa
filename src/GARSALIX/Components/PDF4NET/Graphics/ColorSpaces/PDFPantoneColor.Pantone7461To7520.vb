' Builds a run of named spot colors, one shared read-only property per color, and creates every
' object afresh on each read, so nothing is cached between calls. Each getter takes the same three
' steps. It creates a Type 2 (exponential interpolation) PDF function whose C1 array holds four
' output values, sets that function as the tint transform of a new separation color space carrying
' the colorant name, and passes the space to the PDFPantoneColor constructor. The getters keep no
' state beyond their locals and need no call order, and two reads of one property give distinct
' objects.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>
    ''' Gets the PANTONE 7461 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7461() As PDFPantoneColor
        Get
            ' Each read allocates its own function, so changes made through one returned color
            ' never reach a later read. Every getter in this part of the class passes True to the
            ' constructor; changing that argument for only some colors would make them behave
            ' differently from the rest.
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' A Type 2 function's output at input x is C0 + x^N × (C1 − C0), so C1 is exactly the
            ' output at full tint (x = 1) whatever C0 and N are. Only C1 is set here; C0 and N
            ' stay as the function object holds them. Four entries fix the output count at four,
            ' which must match the component count of the separation's alternate space. In the
            ' linear-from-zero case (C0 all zeros, N of 1), a tint of 0.5 gives {0.39, 0.14, 0,
            ' 0}. The F suffix makes Single literals, and the bare 0 widens to Single.
            tintTransformFunction.C1 = New Single() {0.78F, 0.28F, 0, 0}

            ' A separation space names one colorant; a device that has that ink paints it
            ' directly, and any other device evaluates the tint transform to approximate it in the
            ' alternate space.
            Dim separationColorSpace As New PDFSeparationColorSpace()
            ' The name is matched against device inks as written, so spacing and the trailing " C"
            ' are part of the identity and should stay exactly as they are.
            separationColorSpace.Colorant = "PANTONE 7461 C"
            ' The function and the space are both built in this read, so the binding is private to
            ' the color returned below.
            separationColorSpace.TintTransform = tintTransformFunction

            ' The color receives only the space; any starting tint comes from the constructor, not
            ' from this getter.
            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7462 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7462() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint outputs exactly {1, 0.5, 0, 0.1}; in the linear-from-zero case a tint of
            ' 0.4 scales every entry by 0.4, giving {0.4, 0.2, 0, 0.04}.
            tintTransformFunction.C1 = New Single() {1, 0.5F, 0, 0.1F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7462 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7463 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7463() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {1, 0.43, 0, 0.65}; in the linear-from-zero case a tint of 0.2 gives
            ' {0.2, 0.086, 0, 0.13}, and the zero third entry stays zero at every tint.
            tintTransformFunction.C1 = New Single() {1, 0.43F, 0, 0.65F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7463 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7464 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7464() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Only the first and third outputs are nonzero; in the linear-from-zero case a tint of
            ' 0.5 gives {0.125, 0, 0.05, 0}.
            tintTransformFunction.C1 = New Single() {0.25F, 0, 0.1F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7464 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7465 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7465() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.5, 0, 0.25, 0}; in the linear-from-zero case a tint of 0.5 halves
            ' each entry to {0.25, 0, 0.125, 0}.
            tintTransformFunction.C1 = New Single() {0.5F, 0, 0.25F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7465 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7466 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7466() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.7, 0, 0.23, 0}; in the linear-from-zero case a tint of 0.3 gives
            ' {0.21, 0, 0.069, 0}.
            tintTransformFunction.C1 = New Single() {0.7F, 0, 0.23F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7466 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7467 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7467() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.95, 0, 0.25, 0}; in the linear-from-zero case a tint of 0.8 gives
            ' {0.76, 0, 0.2, 0}.
            tintTransformFunction.C1 = New Single() {0.95F, 0, 0.25F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7467 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7468 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7468() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The first output reaches 1 at full tint; in the linear-from-zero case a tint of 0.25
            ' gives {0.25, 0.025, 0, 0.07}.
            tintTransformFunction.C1 = New Single() {1, 0.1F, 0, 0.28F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7468 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7469 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7469() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {1, 0.2, 0, 0.4}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.5, 0.1, 0, 0.2}.
            tintTransformFunction.C1 = New Single() {1, 0.2F, 0, 0.4F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7469 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7470 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7470() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.8, 0.15, 0, 0.45}; in the linear-from-zero case a tint of 0.6
            ' gives {0.48, 0.09, 0, 0.27}.
            tintTransformFunction.C1 = New Single() {0.8F, 0.15F, 0, 0.45F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7470 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7471 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7471() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The first entry is twice the third, and in the linear-from-zero case that ratio
            ' holds at every tint; for example, a tint of 0.5 gives {0.14, 0, 0.07, 0}.
            tintTransformFunction.C1 = New Single() {0.28F, 0, 0.14F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7471 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7472 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7472() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.52, 0, 0.25, 0}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.26, 0, 0.125, 0}.
            tintTransformFunction.C1 = New Single() {0.52F, 0, 0.25F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7472 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7473 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7473() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.7, 0, 0.38, 0.08}; in the linear-from-zero case a tint of 0.5
            ' gives {0.35, 0, 0.19, 0.04}.
            tintTransformFunction.C1 = New Single() {0.7F, 0, 0.38F, 0.08F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7473 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7474 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7474() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.9, 0, 0.28, 0.22}; in the linear-from-zero case a tint of 0.5
            ' gives {0.45, 0, 0.14, 0.11}.
            tintTransformFunction.C1 = New Single() {0.9F, 0, 0.28F, 0.22F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7474 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7475 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7475() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.5, 0, 0.25, 0.3}; in the linear-from-zero case a tint of 0.4
            ' gives {0.2, 0, 0.1, 0.12}.
            tintTransformFunction.C1 = New Single() {0.5F, 0, 0.25F, 0.3F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7475 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7476 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7476() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The first output reaches 1 at full tint; in the linear-from-zero case a tint of 0.5
            ' gives {0.5, 0, 0.215, 0.3}.
            tintTransformFunction.C1 = New Single() {1, 0, 0.43F, 0.6F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7476 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7477 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7477() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The fourth entry is the largest after the first; in the linear-from-zero case a tint
            ' of 0.25 gives {0.2, 0, 0.025, 0.17}.
            tintTransformFunction.C1 = New Single() {0.8F, 0, 0.1F, 0.68F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7477 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7478 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7478() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.18, 0, 0.14, 0}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.09, 0, 0.07, 0}.
            tintTransformFunction.C1 = New Single() {0.18F, 0, 0.14F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7478 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7479 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7479() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.55, 0, 0.5, 0}; in the linear-from-zero case a tint of 0.2 gives
            ' {0.11, 0, 0.1, 0}.
            tintTransformFunction.C1 = New Single() {0.55F, 0, 0.5F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7479 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7480 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7480() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' This array differs from the previous color's only in the first entry, 0.6 instead of
            ' 0.55; in the linear-from-zero case a tint of 0.5 gives {0.3, 0, 0.25, 0}.
            tintTransformFunction.C1 = New Single() {0.6F, 0, 0.5F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7480 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7481 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7481() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.6, 0, 0.55, 0}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.3, 0, 0.275, 0}.
            tintTransformFunction.C1 = New Single() {0.6F, 0, 0.55F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7481 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7482 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7482() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.8, 0, 0.75, 0}; in the linear-from-zero case a tint of 0.4 gives
            ' {0.32, 0, 0.3, 0}.
            tintTransformFunction.C1 = New Single() {0.8F, 0, 0.75F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7482 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7483 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7483() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third output reaches 1 at full tint; in the linear-from-zero case a tint of 0.5
            ' gives {0.425, 0, 0.5, 0.275}.
            tintTransformFunction.C1 = New Single() {0.85F, 0, 1, 0.55F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7483 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7484 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7484() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {1, 0, 0.85, 0.5}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.5, 0, 0.425, 0.25}.
            tintTransformFunction.C1 = New Single() {1, 0, 0.85F, 0.5F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7484 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7485 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7485() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' These entries are small, so even full tint stays light at {0.06, 0, 0.1, 0}; in the
            ' linear-from-zero case a tint of 0.5 gives {0.03, 0, 0.05, 0}.
            tintTransformFunction.C1 = New Single() {0.06F, 0, 0.1F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7485 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7486 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7486() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.2, 0, 0.3, 0}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.1, 0, 0.15, 0}.
            tintTransformFunction.C1 = New Single() {0.2F, 0, 0.3F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7486 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7487 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7487() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.3, 0, 0.45, 0}; in the linear-from-zero case a tint of 0.2 gives
            ' {0.06, 0, 0.09, 0}.
            tintTransformFunction.C1 = New Single() {0.3F, 0, 0.45F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7487 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7488 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7488() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.43, 0, 0.6, 0}; in the linear-from-zero case a tint of 0.5 gives
            ' {0.215, 0, 0.3, 0}.
            tintTransformFunction.C1 = New Single() {0.43F, 0, 0.6F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7488 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7489 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7489() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.6, 0, 0.8, 0.07}; in the linear-from-zero case a tint of 0.5
            ' gives {0.3, 0, 0.4, 0.035}.
            tintTransformFunction.C1 = New Single() {0.6F, 0, 0.8F, 0.07F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7489 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7490 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7490() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.45, 0, 0.8, 0.35}; in the linear-from-zero case a tint of 0.2
            ' gives {0.09, 0, 0.16, 0.07}.
            tintTransformFunction.C1 = New Single() {0.45F, 0, 0.8F, 0.35F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7490 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7491 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7491() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third output reaches 1 at full tint; in the linear-from-zero case a tint of 0.5
            ' gives {0.16, 0, 0.5, 0.2}.
            tintTransformFunction.C1 = New Single() {0.32F, 0, 1, 0.4F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7491 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7492 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7492() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.12, 0, 0.5, 0.07}; in the linear-from-zero case a tint of 0.5
            ' gives {0.06, 0, 0.25, 0.035}.
            tintTransformFunction.C1 = New Single() {0.12F, 0, 0.5F, 0.07F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7492 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7493 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7493() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.14, 0, 0.36, 0.1}; in the linear-from-zero case a tint of 0.5
            ' gives {0.07, 0, 0.18, 0.05}.
            tintTransformFunction.C1 = New Single() {0.14F, 0, 0.36F, 0.1F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7493 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7494 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7494() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.25, 0, 0.4, 0.15}; in the linear-from-zero case a tint of 0.4
            ' gives {0.1, 0, 0.16, 0.06}.
            tintTransformFunction.C1 = New Single() {0.25F, 0, 0.4F, 0.15F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7494 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7495 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7495() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0.25, 0, 0.8, 0.3}; in the linear-from-zero case a tint of 0.5
            ' gives {0.125, 0, 0.4, 0.15}.
            tintTransformFunction.C1 = New Single() {0.25F, 0, 0.8F, 0.3F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7495 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7496 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7496() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third output reaches 1 at full tint; in the linear-from-zero case a tint of 0.5
            ' gives {0.2, 0, 0.5, 0.19}.
            tintTransformFunction.C1 = New Single() {0.4F, 0, 1, 0.38F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7496 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7497 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7497() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' All four entries are nonzero, so every output varies with tint; in the
            ' linear-from-zero case a tint of 0.2 gives {0.08, 0.06, 0.14, 0.05}.
            tintTransformFunction.C1 = New Single() {0.4F, 0.3F, 0.7F, 0.25F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7497 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7498 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7498() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third output reaches 1 and the fourth 0.8 at full tint; in the linear-from-zero
            ' case a tint of 0.5 gives {0.125, 0, 0.5, 0.4}.
            tintTransformFunction.C1 = New Single() {0.25F, 0, 1, 0.8F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7498 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7499 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7499() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' From here on, most arrays leave the first entry at zero; in the linear-from-zero
            ' case a tint of 0.5 gives {0, 0.01, 0.075, 0}.
            tintTransformFunction.C1 = New Single() {0, 0.02F, 0.15F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7499 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7500 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7500() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' This array matches the previous color's except for a fourth entry of 0.03; in the
            ' linear-from-zero case a tint of 0.5 gives {0, 0.01, 0.075, 0.015}.
            tintTransformFunction.C1 = New Single() {0, 0.02F, 0.15F, 0.03F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7500 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7501 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7501() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.04, 0.2, 0.06}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.02, 0.1, 0.03}.
            tintTransformFunction.C1 = New Single() {0, 0.04F, 0.2F, 0.06F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7501 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7502 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7502() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.08, 0.35, 0.1}; in the linear-from-zero case a tint of 0.4
            ' gives {0, 0.032, 0.14, 0.04}.
            tintTransformFunction.C1 = New Single() {0, 0.08F, 0.35F, 0.1F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7502 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7503 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7503() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.12, 0.35, 0.25}; in the linear-from-zero case a tint of 0.2
            ' gives {0, 0.024, 0.07, 0.05}.
            tintTransformFunction.C1 = New Single() {0, 0.12F, 0.35F, 0.25F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7503 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7504 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7504() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.25, 0.45, 0.4}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.125, 0.225, 0.2}.
            tintTransformFunction.C1 = New Single() {0, 0.25F, 0.45F, 0.4F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7504 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7505 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7505() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.3, 0.7, 0.55}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.15, 0.35, 0.275}.
            tintTransformFunction.C1 = New Single() {0, 0.3F, 0.7F, 0.55F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7505 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7506 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7506() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.05, 0.15, 0}; in the linear-from-zero case a tint of 0.5 gives
            ' {0, 0.025, 0.075, 0}.
            tintTransformFunction.C1 = New Single() {0, 0.05F, 0.15F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7506 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7507 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7507() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Each entry is exactly twice the previous color's, so in the linear-from-zero case
            ' this color at tint 0.5 gives the same {0, 0.05, 0.15, 0} as PANTONE7506 at full
            ' tint.
            tintTransformFunction.C1 = New Single() {0, 0.1F, 0.3F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7507 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7508 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7508() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.15, 0.4, 0.04}; in the linear-from-zero case a tint of 0.25
            ' gives {0, 0.0375, 0.1, 0.01}.
            tintTransformFunction.C1 = New Single() {0, 0.15F, 0.4F, 0.04F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7508 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7509 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7509() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.2, 0.5, 0.05}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.1, 0.25, 0.025}.
            tintTransformFunction.C1 = New Single() {0, 0.2F, 0.5F, 0.05F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7509 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7510 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7510() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.3, 0.72, 0.11}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.15, 0.36, 0.055}.
            tintTransformFunction.C1 = New Single() {0, 0.3F, 0.72F, 0.11F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7510 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7511 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7511() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third output reaches 1 at full tint; in the linear-from-zero case a tint of 0.4
            ' gives {0, 0.18, 0.4, 0.1}.
            tintTransformFunction.C1 = New Single() {0, 0.45F, 1, 0.25F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7511 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7512 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7512() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' This array is close to the previous color's, with a second entry of 0.46 and a
            ' fourth of 0.33; in the linear-from-zero case a tint of 0.5 gives {0, 0.23, 0.5,
            ' 0.165}.
            tintTransformFunction.C1 = New Single() {0, 0.46F, 1, 0.33F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7512 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7513 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7513() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.18, 0.28, 0.03}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.09, 0.14, 0.015}.
            tintTransformFunction.C1 = New Single() {0, 0.18F, 0.28F, 0.03F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7513 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7514 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7514() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.24, 0.38, 0.05}; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.12, 0.19, 0.025}.
            tintTransformFunction.C1 = New Single() {0, 0.24F, 0.38F, 0.05F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7514 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7515 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7515() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.35, 0.5, 0.12}; in the linear-from-zero case a tint of 0.4
            ' gives {0, 0.14, 0.2, 0.048}.
            tintTransformFunction.C1 = New Single() {0, 0.35F, 0.5F, 0.12F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7515 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7516 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7516() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third output reaches 1 at full tint; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.26, 0.5, 0.175}.
            tintTransformFunction.C1 = New Single() {0, 0.52F, 1, 0.35F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7516 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7517 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7517() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Full tint gives {0, 0.6, 1, 0.44}; in the linear-from-zero case a tint of 0.25 gives
            ' {0, 0.15, 0.25, 0.11}.
            tintTransformFunction.C1 = New Single() {0, 0.6F, 1, 0.44F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7517 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7518 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7518() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The fourth entry is the largest here; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.2, 0.275, 0.3}.
            tintTransformFunction.C1 = New Single() {0, 0.4F, 0.55F, 0.6F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7518 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7519 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7519() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' All four entries are nonzero and the third reaches 1; in the linear-from-zero case a
            ' tint of 0.5 gives {0.25, 0.3, 0.5, 0.24}.
            tintTransformFunction.C1 = New Single() {0.5F, 0.6F, 1, 0.48F}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7519 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 7520 C color.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7520() As PDFPantoneColor
        Get
            Dim tintTransformFunction As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Only the middle two outputs are nonzero; in the linear-from-zero case a tint of 0.5
            ' gives {0, 0.08, 0.095, 0}.
            tintTransformFunction.C1 = New Single() {0, 0.16F, 0.19F, 0}

            Dim separationColorSpace As New PDFSeparationColorSpace()
            separationColorSpace.Colorant = "PANTONE 7520 C"
            separationColorSpace.TintTransform = tintTransformFunction

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

End Class
End Namespace
