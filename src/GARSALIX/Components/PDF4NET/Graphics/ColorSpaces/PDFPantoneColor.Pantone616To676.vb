Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shading
Imports GARSALIX.Components.PDF4NET.Graphics.Patterns
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

#Region "Public Getters"

    ''' <summary>
    ''' Every shade getter builds a new tint transform, colour space and colour on each read. Two
    ''' reads of the same property therefore never return the same instance. Callers that compare by
    ''' reference or cache per instance will see two different colours, and changing one result does
    ''' not affect later reads.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE616() As PDFPantoneColor
        Get
            ' The tint transform maps one tint value, from 0 (no ink) to 1 (full ink), to the
            ' alternate colour components. These are used when the output has no plate for this
            ' colorant, so the shade still renders.
            Dim TintTransform As New PDFType2Function(True)
            ' Under PDF Type 2 (exponential interpolation) semantics, C1 is the output at full
            ' tint, with one value per alternate component, each within 0 to 1. Every getter here
            ' keeps exactly four values in the same order, and a different count would not line up
            ' with a four-component alternate space. If C0 is zero and the exponent is 1, a 50%
            ' tint of this shade gives {0, 0.01, 0.175, 0.045}.
            TintTransform.C1 = New Single() {0F, 0.02F, 0.35F, 0.09F}

            ' A separation colour space pairs one named colorant with its tint transform, so both
            ' are set before the space is handed to the colour.
            Dim colorSpace As New PDFSeparationColorSpace
            ' This string is the separation name written into the PDF, and output devices pick the
            ' plate by this exact text. Changing the spacing, the case or the trailing " C" makes
            ' it a different ink. Every getter follows the pattern "PANTONE " plus the number plus
            ' " C", matching its property name.
            colorSpace.Colorant = "PANTONE 616 C"
            ' The local variable shares the property's name, and VB names are case-insensitive.
            ' The left side must stay qualified with colorSpace. so that it binds to the property,
            ' while the right side binds to the local.
            colorSpace.TintTransform = TintTransform

            ' Only the colour space is passed here, with no tint value.
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Shared, so callers read it as PDFPantoneColor.PANTONE617 with no instance. The same holds
    ''' for every getter below, and each runs its full body again on every read.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE617() As PDFPantoneColor
        Get
            ' Every getter sets only C1 on this function, so C0, the exponent and any domain come
            ' from the constructor called with True and are the same for all shades in this file.
            Dim TintTransform As New PDFType2Function(True)
            ' Assuming C0 is zero and the exponent is 1, a 50% tint of 617 gives {0, 0.01, 0.24,
            ' 0.085}. The first component stays at zero at every tint.
            TintTransform.C1 = New Single() {0F, 0.02F, 0.48F, 0.17F}

            ' Each read creates its own colour space, so setting Colorant or TintTransform here
            ' cannot rename or recolour a space returned by another getter or by an earlier read.
            Dim colorSpace As New PDFSeparationColorSpace
            ' When a getter is copied to add a shade, this string must be edited along with the
            ' property name. Two getters with the same text would send different alternates to one
            ' plate.
            colorSpace.Colorant = "PANTONE 617 C"
            ' The space gets both its name and its transform before the constructor call below
            ' receives it, and no getter touches the space again after that.
            colorSpace.TintTransform = TintTransform

            ' The result is a PDFPantoneColor, which inherits PDFSeparationColor, so it can be
            ' passed anywhere a PDFSeparationColor is expected.
            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE618() As PDFPantoneColor
        Get
            ' For any positive exponent a Type 2 function returns C0 at tint 0 and C1 at tint 1,
            ' so the full-ink output of 618 is exactly {0, 0.03, 0.87, 0.3}.
            Dim TintTransform As New PDFType2Function(True)
            ' Across 616 to 620 the first value stays at zero, and the third and fourth values
            ' rise from shade to shade. A changed entry in this run would normally keep that
            ' ordering against its neighbours.
            TintTransform.C1 = New Single() {0F, 0.03F, 0.87F, 0.3F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 618 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 619 is the first shade in this file to reach 1F in its third value, and 620 keeps it there,
    ''' so only the second and fourth values separate those two.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE619() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 1F is the top of the valid range, so this component is at full strength. Values
            ' above 1 would fall outside the range a PDF function output may take.
            TintTransform.C1 = New Single() {0F, 0.04F, 1F, 0.43F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 619 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE620() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' With C0 zero and exponent 1, a 10% tint of 620 gives {0, 0.005, 0.1, 0.053}. The
            ' third component equals the tint itself because its full value is 1F.
            TintTransform.C1 = New Single() {0F, 0.05F, 1F, 0.53F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 620 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 621 opens a run that lasts to 627 in which the second value is zero and the first and third
    ''' rise together, from 0.13 and 0.1 up to 0.9 and 0.75.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE621() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' Literals with the F suffix are Single. Values such as 0.13F are stored as the
            ' nearest binary float, not the exact decimal, so code that reads C1 back should
            ' compare within a tolerance rather than for equality.
            TintTransform.C1 = New Single() {0.13F, 0F, 0.1F, 0.02F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 621 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE622() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 622, with C0 zero and exponent 1, gives {0.12, 0, 0.095, 0.02}.
            TintTransform.C1 = New Single() {0.24F, 0F, 0.19F, 0.04F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 622 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE623() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 25% tint of 623 gives {0.08, 0, 0.06, 0.025} under the same zero-C0, exponent-1
            ' reading.
            TintTransform.C1 = New Single() {0.32F, 0F, 0.24F, 0.1F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 623 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE624() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' At 80% tint, 624 gives {0.352, 0, 0.28, 0.16}. With a zero C0, each product stays
            ' inside 0 to 1 because each C1 value is already in that range and the tint never
            ' exceeds 1.
            TintTransform.C1 = New Single() {0.44F, 0F, 0.35F, 0.2F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 624 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE625() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 40% tint of 625 gives {0.224, 0, 0.176, 0.132} with zero C0 and exponent 1.
            TintTransform.C1 = New Single() {0.56F, 0F, 0.44F, 0.33F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 625 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE626() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' Under the same assumption of a zero C0 and an exponent of 1, a 20% tint of 626 gives
            ' about {0.152, 0, 0.128, 0.124}.
            TintTransform.C1 = New Single() {0.76F, 0F, 0.64F, 0.62F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 626 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE627() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 627 ends the run with the largest fourth value in this file, 0.83. At 50% tint it
            ' gives {0.45, 0, 0.375, 0.415}.
            TintTransform.C1 = New Single() {0.9F, 0F, 0.75F, 0.83F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 627 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 628 begins a second run, through 632, where the second value is zero and the third stays
    ''' small, between 0.06 and 0.15, while the first climbs from 0.19 to 0.92.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE628() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 628 gives {0.095, 0, 0.03, 0}. The fourth component stays 0 at every
            ' tint under a zero C0 because C1 holds 0 there.
            TintTransform.C1 = New Single() {0.19F, 0F, 0.06F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 628 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE629() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 30% tint of 629 gives {0.102, 0, 0.027, 0} with C0 zero and exponent 1.
            TintTransform.C1 = New Single() {0.34F, 0F, 0.09F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 629 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE630() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' At 70% tint, 630 gives {0.329, 0, 0.077, 0}.
            TintTransform.C1 = New Single() {0.47F, 0F, 0.11F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 630 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE631() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 631 is the first shade since 627 with a non-zero fourth value. A 50% tint gives
            ' {0.335, 0, 0.06, 0.01}.
            TintTransform.C1 = New Single() {0.67F, 0F, 0.12F, 0.02F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 631 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE632() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 20% tint of 632 gives {0.184, 0, 0.03, 0.01}.
            TintTransform.C1 = New Single() {0.92F, 0F, 0.15F, 0.05F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 632 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE633() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' With the first value at 1F, that component equals the tint itself. A 35% tint of 633
            ' gives {0.35, 0, 0.035, 0.0875}.
            TintTransform.C1 = New Single() {1F, 0F, 0.1F, 0.25F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 633 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE634() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 633 and 634 both hold the first value at 1F. The darker shade comes only from the
            ' fourth value rising from 0.25 to 0.4, so the ink weight of these two differs in that
            ' one position.
            TintTransform.C1 = New Single() {1F, 0F, 0.09F, 0.4F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 634 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 635 to 639 repeat the pattern of 628 to 632: the second value stays zero, the fourth stays
    ''' zero until 639, the third sits between 0.05 and 0.1, and the first rises from 0.32 to 1F.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE635() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 635 gives {0.16, 0, 0.04, 0}.
            TintTransform.C1 = New Single() {0.32F, 0F, 0.08F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 635 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE636() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' At 60% tint, 636 gives {0.27, 0, 0.054, 0}.
            TintTransform.C1 = New Single() {0.45F, 0F, 0.09F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 636 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE637() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 637 keeps the third value of 636, 0.09, so the two shades differ only in the first
            ' value, 0.55 against 0.45.
            TintTransform.C1 = New Single() {0.55F, 0F, 0.09F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 637 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE638() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 25% tint of 638 gives {0.2075, 0, 0.025, 0}.
            TintTransform.C1 = New Single() {0.83F, 0F, 0.1F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 638 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE639() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 639 gives {0.5, 0, 0.025, 0.025}. Its third and fourth values are
            ' equal, so under a zero C0 those two components stay equal at every tint and
            ' exponent.
            TintTransform.C1 = New Single() {1F, 0F, 0.05F, 0.05F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 639 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' From 640 to the end of the file the third value is zero in every getter, so under a zero C0
    ''' the third output component is zero for all of these shades.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE640() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A zero component stays zero at every tint when C0 is zero, so this shade's output at
            ' any tint has only the first and fourth components set.
            TintTransform.C1 = New Single() {1F, 0F, 0F, 0.22F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 640 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE641() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 641 differs from 640 in two places: a second value of 0.04 instead of 0, and a
            ' fourth of 0.3 instead of 0.22. A 50% tint gives {0.5, 0.02, 0, 0.15}.
            TintTransform.C1 = New Single() {1F, 0.04F, 0F, 0.3F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 641 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 642 starts a run to 648 in which the first, second and fourth values all rise from shade to
    ''' shade, until the first caps at 1F in 647 and 648.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE642() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 642 gives {0.08, 0.02, 0, 0.01}.
            TintTransform.C1 = New Single() {0.16F, 0.04F, 0F, 0.02F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 642 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE643() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 40% tint of 643 gives {0.1, 0.028, 0, 0.016}.
            TintTransform.C1 = New Single() {0.25F, 0.07F, 0F, 0.04F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 643 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE644() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' At 50% tint, 644 gives {0.21, 0.075, 0, 0.03}.
            TintTransform.C1 = New Single() {0.42F, 0.15F, 0F, 0.06F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 644 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE645() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 20% tint of 645 gives {0.11, 0.048, 0, 0.018}.
            TintTransform.C1 = New Single() {0.55F, 0.24F, 0F, 0.09F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 645 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE646() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 60% tint of 646 gives {0.39, 0.18, 0, 0.066}.
            TintTransform.C1 = New Single() {0.65F, 0.3F, 0F, 0.11F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 646 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE647() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 647 and 648 share the 1F first value. The darker 648 comes from the second value
            ' moving from 0.56 to 0.62 and the fourth from 0.23 to 0.52.
            TintTransform.C1 = New Single() {1F, 0.56F, 0F, 0.23F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 647 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE648() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 648 gives {0.5, 0.31, 0, 0.26}.
            TintTransform.C1 = New Single() {1F, 0.62F, 0F, 0.52F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 648 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 649 to 655 repeat the climb of 642 to 648. The second value runs from 0.04 to 0.68 and the
    ''' fourth from 0.01 to 0.52, while the first reaches 1F at 653 and stays there.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE649() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {0.1F, 0.04F, 0F, 0.01F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 649 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE650() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 650 gives {0.12, 0.045, 0, 0.01}.
            TintTransform.C1 = New Single() {0.24F, 0.09F, 0F, 0.02F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 650 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE651() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {0.38F, 0.18F, 0F, 0.06F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 651 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE652() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 652 gives {0.25, 0.125, 0, 0.05}.
            TintTransform.C1 = New Single() {0.5F, 0.25F, 0F, 0.1F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 652 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE653() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {1F, 0.62F, 0F, 0.2F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 653 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE654() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 654 gives {0.5, 0.335, 0, 0.19}.
            TintTransform.C1 = New Single() {1F, 0.67F, 0F, 0.38F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 654 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE655() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 655 matches 648 in its first and fourth values, 1F and 0.52. The second value, 0.68
            ' against 0.62, is therefore the only entry that tells their alternates apart.
            TintTransform.C1 = New Single() {1F, 0.68F, 0F, 0.52F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 655 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 656 to 660 keep the fourth value at zero while the first and second rise. 661 and 662 then
    ''' add fourth values of 0.09 and 0.18.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE656() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 656 gives {0.07, 0.015, 0, 0}.
            TintTransform.C1 = New Single() {0.14F, 0.03F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 656 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE657() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {0.24F, 0.07F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 657 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE658() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' The second value of 658 is exactly half its first, 0.15 against 0.3, so a 40% tint
            ' gives {0.12, 0.06, 0, 0}.
            TintTransform.C1 = New Single() {0.3F, 0.15F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 658 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE659() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 20% tint of 659 gives {0.11, 0.06, 0, 0}.
            TintTransform.C1 = New Single() {0.55F, 0.3F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 659 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE660() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' With a zero C0 and an exponent of 1, a 30% tint of 660 gives about {0.27, 0.171, 0,
            ' 0}. The fourth value is zero here, so no tint adds to that component.
            TintTransform.C1 = New Single() {0.9F, 0.57F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 660 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE661() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 75% tint of 661 gives {0.75, 0.5175, 0, 0.0675}.
            TintTransform.C1 = New Single() {1F, 0.69F, 0F, 0.09F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 661 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE662() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 662 differs from 661 only in the second value, 0.71 against 0.69, and in the fourth,
            ' 0.18 against 0.09.
            TintTransform.C1 = New Single() {1F, 0.71F, 0F, 0.18F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 662 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 663 to 669 keep the first and second values close to each other as both rise. The fourth
    ''' value starts at zero and reaches 0.47 at 669.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE663() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {0.07F, 0.06F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 663 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE664() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 664 gives {0.055, 0.045, 0, 0}.
            TintTransform.C1 = New Single() {0.11F, 0.09F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 664 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE665() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {0.2F, 0.17F, 0F, 0.02F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 665 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE666() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 60% tint of 666 gives {0.186, 0.18, 0, 0.042}.
            TintTransform.C1 = New Single() {0.31F, 0.3F, 0F, 0.07F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 666 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE667() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            TintTransform.C1 = New Single() {0.52F, 0.49F, 0F, 0.14F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 667 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE668() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 668 gives {0.325, 0.32, 0, 0.15}.
            TintTransform.C1 = New Single() {0.65F, 0.64F, 0F, 0.3F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 668 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE669() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 669 is the only shade from 663 to 669 whose second value, 0.78, is larger than its
            ' first, 0.76.
            TintTransform.C1 = New Single() {0.76F, 0.78F, 0F, 0.47F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 669 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE670() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' 670 has a single non-zero value. With a zero C0 and an exponent of 1, a 40% tint
            ' gives {0, 0.052, 0, 0}.
            TintTransform.C1 = New Single() {0F, 0.13F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 670 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' 670 to 674 hold the fourth value at zero while the second rises from 0.13 to 0.67 and the
    ''' first stays at or below 0.09.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE671() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 50% tint of 671 gives {0.005, 0.1, 0, 0}.
            TintTransform.C1 = New Single() {0.01F, 0.2F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 671 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE672() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 25% tint of 672 gives {0.0075, 0.085, 0, 0}.
            TintTransform.C1 = New Single() {0.03F, 0.34F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 672 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE673() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' A 60% tint of 673 gives {0.036, 0.294, 0, 0}.
            TintTransform.C1 = New Single() {0.06F, 0.49F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 673 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE674() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' At 80% tint, 674 gives {0.072, 0.536, 0, 0}.
            TintTransform.C1 = New Single() {0.09F, 0.67F, 0F, 0F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 674 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    ''' <summary>
    ''' In the run from 670 to 676, 675 is the only getter whose first value goes above 0.1, at
    ''' 0.17.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE675() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' Under the same assumption, a 25% tint of 675 gives {0.0425, 0.25, 0, 0.0075}. The
            ' second value reaches its full 0.25 share because it is 1F at full tint.
            TintTransform.C1 = New Single() {0.17F, 1F, 0F, 0.03F}

            Dim colorSpace As New PDFSeparationColorSpace
            colorSpace.Colorant = "PANTONE 675 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE676() As PDFPantoneColor
        Get
            Dim TintTransform As New PDFType2Function(True)
            ' Like 675, this shade holds the second value at 1F. The fourth value of 0.22 is what
            ' separates it at full tint: a 100% tint outputs {0.06, 1, 0, 0.22} exactly as listed.
            TintTransform.C1 = New Single() {0.06F, 1F, 0F, 0.22F}

            Dim colorSpace As New PDFSeparationColorSpace
            ' Each name from "PANTONE 616 C" to this one appears once in this file and matches its
            ' property number, so no two getters here share a separation name.
            colorSpace.Colorant = "PANTONE 676 C"
            colorSpace.TintTransform = TintTransform

            Return New PDFPantoneColor(colorSpace)
        End Get
    End Property

#End Region

End Class

End Namespace
