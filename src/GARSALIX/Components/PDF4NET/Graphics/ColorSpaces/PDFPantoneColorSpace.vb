Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>
    ''' Each read builds a new function, colour space and colour, so two reads never share an
    ''' instance. Changing one returned colour leaves later reads untouched, and every read
    ''' allocates again.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE375() As PDFPantoneColor
        Get
            ' Under the PDF Type 2 rule the output is C0 + tint^N × (C1 − C0) for each component,
            ' so C1 is the mix reached at full tint. C0 and N are not set here.
            Dim type2Function As New Functions.PDFType2Function(True)
            ' The four values are cyan, magenta, yellow and black, each a fraction from 0 to 1.
            ' With C0 at zero and N at 1, a tint of 0.5 gives about 0.205, 0, 0.39, 0.
            type2Function.C1 = New Single() {0.41F, 0, 0.78F, 0}

            ' A separate colour space per read, so the colorant name and transform set below
            ' belong to this colour alone.
            Dim sc As New PDFSeparationColorSpace
            ' In a PDF separation space the colorant name selects the output plate. A device that
            ' has a colorant of this exact name uses it directly, so spelling, spacing and suffix
            ' must match the press name exactly.
            sc.Colorant = "PANTONE 375 C"
            ' The transform is used only when the device has no colorant under that name. Its four
            ' outputs then stand in as the CMYK approximation, so they decide how the colour looks
            ' on ordinary output.
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE376() As PDFPantoneColor
        Get
            ' The True argument is passed in the same way in every property of this class, so a
            ' change to it here would make this entry build its function differently from all the
            ' others.
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Full yellow with half cyan. With C0 at zero and N at 1, a tint of 0.5 gives 0.25, 0,
            ' 0.5, 0.
            type2Function.C1 = New Single() {0.5F, 0, 1, 0}

            ' Only Colorant and TintTransform are set on this space. Any other setting it carries
            ' comes from its own constructor.
            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 376 C"
            sc.TintTransform = type2Function

            ' sc is fully set up before it reaches the constructor. Once the getter returns, it
            ' keeps no other reference to sc or to the function.
            Return New PDFPantoneColor(sc)
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as PANTONE375. A Type 2 function holds the full-tint CMYK mix, a
    ''' separation space names the colorant and holds that function, and a new colour is made from
    ''' the space.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE377() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Black enters the mix here. With C0 at zero and N at 1, a tint of 0.4 gives about
            ' 0.18, 0, 0.4, 0.096.
            type2Function.C1 = New Single() {0.45F, 0, 1, 0.24F}

            Dim sc As New PDFSeparationColorSpace
            ' No two properties in this class share a colorant string. Keeping them distinct
            ' matters, because two colours with one name would address the same output plate.
            sc.Colorant = "PANTONE 377 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE378() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Same cyan-and-yellow base as 377, with less cyan and more black. With C0 at zero and
            ' N at 1, a tint of 0.5 gives 0.17, 0, 0.5, 0.3. Full tint puts a total of 1.94 into
            ' the fallback mix.
            type2Function.C1 = New Single() {0.34F, 0, 1, 0.6F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 378 C"
            sc.TintTransform = type2Function

            ' Every read returns a new PDFPantoneColor, so comparing two reads of one property by
            ' reference never finds them the same object.
            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE379() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' 379 through 382 use only cyan and yellow, and both rise at each step: 0.09 and 0.58,
            ' 0.13 and 0.72, 0.2 and 0.91, then 0.29 and 1. With C0 at zero and N at 1, a tint of
            ' 0.25 here gives about 0.0225, 0, 0.145, 0.
            type2Function.C1 = New Single() {0.09F, 0, 0.58F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 379 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE380() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' The middle step of that run. With C0 at zero and N at 1, a tint of 0.5 gives 0.065,
            ' 0, 0.36, 0.
            type2Function.C1 = New Single() {0.13F, 0, 0.72F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 380 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE381() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Yellow is just under full here. The next entry is the first in the run to reach 1.
            type2Function.C1 = New Single() {0.2F, 0, 0.91F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 381 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE382() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Yellow reaches 1 and black stays at 0. At full tint the four values sum to 1.29, the
            ' smallest of 382 through 384, because the next two add black.
            type2Function.C1 = New Single() {0.29F, 0, 1, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 382 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE383() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' From here black is added while cyan falls slightly: 383 has 0.2 cyan with 0.19
            ' black, and 384 has 0.18 with 0.31. With C0 at zero and N at 1, a tint of 0.5 gives
            ' 0.1, 0, 0.5, 0.095.
            type2Function.C1 = New Single() {0.2F, 0, 1, 0.19F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 383 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE384() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.25 gives 0.045, 0, 0.25, 0.0775. Every
            ' component is scaled by the same factor, so the ratio between inks holds at any tint.
            type2Function.C1 = New Single() {0.18F, 0, 1, 0.31F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 384 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE385() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Cyan is nearly gone and black carries the depth. With C0 at zero and N at 1, a tint
            ' of 0.5 gives about 0.015, 0, 0.5, 0.29.
            type2Function.C1 = New Single() {0.03F, 0, 1, 0.58F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 385 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE386() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' 386 through 389 return to cyan and yellow with no black: 0.06 and 0.56, 0.1 and
            ' 0.74, 0.14 and 0.79, 0.2 and 0.85.
            type2Function.C1 = New Single() {0.06F, 0, 0.56F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 386 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE387() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0.05, 0, 0.37, 0.
            type2Function.C1 = New Single() {0.1F, 0, 0.74F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 387 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE388() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Cyan grows faster than yellow across this run. From 386 to 389, cyan more than
            ' triples while yellow rises by about half.
            type2Function.C1 = New Single() {0.14F, 0, 0.79F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 388 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE389() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Full tint gives 0.2, 0, 0.85, 0. With C0 at zero and N at 1, a tint of 0.2 gives
            ' 0.04, 0, 0.17, 0.
            type2Function.C1 = New Single() {0.2F, 0, 0.85F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 389 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE390() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Full yellow returns, and black builds across 390, 391 and 392 (0.08, 0.33, 0.49)
            ' while cyan falls (0.22, 0.13, 0.07).
            type2Function.C1 = New Single() {0.22F, 0, 1, 0.08F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 390 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE391() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0.065, 0, 0.5, 0.165.
            type2Function.C1 = New Single() {0.13F, 0, 1, 0.33F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 391 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE392() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Black at 0.49 is the highest of 390 through 392. At full tint the four values sum to
            ' 1.56.
            type2Function.C1 = New Single() {0.07F, 0, 1, 0.49F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 392 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE393() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' 393 through 396 form another cyan-and-yellow run with no black. Yellow climbs 0.55,
            ' 0.76, 0.85, 0.94, and cyan stays at or below 0.11.
            type2Function.C1 = New Single() {0.03F, 0, 0.55F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 393 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE394() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0.03, 0, 0.38, 0.
            type2Function.C1 = New Single() {0.06F, 0, 0.76F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 394 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE395() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Shares its yellow of 0.85 with 3945, which has less cyan (0.03 against 0.08). Only
            ' that one value tells their fallbacks apart.
            type2Function.C1 = New Single() {0.08F, 0, 0.85F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 395 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE396() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Yellow stops short of full at 0.94, and the next entry, 397, sets it to 1.
            type2Function.C1 = New Single() {0.11F, 0, 0.94F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 396 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE397() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Full yellow again, now with black: 397 has 0.1 cyan and 0.11 black, and 398 has 0.07
            ' and 0.28. With C0 at zero and N at 1, a tint of 0.5 here gives 0.05, 0, 0.5, 0.055.
            type2Function.C1 = New Single() {0.1F, 0, 1, 0.11F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 397 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE398() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.25 gives 0.0175, 0, 0.25, 0.07.
            type2Function.C1 = New Single() {0.07F, 0, 1, 0.28F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 398 C"
            ' The device matches this string, not the property name. A property that returns a
            ' colour under another colorant string would still print on the plate that string
            ' names.
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE399() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' No cyan and no magenta, so the whole shade comes from full yellow plus 0.43 black.
            type2Function.C1 = New Single() {0, 0, 1, 0.43F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 399 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    ''' <summary>
    ''' The property name and the colorant string are separate literals. Renaming one never updates
    ''' the other, so an edit must change both together.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE3935() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Cyan at 0.01 is barely above zero even at full tint. With C0 at zero and N at 1, a
            ' tint of 0.5 gives 0.005, 0, 0.34, 0.
            type2Function.C1 = New Single() {0.01F, 0, 0.68F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3935 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE3945() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Same shape as 3935, with more of both inks: cyan rises from 0.01 to 0.03 and yellow
            ' from 0.68 to 0.85.
            type2Function.C1 = New Single() {0.03F, 0, 0.85F, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3945 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE3955() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Full yellow with a trace of cyan and no black. Only the cyan value sets it apart
            ' from the entry below, which raises cyan to 0.08.
            type2Function.C1 = New Single() {0.06F, 0, 1, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3955 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE3965() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0.04, 0, 0.5, 0.
            type2Function.C1 = New Single() {0.08F, 0, 1, 0}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3965 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE3975() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Same form as 399, with full yellow and no cyan or magenta, but black is 0.29 instead
            ' of 0.43. With C0 at zero and N at 1, a tint of 0.5 gives 0, 0, 0.5, 0.145.
            type2Function.C1 = New Single() {0, 0, 1, 0.29F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3975 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE3985() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Magenta appears here at 0.03. With C0 at zero and N at 1, a tint of 0.5 gives about
            ' 0, 0.015, 0.5, 0.205.
            type2Function.C1 = New Single() {0, 0.03F, 1, 0.41F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3985 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE3995() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Identical to 3985 except for black, which rises from 0.41 to 0.64. With C0 at zero
            ' and N at 1, a tint of 0.5 gives 0, 0.015, 0.5, 0.32.
            type2Function.C1 = New Single() {0, 0.03F, 1, 0.64F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 3995 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE400() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Cyan is zero in every entry from 400 through 416. Their mixes run on magenta, yellow
            ' and black alone, with black as the largest part.
            type2Function.C1 = New Single() {0, 0.03F, 0.06F, 0.16F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 400 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE401() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' 400 through 405 climb in all three inks they use: magenta from 0.03 to 0.1, yellow
            ' from 0.06 to 0.33, and black from 0.16 to 0.72. Here a tint of 0.5 gives 0, 0.025,
            ' 0.055, 0.115, with C0 at zero and N at 1.
            type2Function.C1 = New Single() {0, 0.05F, 0.11F, 0.23F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 401 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE402() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            type2Function.C1 = New Single() {0, 0.06F, 0.14F, 0.31F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 402 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE403() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0, 0.035, 0.085, 0.215.
            type2Function.C1 = New Single() {0, 0.07F, 0.17F, 0.43F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 403 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE404() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            type2Function.C1 = New Single() {0, 0.08F, 0.22F, 0.56F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 404 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE405() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Ends the first run with black at 0.72. The next entry starts over near 0.16.
            type2Function.C1 = New Single() {0, 0.1F, 0.33F, 0.72F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 405 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE406() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Differs from 400 only in magenta, 0.05 against 0.03. Yellow at 0.06 and black at
            ' 0.16 are the same, so the two fall back to nearly the same mix.
            type2Function.C1 = New Single() {0, 0.05F, 0.06F, 0.16F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 406 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE407() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            type2Function.C1 = New Single() {0, 0.08F, 0.09F, 0.26F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 407 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE408() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' 406 through 412 form a second climbing run: magenta from 0.05 to 0.3, yellow from
            ' 0.06 to 0.66, and black from 0.16 to 0.98. With C0 at zero and N at 1, a tint of 0.5
            ' here gives 0, 0.05, 0.055, 0.17.
            type2Function.C1 = New Single() {0, 0.1F, 0.11F, 0.34F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 408 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE409() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            type2Function.C1 = New Single() {0, 0.13F, 0.15F, 0.45F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 409 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE410() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0, 0.09, 0.105, 0.28.
            type2Function.C1 = New Single() {0, 0.18F, 0.21F, 0.56F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 410 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE411() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Black matches 405 at 0.72, with more magenta and yellow: 0.27 and 0.36 against 0.1
            ' and 0.33.
            type2Function.C1 = New Single() {0, 0.27F, 0.36F, 0.72F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 411 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE412() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Black is near its ceiling here. At full tint, yellow and black together reach 1.64,
            ' and all four components sum to 1.94.
            type2Function.C1 = New Single() {0, 0.3F, 0.66F, 0.98F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 412 C"
            ' This string and the function above are attached to this space alone. Changing either
            ' one here affects only the colours this property returns.
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE413() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Magenta also drops to zero from here through 416, leaving only yellow and black.
            type2Function.C1 = New Single() {0, 0, 0.09F, 0.2F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 413 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE414() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' 413 through 416 keep black at least twice yellow: 0.09 and 0.2, 0.1 and 0.3, 0.12
            ' and 0.41, 0.16 and 0.5.
            type2Function.C1 = New Single() {0, 0, 0.1F, 0.3F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 414 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE415() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0, 0, 0.06, 0.205.
            type2Function.C1 = New Single() {0, 0, 0.12F, 0.41F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 415 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE416() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0, 0, 0.08, 0.25.
            type2Function.C1 = New Single() {0, 0, 0.16F, 0.5F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 416 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE417() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' A trace of cyan returns with no magenta. Yellow and black both rise into 418, where
            ' black reaches 0.75. With C0 at zero and N at 1, a tint of 0.5 gives 0.005, 0, 0.125,
            ' 0.325.
            type2Function.C1 = New Single() {0.01F, 0, 0.25F, 0.65F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 417 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE418() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0.015, 0, 0.155, 0.375.
            type2Function.C1 = New Single() {0.03F, 0, 0.31F, 0.75F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 418 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE419() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Black sits at the top of its range, so at full tint the black component is
            ' saturated. With C0 at zero and N at 1, a tint of 0.5 gives about 0.145, 0, 0.18,
            ' 0.5.
            type2Function.C1 = New Single() {0.29F, 0, 0.36F, 1}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 419 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE420() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' From 420 through 426 only the black slot is non-zero. With C0 at zero, every tint of
            ' these colours falls back to black alone. With N at 1, a tint of 0.5 here gives 0, 0,
            ' 0, 0.075.
            type2Function.C1 = New Single() {0, 0, 0, 0.15F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 420 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE421() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Each step from 420 to 425 raises black alone, through 0.15, 0.26, 0.33, 0.44, 0.61
            ' and 0.77, and 426 follows with 0.99. With C0 at zero and N at 1, a tint of 0.5 here
            ' gives 0, 0, 0, 0.13.
            type2Function.C1 = New Single() {0, 0, 0, 0.26F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 421 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE422() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            type2Function.C1 = New Single() {0, 0, 0, 0.33F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 422 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE423() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0, 0, 0, 0.22.
            type2Function.C1 = New Single() {0, 0, 0, 0.44F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 423 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE424() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.25 gives 0, 0, 0, 0.1525.
            type2Function.C1 = New Single() {0, 0, 0, 0.61F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 424 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE425() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' With C0 at zero and N at 1, a tint of 0.5 gives 0, 0, 0, 0.385.
            type2Function.C1 = New Single() {0, 0, 0, 0.77F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 425 C"
            sc.TintTransform = type2Function

            Return New PDFPantoneColor(sc)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE426() As PDFPantoneColor
        Get
            Dim type2Function As New Functions.PDFType2Function(True)
            ' Black is 0.99 rather than 1. With C0 at zero and N at 1, even full tint reaches
            ' 0.99, never a solid 1.
            type2Function.C1 = New Single() {0, 0, 0, 0.99F}

            Dim sc As New PDFSeparationColorSpace
            sc.Colorant = "PANTONE 426 C"
            sc.TintTransform = type2Function

            ' As in every other property, the colour is built last, after its colour space has
            ' both its colorant name and its tint transform.
            Return New PDFPantoneColor(sc)
        End Get
    End Property

End Class
End Namespace
