Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
    Partial Public Class PDFPantoneColor
        Inherits PDFSeparationColor
#Region "Pantone Colors"

        ''' <summary>
        ''' Every property in this region builds a new colour on each read and caches nothing. Two
        ''' reads of the same property give separate objects that can be changed independently, and
        ''' comparing them by reference never matches. To add a colour, follow the same four steps:
        ''' build the Type 2 function, set the colorant name, attach the function as the tint
        ''' transform, then wrap the space.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE300() As PDFPantoneColor
            Get
                ' Every colour in this region passes the same True argument. Keep it the same when
                ' adding a colour so that all the functions are built alike.
                Dim t As New PDFType2Function(True)
                ' C1 is the function's output at tint 1.0. By the PDF Type 2 rule y = C0 + t^N ×
                ' (C1 − C0), a tint of 1 gives y = C1 whatever C0 and N are. These four numbers
                ' are therefore the full-strength process-colour equivalent, here {1.0, 0.44, 0,
                ' 0}. Keep exactly four entries, each between 0 and 1, in the same component order
                ' every other colour here uses.
                t.C1 = New Single() {1.0F, 0.44F, 0F, 0F}

                ' The space is created fresh on every read, just like the function above it.
                ' Because csp and t are both locals, no earlier read and no other property in this
                ' region ever holds the same space or function object.
                Dim csp As New PDFSeparationColorSpace()
                ' This string goes into the PDF as the separation's ink name. A device that has an
                ' ink of exactly this name prints on that plate, and any other device falls back
                ' to the tint transform. A change in spelling, spacing or the trailing letter
                ' makes it a different ink.
                csp.Colorant = "PANTONE 300 C"
                ' PDF requires a tint transform for every Separation space. It is the only way a
                ' device without the named ink can turn a tint into printable process colour.
                csp.TintTransform = t

                ' Every property here is Shared, so callers read it from the class without an
                ' instance. The finished space is handed straight to the constructor, and the
                ' getter keeps no reference to csp or t once it returns.
                Return New PDFPantoneColor(csp)
            End Get
        End Property

        ''' <summary>
        ''' PANTONE301 repeats the four steps of PANTONE300, and only the four C1 numbers and the
        ''' colorant string differ. Any change to the shared pattern has to be made again in each
        ''' getter of this region, because no helper method joins them.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE301() As PDFPantoneColor
            Get
                ' Each F suffix in the C1 arrays types the literal as Single to match the array's
                ' element type, so no narrowing conversion from Double is needed when the array is
                ' built.
                Dim t As New PDFType2Function(True)
                ' With N = 1 and C0 all zeros, a 50% tint of this colour would come out as {0.5,
                ' 0.225, 0, 0.09}. The real half-tint result depends on the C0 and N this getter
                ' leaves at whatever PDFType2Function gives them.
                t.C1 = New Single() {1.0F, 0.45F, 0F, 0.18F}

                ' Building the space after the function lets the tint transform be attached in one
                ' assignment. TintTransform has to be set before Return, or the constructor would
                ' receive a space without the transform PDF requires.
                Dim csp As New PDFSeparationColorSpace()
                ' Only this string ties the colour to its ink. No code links it to the property
                ' name, so renaming the property leaves the ink name unchanged, and the reverse
                ' holds too.
                csp.Colorant = "PANTONE 301 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE302() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Compared with PANTONE301, the second component drops from 0.45 to 0.25 and the
                ' fourth rises from 0.18 to 0.5. The first and third stay at 1.0 and 0.
                t.C1 = New Single() {1.0F, 0.25F, 0F, 0.5F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 302 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE303() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Across PANTONE300 to PANTONE303, the first component stays at 1.0 and the third
                ' at 0. The second falls through 0.44, 0.45, 0.25 and 0.11 while the fourth climbs
                ' through 0, 0.18, 0.5 and 0.74. A new entry in this run can be checked against
                ' that shape.
                t.C1 = New Single() {1.0F, 0.11F, 0F, 0.74F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 303 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        ''' <summary>
        ''' The 2975 to 3035 group sits between 303 and 304 rather than in numeric order. Order has
        ''' no effect, because each colour is reached by its property name.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE2975() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The second and fourth components are zero. By the Type 2 formula such a
                ' component gives C0 × (1 − t^N) at tint t, so it equals C0 at tint 0 and reaches
                ' 0 at tint 1. In between it follows whatever C0 and N the function carries.
                t.C1 = New Single() {0.3F, 0F, 0.05F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                ' The colorant keeps the same pattern as every other getter here: the word
                ' PANTONE, a space, the number, a space, then C. A device matches the whole
                ' string, so the pattern is part of the ink name.
                csp.Colorant = "PANTONE 2975 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2985() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Against PANTONE2975 the first component nearly doubles, from 0.3 to 0.59, while
                ' the third moves only from 0.05 to 0.06. The second and fourth stay at zero.
                t.C1 = New Single() {0.59F, 0F, 0.06F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 2985 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2995() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Here the shape changes. The second component becomes 0.11 and the third drops to
                ' zero, which matches the 300 to 303 group rather than PANTONE2975 and PANTONE2985
                ' just above.
                t.C1 = New Single() {0.9F, 0.11F, 0F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 2995 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3005() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This is close to PANTONE300's {1.0, 0.44, 0, 0}, differing by 0.1 in the second
                ' component and 0.02 in the fourth. The fallback output of the two is near, but
                ' the distinct colorant strings keep them on separate plates.
                t.C1 = New Single() {1.0F, 0.34F, 0F, 0.02F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3005 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3015() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' From PANTONE3015 to PANTONE3025 the second component falls from 0.3 to 0.17
                ' while the fourth jumps from 0.2 to 0.51, following the same trade-off seen in
                ' 300 to 303.
                t.C1 = New Single() {1.0F, 0.3F, 0F, 0.2F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3015 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3025() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' At tint 1 this yields {1.0, 0.17, 0, 0.51}. At tint 0 it yields C0 whatever
                ' these numbers are, because the t^N term vanishes.
                t.C1 = New Single() {1.0F, 0.17F, 0F, 0.51F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3025 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3035() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This differs from PANTONE309 only in the third component, 0.05 against 0.09. The
                ' fallback renderings of the two will look almost the same, even though they print
                ' on separate named plates.
                t.C1 = New Single() {1.0F, 0F, 0.05F, 0.72F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3035 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE304() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE304 and PANTONE2975 differ only in the third component, 0.08 against
                ' 0.05. Their fallback output is nearly the same even though the colorant strings
                ' differ.
                t.C1 = New Single() {0.3F, 0F, 0.08F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 304 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE305() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Across PANTONE304 to PANTONE306 the first component rises through 0.3, 0.51 and
                ' 0.75. The third goes 0.08, 0.09, 0.07, so it does not move in step with the
                ' first. A missing value in this run cannot be filled in by interpolation.
                t.C1 = New Single() {0.51F, 0F, 0.09F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 305 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE306() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.75F, 0F, 0.07F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 306 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE307() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' With PANTONE307 the first component reaches 1.0 and the fourth becomes non-zero
                ' at 0.27, while the second is 0.16. PANTONE308 and PANTONE309 then push the
                ' fourth to 0.47 and 0.72.
                t.C1 = New Single() {1.0F, 0.16F, 0F, 0.27F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 307 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE308() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The second component is only 0.05 here. In PANTONE309 it becomes 0 and the third
                ' takes 0.09 instead, so the non-zero slot moves between the two neighbours.
                t.C1 = New Single() {1.0F, 0.05F, 0F, 0.47F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 308 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE309() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.09F, 0.72F}

                Dim csp As New PDFSeparationColorSpace()
                ' PANTONE309 and PANTONE3035 share a near-identical C1. Only this string and the
                ' one in PANTONE3035 tell a separating device which of the two inks is meant.
                csp.Colorant = "PANTONE 309 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE310() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The second and fourth components are zero, so with a zero C0 only the first and
                ' third vary with tint, reaching 0.43 and 0.1 at tint 1.
                t.C1 = New Single() {0.43F, 0F, 0.1F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 310 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE311() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE311 and PANTONE3115 share 0.63 as the first component and differ in the
                ' third, 0.12 against 0.18. The two getters sit far apart in this region, so
                ' compare them side by side when editing either one.
                t.C1 = New Single() {0.63F, 0F, 0.12F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 311 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE312() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The first component stops at 0.96 here, just short of the 1.0 that PANTONE313
                ' and later entries reach. The fourth component is still zero.
                t.C1 = New Single() {0.96F, 0F, 0.11F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 312 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE313() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' From PANTONE313 to PANTONE316 the first component holds at 1.0 while the fourth
                ' grows through 0.13, 0.3, 0.43 and 0.68.
                t.C1 = New Single() {1.0F, 0F, 0.08F, 0.13F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 313 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE314() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.09F, 0.3F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 314 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE315() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.12F, 0.43F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 315 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE316() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The third component jumps to 0.27 here, from 0.12 in PANTONE315, so the darkest
                ' entry in this run differs in two components from its neighbour, not one.
                t.C1 = New Single() {1.0F, 0F, 0.27F, 0.68F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 316 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3105() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This differs from PANTONE310 only in the third component, 0.12 against 0.1. A
                ' device that falls back to process colour will barely tell the two apart.
                t.C1 = New Single() {0.43F, 0F, 0.12F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3105 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3115() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Against PANTONE311, only the third component changes, from 0.12 to 0.18.
                t.C1 = New Single() {0.63F, 0F, 0.18F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3115 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3125() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE3105, PANTONE3115 and PANTONE3125 run the first component through 0.43,
                ' 0.63 and 0.83. The second and fourth stay zero in all three.
                t.C1 = New Single() {0.83F, 0F, 0.21F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3125 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3135() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' From PANTONE3135 to PANTONE3165 the first stays at 1.0, the third rises through
                ' 0.16, 0.19, 0.24 and 0.28, and the fourth through 0.09, 0.23, 0.38 and 0.65.
                ' Both climb together in this run.
                t.C1 = New Single() {1.0F, 0F, 0.16F, 0.09F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3135 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3145() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.19F, 0.23F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3145 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3155() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.24F, 0.38F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3155 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3165() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.28F, 0.65F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3165 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE317() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' At 0.18 this is the smallest first component in the region. At tint 1 no
                ' component of this colour's output exceeds 0.18.
                t.C1 = New Single() {0.18F, 0F, 0.08F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 317 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE318() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE317 to PANTONE319 keep the second and fourth at zero. The first goes
                ' 0.18, 0.38, 0.52 and the third 0.08, 0.15, 0.19.
                t.C1 = New Single() {0.38F, 0F, 0.15F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 318 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE319() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.52F, 0F, 0.19F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 319 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE320() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE320 and PANTONE321 share a third component of 0.31. The fourth alone
                ' separates them, 0.07 against 0.23.
                t.C1 = New Single() {1.0F, 0F, 0.31F, 0.07F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 320 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE321() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.31F, 0.23F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 321 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE322() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Across PANTONE320 to PANTONE323 the third creeps from 0.31 to 0.38 while the
                ' fourth rises through 0.07, 0.23, 0.35 and 0.47.
                t.C1 = New Single() {1.0F, 0F, 0.33F, 0.35F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 322 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE323() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.38F, 0.47F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 323 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE324() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The first component, 0.28, is lower here than in PANTONE317's neighbours 318 and
                ' 319. The series does not restart from its minimum at each new number range.
                t.C1 = New Single() {0.28F, 0F, 0.12F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 324 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE325() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.56F, 0F, 0.26F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 325 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE326() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE324 to PANTONE326 leave the second and fourth at zero. The first climbs
                ' through 0.28, 0.56 and 0.87, and the third through 0.12, 0.26 and 0.38.
                t.C1 = New Single() {0.87F, 0F, 0.38F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 326 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE327() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.44F, 0.17F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 327 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE328() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE327 to PANTONE330 hold the first at 1.0. The third runs 0.44, 0.45, 0.46,
                ' 0.48 and the fourth 0.17, 0.32, 0.46, 0.6.
                t.C1 = New Single() {1.0F, 0F, 0.45F, 0.32F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 328 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE329() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' The second and fourth components are equal here at 0.46, as they are for
                ' PANTONE3305 at 0.61. Such pairs are not a mistake to tidy up, because each value
                ' is the process equivalent of its own ink.
                t.C1 = New Single() {1.0F, 0F, 0.46F, 0.46F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 329 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE330() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' At tint 1 this gives {1.0, 0, 0.48, 0.6}. If C0 were all zeros and N were 1, a
                ' 25% tint would give {0.25, 0, 0.12, 0.15}.
                t.C1 = New Single() {1.0F, 0F, 0.48F, 0.6F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 330 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3242() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE3242 to PANTONE3262 keep the second and fourth at zero. The first runs
                ' 0.37, 0.47, 0.71 and the third 0.18, 0.24, 0.33.
                t.C1 = New Single() {0.37F, 0F, 0.18F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3242 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3252() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.47F, 0F, 0.24F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3252 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3262() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.71F, 0F, 0.33F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3262 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3272() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This is PANTONE327 without the 0.17 fourth component. Dropping or adding that
                ' last value moves one colour's fallback onto the other's.
                t.C1 = New Single() {1.0F, 0F, 0.44F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3272 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3282() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This is close to PANTONE3285's {1.0, 0, 0.5, 0.07}. Here the third is lower at
                ' 0.46 and the fourth higher at 0.15.
                t.C1 = New Single() {1.0F, 0F, 0.46F, 0.15F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3282 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3292() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' Against PANTONE329 only the third component changes, 0.49 against 0.46, and both
                ' fourth components are 0.46.
                t.C1 = New Single() {1.0F, 0F, 0.49F, 0.46F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3292 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3302() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This is the darkest of the 3272 to 3302 run, with the fourth at 0.69.
                ' PANTONE3305 below has a higher third at 0.61 but a lower fourth, also 0.61.
                t.C1 = New Single() {1.0F, 0F, 0.54F, 0.69F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3302 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3245() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' This sits close to PANTONE3242, with {0.34, 0, 0.19, 0} against {0.37, 0, 0.18,
                ' 0}. Keep the colorant names distinct, because the name, not the numbers, decides
                ' which plate the ink prints on.
                t.C1 = New Single() {0.34F, 0F, 0.19F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3245 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3255() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' PANTONE3245 to PANTONE3275 keep the second and fourth at zero. The first climbs
                ' through 0.34, 0.49, 0.69 and 0.95, and the third through 0.19, 0.28, 0.37 and
                ' 0.47.
                t.C1 = New Single() {0.49F, 0F, 0.28F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3255 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3265() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.69F, 0F, 0.37F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3265 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3275() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {0.95F, 0F, 0.47F, 0F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3275 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3285() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                ' With PANTONE3285 the first reaches 1.0 and the fourth turns non-zero at 0.07.
                ' PANTONE3295 and PANTONE3305 then raise it to 0.21 and 0.61.
                t.C1 = New Single() {1.0F, 0F, 0.5F, 0.07F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3285 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3295() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.53F, 0.21F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3295 C"
                csp.TintTransform = t

                Return New PDFPantoneColor(csp)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE3305() As PDFPantoneColor
            Get
                Dim t As New PDFType2Function(True)
                t.C1 = New Single() {1.0F, 0F, 0.61F, 0.61F}

                Dim csp As New PDFSeparationColorSpace()
                csp.Colorant = "PANTONE 3305 C"
                csp.TintTransform = t

                ' This getter closes the region. A colour added after it still has to sit inside
                ' this partial class, and every colour's property name and colorant string have to
                ' stay unique within the class.
                Return New PDFPantoneColor(csp)
            End Get
        End Property
#End Region
    End Class
End Namespace
