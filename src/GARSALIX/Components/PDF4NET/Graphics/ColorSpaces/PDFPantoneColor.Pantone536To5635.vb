' Exposes a set of named spot colors as shared read-only properties, each of which builds a
' one-ink separation color when it is read. Every getter follows the same steps: it creates a Type
' 2 function whose C1 array holds four output components, sets that function as the tint transform
' of a new separation color space named by a colorant string, and returns a new PDFPantoneColor
' built from that space. No state is shared between getters or between calls. The only order the
' code needs is that the space is filled in before it is passed to the constructor.
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>
    ''' Each read runs the whole getter again and allocates a new function, space and color. Two
    ''' reads of PANTONE536 therefore return distinct objects, and changing one never alters the
    ''' next read. Callers that compare colors by reference will see them as different.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE536() As PDFPantoneColor
        Get
            ' The name is bracketed because Function is a reserved word in Visual Basic. Every
            ' getter in this file passes True to this constructor, so a new entry should do the
            ' same to match its siblings.
            Dim [function] As New PDFType2Function(True)
            ' By the PDF Type 2 formula, the output equals C0 plus the tint raised to the exponent
            ' times (C1 minus C0). At tint 1 the result is exactly C1, whatever C0 and the
            ' exponent are, so painting this ink at full strength maps to 0.31, 0.2, 0.05, 0 in
            ' the alternate space. The bare 0 is an Integer literal that the array initializer
            ' widens to Single.
            [function].C1 = New Single() {0.31F, 0.2F, 0.05F, 0}
            ' A new space on every call keeps the colorant name and transform of one returned
            ' color from leaking into another.
            Dim spot As New PDFSeparationColorSpace()
            ' Under the PDF rules, an output device looks for this name among its inks. When it
            ' has no ink by that name, it falls back to running the tint transform into the
            ' alternate space, so the spelling, the spacing and the trailing C must stay exactly
            ' as written.
            spot.Colorant = "PANTONE 536 C"
            ' Without a tint transform the space has no way to turn a tint into alternate-space
            ' components, so the fallback described above would have nothing to evaluate.
            spot.TintTransform = [function]
            ' The colorant and the transform are both set before the space reaches the
            ' constructor, so the new color never receives a half-filled space.
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE537() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Same recipe as PANTONE536 with every non-zero component smaller: full tint gives
            ' 0.22, 0.12, 0.03, 0.
            [function].C1 = New Single() {0.22F, 0.12F, 0.03F, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 537 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE538() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Continuing the 536 to 538 run, full tint drops to 0.12, 0.07, 0.02, 0, and the
            ' fourth component stays 0 in all three.
            [function].C1 = New Single() {0.12F, 0.07F, 0.02F, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 538 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE539() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Every value in this file lies between 0 and 1, the range PDF expects for these
            ' components, and here the first component reaches the top of that range. From this
            ' getter through PANTONE552 the third component is always 0.
            [function].C1 = New Single() {1, 0.49F, 0, 0.7F}
            Dim spot As New PDFSeparationColorSpace()
            ' The getter name and the colorant string carry the same number, but the code ties
            ' them together only by writing them side by side, so keep the two in step when
            ' editing or adding an entry.
            spot.Colorant = "PANTONE 539 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE540() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' 540 keeps the first component at 1 like 539 but lowers the fourth from 0.7 to 0.55,
            ' and 541 below lowers it again to 0.38.
            [function].C1 = New Single() {1, 0.55F, 0, 0.55F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 540 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE541() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {1, 0.57F, 0, 0.38F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 541 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE542() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' From 542 to 545 the first component falls 0.62, 0.41, 0.3, 0.22 and the second falls
            ' 0.22, 0.11, 0.06, 0.03. Within that run the fourth component is non-zero only here
            ' at 542.
            [function].C1 = New Single() {0.62F, 0.22F, 0, 0.03F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 542 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE543() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.41F, 0.11F, 0, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 543 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE544() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.3F, 0.06F, 0, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 544 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE545() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' At tint 1 this gives 0.22, 0.03, 0, 0, the smallest output of the 542 to 545 run.
            [function].C1 = New Single() {0.22F, 0.03F, 0, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 545 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    ''' <summary>
    ''' Declaration order inside a Visual Basic class has no effect on lookup, so the four-digit
    ''' 5395 to 5455 run placed between 545 and 546 changes nothing for callers.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5395() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Full tint gives 1, 0.44, 0, 0.76. From here to 5455 the fourth component falls 0.76,
            ' 0.46, 0.4, 0.31, 0.17, 0.13, 0.09.
            [function].C1 = New Single() {1, 0.44F, 0, 0.76F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5395 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5405() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.58F, 0.17F, 0, 0.46F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5405 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5415() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Only the component array differs from the neighboring getters. To change this
            ' color's fallback appearance, edit these four numbers and leave the rest of the
            ' recipe as it is.
            [function].C1 = New Single() {0.42F, 0.08F, 0, 0.4F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5415 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5425() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.3F, 0.04F, 0, 0.31F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5425 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5435() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.13F, 0.03F, 0, 0.17F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5435 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5445() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.08F, 0.01F, 0, 0.13F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5445 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5455() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The second component reaches 0 here, so full tint produces 0.06, 0, 0, 0.09, with
            ' only the first and fourth components non-zero.
            [function].C1 = New Single() {0.06F, 0, 0, 0.09F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5455 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE546() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' 546 through 552 form another run. 546 to 548 pair a first component at or near 1
            ' with a high fourth, and 549 to 552 drop the first from 0.52 to 0.15.
            [function].C1 = New Single() {0.95F, 0.09F, 0, 0.83F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 546 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE547() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {1, 0.19F, 0, 0.75F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 547 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE548() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {1, 0.24F, 0, 0.64F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 548 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE549() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.52F, 0.06F, 0, 0.25F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 549 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE550() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.38F, 0.04F, 0, 0.19F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 550 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE551() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.27F, 0.03F, 0, 0.13F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 551 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE552() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' With 0 in both middle slots, tint 1 yields 0.15, 0, 0, 0.09.
            [function].C1 = New Single() {0.15F, 0, 0, 0.09F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 552 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5463() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' From this getter to the end of the file, the second component is always 0 and the
            ' third is always non-zero. This reverses the pattern held from PANTONE539 through
            ' PANTONE552.
            [function].C1 = New Single() {1, 0, 0.18F, 0.83F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5463 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5473() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' In the 5463 to 5523 run the first component falls at each step from 1 to 0.11 and
            ' the fourth from 0.83 to 0.03. The third rises once, from 0.18 to 0.28 here, before
            ' falling.
            [function].C1 = New Single() {0.82F, 0, 0.28F, 0.52F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5473 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5483() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.62F, 0, 0.21F, 0.31F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5483 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5493() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.43F, 0, 0.14F, 0.21F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5493 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5503() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.29F, 0, 0.1F, 0.14F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5503 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5513() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.18F, 0, 0.07F, 0.05F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5513 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5523() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Full tint gives 0.11, 0, 0.05, 0.03, the smallest first and fourth components of its
            ' run.
            [function].C1 = New Single() {0.11F, 0, 0.05F, 0.03F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5523 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5467() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The fourth component 0.94 ties with PANTONE5605 for the largest fourth value in the
            ' file.
            [function].C1 = New Single() {1, 0, 0.33F, 0.94F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5467 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5477() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' In the 5467 to 5527 run the fourth component falls 0.94, 0.73, 0.54, 0.36, 0.27,
            ' 0.17, 0.11, and the first falls from 1 to 0.06.
            [function].C1 = New Single() {0.55F, 0, 0.27F, 0.73F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5477 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5487() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.35F, 0, 0.16F, 0.54F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5487 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5497() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.17F, 0, 0.09F, 0.36F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5497 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5507() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.1F, 0, 0.06F, 0.27F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5507 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5517() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.08F, 0, 0.05F, 0.17F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5517 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5527() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Full tint maps to 0.06, 0, 0.04, 0.11, and the fourth component is the largest of
            ' the four.
            [function].C1 = New Single() {0.06F, 0, 0.04F, 0.11F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5527 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE553() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The third component 0.53 is the largest third value up to this point in the file;
            ' 554 and 560 go higher, to 0.63.
            [function].C1 = New Single() {0.59F, 0, 0.53F, 0.8F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 553 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE554() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.78F, 0, 0.63F, 0.67F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 554 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE555() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.75F, 0, 0.6F, 0.55F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 555 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE556() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' From 554 to 559, each component except the second decreases at every step, reaching
            ' 0.14, 0, 0.1, 0.06 at 559.
            [function].C1 = New Single() {0.42F, 0, 0.33F, 0.27F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 556 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE557() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.3F, 0, 0.2F, 0.15F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 557 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE558() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.19F, 0, 0.14F, 0.09F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 558 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE559() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.14F, 0, 0.1F, 0.06F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 559 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5535() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' 5535 to 5595 lower each non-zero component at every step: the first from 0.66 to
            ' 0.07, the third from 0.57 to 0.08 and the fourth from 0.82 to 0.07.
            [function].C1 = New Single() {0.66F, 0, 0.57F, 0.82F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5535 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5545() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.59F, 0, 0.5F, 0.52F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5545 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5555() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.43F, 0, 0.34F, 0.38F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5555 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5565() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.3F, 0, 0.24F, 0.26F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5565 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5575() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.2F, 0, 0.16F, 0.17F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5575 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5585() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.12F, 0, 0.11F, 0.1F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5585 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5595() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' At full tint the third component 0.08 slightly exceeds the first, 0.07; this is the
            ' only getter in the 5535 run where that happens.
            [function].C1 = New Single() {0.07F, 0, 0.08F, 0.07F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5595 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE560() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' 560 to 566 keep the first component above the third throughout. The fourth falls
            ' 0.75, 0.52, 0.31, 0.01 and is 0 from 564 to 566.
            [function].C1 = New Single() {0.8F, 0, 0.63F, 0.75F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 560 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE561() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.85F, 0, 0.54F, 0.52F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 561 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE562() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.85F, 0, 0.5F, 0.31F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 562 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE563() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.52F, 0, 0.32F, 0.01F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 563 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE564() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' With the fourth component at 0, tint 1 yields 0.37, 0, 0.2, 0.
            [function].C1 = New Single() {0.37F, 0, 0.2F, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 564 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE565() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.23F, 0, 0.13F, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 565 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE566() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The last getter of the 560 run gives 0.14, 0, 0.1, 0 at full tint.
            [function].C1 = New Single() {0.14F, 0, 0.1F, 0}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 566 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5605() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The final run, 5605 to 5635, lowers the first component 0.65, 0.49, 0.28, 0.13 and
            ' the fourth 0.94, 0.64, 0.48, 0.33.
            [function].C1 = New Single() {0.65F, 0, 0.56F, 0.94F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5605 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5615() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.49F, 0, 0.44F, 0.64F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5615 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5625() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Here the third component 0.29 passes the first, 0.28. In 5635 below it does so
            ' again, 0.18 against 0.13.
            [function].C1 = New Single() {0.28F, 0, 0.29F, 0.48F}
            Dim spot As New PDFSeparationColorSpace()
            spot.Colorant = "PANTONE 5625 C"
            spot.TintTransform = [function]
            Return New PDFPantoneColor(spot)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE5635() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.13F, 0, 0.18F, 0.33F}
            Dim spot As New PDFSeparationColorSpace()
            ' Adding a colorant after this one means copying the same six-statement recipe with a
            ' new property name, colorant string and component array.
            spot.Colorant = "PANTONE 5635 C"
            spot.TintTransform = [function]
            ' As in every getter, the color is created on each read, so the returned object
            ' belongs to the caller alone and can be changed without affecting later reads.
            Return New PDFPantoneColor(spot)
        End Get
    End Property

End Class
End Namespace
