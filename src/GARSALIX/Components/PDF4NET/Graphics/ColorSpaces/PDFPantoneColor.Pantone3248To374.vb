' Supplies ready-made spot colors, each exposed as a shared read-only property whose getter builds
' a fresh object chain on every call. The chain is a PDF Type 2 (exponential interpolation)
' function holding a four-value C1 array, then a Separation color space that pairs a colorant name
' with that function as its tint transform, then a PDFPantoneColor wrapping the color space. No
' state is shared between properties or between calls, so each read returns an independent
' instance that callers may change without affecting later reads. Under the Type 2 form y = C0 +
' x^N·(C1 − C0), a tint of 1.0 yields exactly the C1 values, so each array below is that color's
' full-strength output.
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

#Region "PANTONE3248"
    ''' <summary>
    ''' Every getter below repeats the same four steps with only the C1 values and the colorant name
    ''' changing. A new object graph is built per read, so code that uses one color many times can
    ''' keep the result in a local instead of re-reading the property.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE3248() As PDFPantoneColor
        Get
            ' Every getter passes True to this constructor, so any change in what that argument
            ' means applies to all colors alike.
            Dim tintTransformFn As New PDFType2Function(True)
            ' At tint 1.0 this yields 0.43, 0, 0.24, 0. Every C1 array here has four entries, all
            ' between 0 and 1, and the second entry is 0 in each one.
            tintTransformFn.C1 = New Single() {0.43F, 0F, 0.24F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            ' This string is the Separation name written into the PDF. A device with a colorant of
            ' this name can use it directly; otherwise the tint transform renders it. Each name
            ' here ends in " C" and no two properties share one.
            colorSpace.Colorant = "PANTONE 3248 C"
            ' The tint transform maps the single tint value in the range 0 to 1 to the four
            ' outputs. It is how the color renders where the named colorant is not available.
            colorSpace.TintTransform = tintTransformFn
            ' The color space is fully set, both name and transform, before the wrapper is
            ' constructed, so the new PDFPantoneColor never receives a half-filled color space.
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3258"
    Public Shared ReadOnly Property PANTONE3258() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.59, 0, 0.33, 0, with both nonzero entries above the 0.43 and 0.24
            ' of PANTONE3248.
            tintTransformFn.C1 = New Single() {0.59F, 0F, 0.33F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3258 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3268"
    Public Shared ReadOnly Property PANTONE3268() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.9, 0, 0.49, 0. The fourth entry is still 0, as in the two colors
            ' before it.
            tintTransformFn.C1 = New Single() {0.9F, 0F, 0.49F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3268 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3278"
    Public Shared ReadOnly Property PANTONE3278() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Here the first entry reaches its maximum of 1, and the fourth becomes nonzero (0.05)
            ' for the first time in the 3248–3308 run.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.55F, 0.05F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3278 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3288"
    Public Shared ReadOnly Property PANTONE3288() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry stays at 1, the third is 0.54 (just below the 0.55 of PANTONE3278),
            ' and the fourth rises to 0.2.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.54F, 0.2F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3288 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3298"
    Public Shared ReadOnly Property PANTONE3298() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives exactly 1, 0, 0.57, 0.42. Values at partial tints also depend on C0
            ' and the exponent, which the function class sets rather than this getter.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.57F, 0.42F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3298 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3308"
    Public Shared ReadOnly Property PANTONE3308() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The fourth entry, 0.72, is the largest in the 3248–3308 run. Across that run the
            ' first entry climbs from 0.43 to 1.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.6F, 0.72F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3308 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE331"
    Public Shared ReadOnly Property PANTONE331() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' This is the lightest array of the 331–336 group: 0.24, 0, 0.16, 0.
            tintTransformFn.C1 = New Single() {0.24F, 0F, 0.16F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 331 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE332"
    Public Shared ReadOnly Property PANTONE332() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.3, 0, 0.2, 0. The third-to-first ratio is exactly 2:3, close to
            ' the 0.16:0.24 of PANTONE331.
            tintTransformFn.C1 = New Single() {0.3F, 0F, 0.2F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 332 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE333"
    Public Shared ReadOnly Property PANTONE333() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry, 0.43, equals that of PANTONE3248, but the third is 0.27 instead of
            ' 0.24, so the two colors give different full-tint outputs.
            tintTransformFn.C1 = New Single() {0.43F, 0F, 0.27F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 333 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE334"
    Public Shared ReadOnly Property PANTONE334() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry jumps to 1, with a third of 0.6 and a small fourth of 0.03.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.6F, 0.03F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 334 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE335"
    Public Shared ReadOnly Property PANTONE335() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.65, 0.3. Only the third and fourth entries change from
            ' PANTONE334 onward in this group.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.65F, 0.3F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 335 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE336"
    Public Shared ReadOnly Property PANTONE336() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The fourth entry, 0.47, is the highest in the 331–336 group. The third, 0.67,
            ' continues the rise from 0.6 and 0.65.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.67F, 0.47F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 336 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE337"
    Public Shared ReadOnly Property PANTONE337() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The values restart low at 0.31, 0, 0.2, 0, differing from PANTONE332 only by 0.01 in
            ' the first entry.
            tintTransformFn.C1 = New Single() {0.31F, 0F, 0.2F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 337 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE338"
    Public Shared ReadOnly Property PANTONE338() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.47, 0, 0.32, 0. Both nonzero entries exceed those of PANTONE337.
            tintTransformFn.C1 = New Single() {0.47F, 0F, 0.32F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 338 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE339"
    Public Shared ReadOnly Property PANTONE339() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.84, 0, 0.56, 0. This is the last zero-fourth array before the
            ' 340–343 run.
            tintTransformFn.C1 = New Single() {0.84F, 0F, 0.56F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 339 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE340"
    Public Shared ReadOnly Property PANTONE340() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.66, 0.09. This matches the pattern of PANTONE334: the first
            ' entry is 1 and the fourth is small.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.66F, 0.09F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 340 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE341"
    Public Shared ReadOnly Property PANTONE341() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The third entry, 0.67, equals that of PANTONE336, but the fourth is 0.29 instead of
            ' 0.47, so these two outputs differ only there.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.67F, 0.29F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 341 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE342"
    Public Shared ReadOnly Property PANTONE342() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.71, 0.43.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.71F, 0.43F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 342 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE343"
    Public Shared ReadOnly Property PANTONE343() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry is 0.98 rather than 1, even though the fourth, 0.61, is the highest
            ' in the 337–343 run.
            tintTransformFn.C1 = New Single() {0.98F, 0F, 0.72F, 0.61F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 343 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3375"
    Public Shared ReadOnly Property PANTONE3375() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' This is the lightest of the 3375–3435 run: 0.35, 0, 0.25, 0.
            tintTransformFn.C1 = New Single() {0.35F, 0F, 0.25F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3375 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3385"
    Public Shared ReadOnly Property PANTONE3385() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.45, 0, 0.33, 0.
            tintTransformFn.C1 = New Single() {0.45F, 0F, 0.33F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3385 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3395"
    Public Shared ReadOnly Property PANTONE3395() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.61, 0, 0.45, 0.
            tintTransformFn.C1 = New Single() {0.61F, 0F, 0.45F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3395 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3405"
    Public Shared ReadOnly Property PANTONE3405() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.85, 0, 0.65, 0. This is the last array in the run with a zero
            ' fourth entry.
            tintTransformFn.C1 = New Single() {0.85F, 0F, 0.65F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3405 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3415"
    Public Shared ReadOnly Property PANTONE3415() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.77, 0.22.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.77F, 0.22F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3415 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3425"
    Public Shared ReadOnly Property PANTONE3425() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.78, 0.42. The third entry moves by only 0.01 from
            ' PANTONE3415, while the fourth nearly doubles.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.78F, 0.42F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3425 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE3435"
    Public Shared ReadOnly Property PANTONE3435() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.81, 0.66. Across 3375–3435 the third entry rises at every
            ' step, from 0.25 to 0.81.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.81F, 0.66F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 3435 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE344"
    Public Shared ReadOnly Property PANTONE344() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.27, 0, 0.23, 0, the lightest of the 344–349 run.
            tintTransformFn.C1 = New Single() {0.27F, 0F, 0.23F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 344 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE345"
    Public Shared ReadOnly Property PANTONE345() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.38, 0, 0.32, 0.
            tintTransformFn.C1 = New Single() {0.38F, 0F, 0.32F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 345 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE346"
    Public Shared ReadOnly Property PANTONE346() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.55, 0, 0.47, 0.
            tintTransformFn.C1 = New Single() {0.55F, 0F, 0.47F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 346 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE347"
    Public Shared ReadOnly Property PANTONE347() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.86, 0.03, with the same small fourth entry as PANTONE334.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.86F, 0.03F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 347 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE348"
    Public Shared ReadOnly Property PANTONE348() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The third entry, 0.85, is slightly below the 0.86 of PANTONE347, while the fourth
            ' rises to 0.24.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.85F, 0.24F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 348 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE349"
    Public Shared ReadOnly Property PANTONE349() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 1, 0, 0.91, 0.42, the highest third entry before the arrays where it
            ' reaches 1.
            tintTransformFn.C1 = New Single() {1F, 0F, 0.91F, 0.42F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 349 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE350"
    Public Shared ReadOnly Property PANTONE350() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Here the third entry reaches 1 while the first drops to 0.79. The fourth, 0.75, is
            ' the largest fourth entry of any color here.
            tintTransformFn.C1 = New Single() {0.79F, 0F, 1F, 0.75F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 350 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE351"
    Public Shared ReadOnly Property PANTONE351() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.17, 0, 0.16, 0. This is the last array where the first entry
            ' exceeds the third.
            tintTransformFn.C1 = New Single() {0.17F, 0F, 0.16F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 351 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE352"
    Public Shared ReadOnly Property PANTONE352() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.27, 0, 0.25, 0.
            tintTransformFn.C1 = New Single() {0.27F, 0F, 0.25F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 352 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE353"
    Public Shared ReadOnly Property PANTONE353() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry, 0.38, equals that of PANTONE345, but the third is 0.36 instead of
            ' 0.32.
            tintTransformFn.C1 = New Single() {0.38F, 0F, 0.36F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 353 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE354"
    Public Shared ReadOnly Property PANTONE354() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.8, 0, 0.9, 0.
            tintTransformFn.C1 = New Single() {0.8F, 0F, 0.9F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 354 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE355"
    Public Shared ReadOnly Property PANTONE355() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.94, 0, 1, 0.
            tintTransformFn.C1 = New Single() {0.94F, 0F, 1F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 355 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE356"
    Public Shared ReadOnly Property PANTONE356() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.95, 0, 1, 0.27. It differs from PANTONE355 by 0.01 in the first
            ' entry and by the added fourth.
            tintTransformFn.C1 = New Single() {0.95F, 0F, 1F, 0.27F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 356 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE357"
    Public Shared ReadOnly Property PANTONE357() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry, 0.8, equals that of PANTONE354, but the third is 1 and the fourth
            ' 0.56.
            tintTransformFn.C1 = New Single() {0.8F, 0F, 1F, 0.56F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 357 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE358"
    Public Shared ReadOnly Property PANTONE358() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.27, 0, 0.38, 0. From here to PANTONE374, the third entry exceeds
            ' the first in every array.
            tintTransformFn.C1 = New Single() {0.27F, 0F, 0.38F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 358 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE359"
    Public Shared ReadOnly Property PANTONE359() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.36, 0, 0.49, 0.
            tintTransformFn.C1 = New Single() {0.36F, 0F, 0.49F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 359 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE360"
    Public Shared ReadOnly Property PANTONE360() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.58, 0, 0.8, 0.
            tintTransformFn.C1 = New Single() {0.58F, 0F, 0.8F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 360 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE361"
    Public Shared ReadOnly Property PANTONE361() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.69, 0, 1, 0. Every array from here through PANTONE364 has a third
            ' entry of 1.
            tintTransformFn.C1 = New Single() {0.69F, 0F, 1F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 361 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE362"
    Public Shared ReadOnly Property PANTONE362() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.7, 0, 1, 0.09.
            tintTransformFn.C1 = New Single() {0.7F, 0F, 1F, 0.09F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 362 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE363"
    Public Shared ReadOnly Property PANTONE363() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.68, 0, 1, 0.24.
            tintTransformFn.C1 = New Single() {0.68F, 0F, 1F, 0.24F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 363 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE364"
    Public Shared ReadOnly Property PANTONE364() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.65, 0, 1, 0.42. The first entry falls slightly at each step from
            ' PANTONE362 as the fourth rises.
            tintTransformFn.C1 = New Single() {0.65F, 0F, 1F, 0.42F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 364 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE365"
    Public Shared ReadOnly Property PANTONE365() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.12, 0, 0.29, 0. This is the lightest of the 365–371 run.
            tintTransformFn.C1 = New Single() {0.12F, 0F, 0.29F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 365 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE366"
    Public Shared ReadOnly Property PANTONE366() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.2, 0, 0.44, 0.
            tintTransformFn.C1 = New Single() {0.2F, 0F, 0.44F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 366 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE367"
    Public Shared ReadOnly Property PANTONE367() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.32, 0, 0.59, 0.
            tintTransformFn.C1 = New Single() {0.32F, 0F, 0.59F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 367 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE368"
    Public Shared ReadOnly Property PANTONE368() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.57, 0, 1, 0.
            tintTransformFn.C1 = New Single() {0.57F, 0F, 1F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 368 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE369"
    Public Shared ReadOnly Property PANTONE369() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.59, 0, 1, 0.07.
            tintTransformFn.C1 = New Single() {0.59F, 0F, 1F, 0.07F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 369 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE370"
    Public Shared ReadOnly Property PANTONE370() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.56, 0, 1, 0.27.
            tintTransformFn.C1 = New Single() {0.56F, 0F, 1F, 0.27F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 370 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE371"
    Public Shared ReadOnly Property PANTONE371() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry, 0.43, equals that of PANTONE3248 and PANTONE333, but here the third
            ' is 1 and the fourth 0.56.
            tintTransformFn.C1 = New Single() {0.43F, 0F, 1F, 0.56F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 371 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE372"
    Public Shared ReadOnly Property PANTONE372() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' The first entry, 0.1, is the smallest first entry of any color here.
            tintTransformFn.C1 = New Single() {0.1F, 0F, 0.33F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 372 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE373"
    Public Shared ReadOnly Property PANTONE373() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.16, 0, 0.46, 0.
            tintTransformFn.C1 = New Single() {0.16F, 0F, 0.46F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 373 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

#Region "PANTONE374"
    Public Shared ReadOnly Property PANTONE374() As PDFPantoneColor
        Get
            Dim tintTransformFn As New PDFType2Function(True)
            ' Full tint gives 0.24, 0, 0.57, 0. Its first entry matches that of PANTONE331.
            tintTransformFn.C1 = New Single() {0.24F, 0F, 0.57F, 0F}
            Dim colorSpace As New PDFSeparationColorSpace
            ' Like every getter here, the colorant name is built from the same number as the
            ' property name followed by " C".
            colorSpace.Colorant = "PANTONE 374 C"
            colorSpace.TintTransform = tintTransformFn
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property
#End Region

End Class
End Namespace
