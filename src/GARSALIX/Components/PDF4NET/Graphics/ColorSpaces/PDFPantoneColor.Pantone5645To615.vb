Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>
    ''' Each entry pairs a printer's ink name with a four-value CMYK fallback. A press that has that
    ''' ink prints the colour on its own plate, and any device without it renders the CMYK
    ''' equivalent instead.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5645() As PDFPantoneColor
        Get
            ' This PDF Type 2 function is the tint transform. It maps one tint input t in 0..1 to
            ' C0 + t^N × (C1 − C0), giving one output per value in C1.
            Dim [function] As New PDFType2Function(True)
            ' C1 is the fallback colour at full tint (t = 1), in cyan, magenta, yellow, black
            ' order. Each value is a fraction of full coverage, not a percentage, so 0.07 means 7%
            ' cyan.
            [function].C1 = New Single() {0.07F, 0, 0.11F, 0.23F}
            ' The space is created fresh on every call and never shared, so setting Colorant and
            ' TintTransform on it affects only the colour this getter returns.
            Dim p As New PDFSeparationColorSpace
            ' This text becomes the separation name in the PDF, and output devices pick the plate
            ' by this exact string. Spelling, spacing and the " C" suffix must therefore match the
            ' ink name the press expects, and two entries with the same text would share one
            ' plate.
            p.Colorant = "PANTONE 5645 C"
            ' The transform is attached to the space before the colour is built from it, so the
            ' returned colour never sees a space without a fallback.
            p.TintTransform = [function]
            ' This step completes the chain from function to space to colour. The colour is built
            ' around a space that already carries both its ink name and its fallback transform.
            Dim sc As New PDFPantoneColor(p)
            ' No field caches the result, so each read of the property runs the whole getter again
            ' and returns a new object. Two reads compared with Is give False, and a caller that
            ' changes one instance leaves later reads untouched.
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Built the same way as PANTONE5645 but with a lighter fallback: 0.06 + 0 + 0.09 + 0.16 = 0.31
    ''' total coverage at full tint, against 0.41 for 5645.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5655() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The four values give the function four outputs, one per CMYK channel. Adding or
            ' dropping a value would break the one-to-one match with cyan, magenta, yellow and
            ' black. Under the linear rule, a 0.5 tint gives 0.03, 0, 0.045, 0.08.
            [function].C1 = New Single() {0.06F, 0, 0.09F, 0.16F}
            Dim p As New PDFSeparationColorSpace
            ' The property name drops the spaces and the " C" suffix that this string keeps.
            ' Renaming the property leaves the PDF output unchanged, because only this string is
            ' written as the separation name.
            p.Colorant = "PANTONE 5655 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.05 + 0.07 + 0.1 = 0.22, continuing the step down from 5645 and 5655. None of the
    ''' three uses magenta.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5665() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.05F, 0, 0.07F, 0.1F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5665 C"
            ' Only C1 is assigned on the function, so its starting colour and exponent are
            ' whatever PDFType2Function(True) gives them. The worked tints in these comments take
            ' that start as zero and the exponent as one.
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts a run of seven entries through 573 whose fallbacks use cyan, yellow and black only.
    ''' Black falls from 0.7 here to 0.36 and 0.17, then stays 0 from 570 on.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE567() As PDFPantoneColor
        Get
            ' Every value in this and the other arrays lies between 0 and 1, so the full-tint
            ' output for each channel already sits inside the valid coverage range.
            Dim [function] As New PDFType2Function(True)
            ' At full tint this entry asks for 0.82 + 0 + 0.64 + 0.7 = 2.16, or 216% total
            ' coverage, the highest sum in this list. At a 0.5 tint the same linear rule halves
            ' that to 108%.
            [function].C1 = New Single() {0.82F, 0, 0.64F, 0.7F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 567 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.88 + 0.57 + 0.36 = 1.81 at full tint. A 0.5 tint gives 0.44, 0, 0.285, 0.18.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE568() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.88F, 0, 0.57F, 0.36F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 568 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Its 0.98 cyan is the largest cyan value in the list. Total coverage is 0.98 + 0.57 + 0.17 =
    ''' 1.72.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE569() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' A 0.25 tint gives 0.245, 0, 0.1425, 0.0425. Each channel scales by the same factor,
            ' so the ratios between channels stay fixed across tints.
            [function].C1 = New Single() {0.98F, 0, 0.57F, 0.17F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 569 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE570() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Black is 0 here, so at any tint the fallback uses only cyan and yellow. A 0.5 tint
            ' gives 0.24, 0, 0.145, 0.
            [function].C1 = New Single() {0.48F, 0, 0.29F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 570 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Follows the 570 pattern of cyan and yellow only, totalling 0.51. From 570 through 573 the
    ''' cyan-to-yellow ratio stays between about 1.5 and 1.7, so these four entries differ mainly in
    ''' depth.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE571() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.32F, 0, 0.19F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 571 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.37 at full tint. A 0.5 tint gives 0.115, 0, 0.07, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE572() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.23F, 0, 0.14F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 572 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' At 0.23 total, the lightest of the 567 to 573 run. A 0.5 tint gives 0.07 cyan and 0.045
    ''' yellow.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE573() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.14F, 0, 0.09F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 573 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts the next seven-entry run through 580, where yellow leads and black falls from 0.71
    ''' here to 0.02 at 580. Total coverage here is 1.86.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE574() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' A 0.5 tint gives 0.17, 0, 0.405, 0.355.
            [function].C1 = New Single() {0.34F, 0, 0.81F, 0.71F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 574 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE575() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' The literal 1 is an Integer widened to Single 1.0, meaning full yellow coverage at
            ' full tint. Every bare 1 and 0 in these arrays follows the same widening.
            [function].C1 = New Single() {0.48F, 0, 1, 0.53F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 575 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.49 + 1 + 0.39 = 1.88. Yellow already sits at its ceiling of 1 at full tint, so only
    ''' lower tints reduce it.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE576() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.49F, 0, 1, 0.39F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 576 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.8 at full tint. A 0.5 tint gives 0.12, 0, 0.23, 0.05.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE577() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.24F, 0, 0.46F, 0.1F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 577 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.2 + 0.4 + 0.06 = 0.66.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE578() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.2F, 0, 0.4F, 0.06F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 578 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.54. A 0.5 tint gives 0.085, 0, 0.17, 0.015.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE579() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.17F, 0, 0.34F, 0.03F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 579 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.40, the lightest of the 574 to 580 run. Yellow is still about twice cyan, as it is
    ''' across this run.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE580() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.12F, 0, 0.26F, 0.02F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 580 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts a run through 5803 in which yellow and black fall together. Its 0.82 black is the
    ''' largest black value in the list, and the total is 0.33 + 0.85 + 0.82 = 2.00.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5743() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' A 0.5 tint gives 0.165, 0, 0.425, 0.41.
            [function].C1 = New Single() {0.33F, 0, 0.85F, 0.82F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5743 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.25 + 0.81 + 0.67 = 1.73.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5753() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.25F, 0, 0.81F, 0.67F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5753 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 1.47. A 0.5 tint gives 0.08, 0, 0.37, 0.285.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5763() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.16F, 0, 0.74F, 0.57F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5763 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.09 + 0.43 + 0.38 = 0.9.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5773() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.09F, 0, 0.43F, 0.38F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5773 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.61 at full tint.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5783() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.06F, 0, 0.28F, 0.27F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5783 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.43. A 0.25 tint gives 0.01, 0, 0.0525, 0.045.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5793() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.04F, 0, 0.21F, 0.18F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5793 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' At 0.25 total, the lightest of the 5743 to 5803 run.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5803() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.02F, 0, 0.12F, 0.11F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5803 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts a run through 5807 that sits beside the 5743 run. Because each entry has its own
    ''' colorant string, each still gets its own plate even where the fallback values are close.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5747() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Full tint totals 0.32 + 0 + 1 + 0.79 = 2.11, second only to the 567 entry in this
            ' list.
            [function].C1 = New Single() {0.32F, 0, 1, 0.79F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5747 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.27 + 0.95 + 0.55 = 1.77. A 0.5 tint gives 0.135, 0, 0.475, 0.275.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5757() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.27F, 0, 0.95F, 0.55F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5757 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 1.22 at full tint.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5767() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.15F, 0, 0.68F, 0.39F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5767 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.87. A 0.25 tint gives 0.025, 0, 0.1225, 0.07.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5777() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.1F, 0, 0.49F, 0.28F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5777 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.51.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5787() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.07F, 0, 0.31F, 0.13F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5787 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.38.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5797() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.05F, 0, 0.24F, 0.09F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5797 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.19, tied for lightest in the list. A 0.5 tint gives 0.01, 0, 0.07, 0.015.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5807() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.02F, 0, 0.14F, 0.03F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5807 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts a run through 587. Yellow holds at 1 for three entries, then falls to 0.4, while
    ''' black falls from 0.72 here to 0 at 586 and 587.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE581() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Cyan is only 0.02 while yellow is full, so the fallback is almost entirely yellow
            ' and black. A 0.5 tint gives 0.01, 0, 0.5, 0.36.
            [function].C1 = New Single() {0.02F, 0, 1, 0.72F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 581 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.13 + 1 + 0.46 = 1.59.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE582() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.13F, 0, 1, 0.46F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 582 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 1.40. A 0.5 tint gives 0.115, 0, 0.5, 0.085.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE583() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.23F, 0, 1, 0.17F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 583 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.97, the first entry in this run with yellow below 1.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE584() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.12F, 0, 0.79F, 0.06F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 584 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.79.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE585() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.11F, 0, 0.66F, 0.02F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 585 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Black is 0, so the fallback uses cyan and yellow only, totalling 0.62.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE586() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.09F, 0, 0.53F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 586 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.45. A 0.5 tint gives 0.025, 0, 0.2, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE587() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0.05F, 0, 0.4F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 587 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' From this entry to the end of the list, cyan is 0 in every entry. This one totals 0.91 +
    ''' 0.79 = 1.70.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5815() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Cyan and magenta are both 0, so the fallback mixes yellow and black only. A 0.25
            ' tint gives 0, 0, 0.2275, 0.1975.
            [function].C1 = New Single() {0, 0, 0.91F, 0.79F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5815 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.02 + 0.87 + 0.59 = 1.48.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5825() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Magenta enters at 0.02 here, and the 5835 and 5845 entries below carry 0.02 and
            ' 0.01. These small values are part of the fallback and are not rounding noise to be
            ' zeroed.
            [function].C1 = New Single() {0, 0.02F, 0.87F, 0.59F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5825 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 1.09. A 0.5 tint gives 0, 0.01, 0.335, 0.2.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5835() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0.02F, 0.67F, 0.4F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5835 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.78.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5845() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0.01F, 0.47F, 0.3F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5845 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Returns to yellow and black only, totalling 0.49.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5855() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.31F, 0.18F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5855 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.38. A 0.5 tint gives 0, 0, 0.125, 0.065.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5865() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.25F, 0.13F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5865 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.26 + 0.11 = 0.37.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE5875() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.26F, 0.11F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 5875 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts a run through 615 that is mostly yellow. Yellow alone rises over 600, 601 and 602,
    ''' and black first appears at 603.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE600() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' This fallback is yellow alone, so every tint maps to a pure yellow value. A 0.25
            ' tint gives 0.0725 yellow and nothing else.
            [function].C1 = New Single() {0, 0, 0.29F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 600 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Yellow alone again. A 0.5 tint gives 0.2 yellow.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE601() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.4F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 601 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' A 0.5 tint gives 0.25 yellow and nothing else.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE602() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.5F, 0}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 602 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Adds 0.01 black to 0.69 yellow, for a total of 0.70.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE603() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.69F, 0.01F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 603 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.91. A 0.5 tint gives 0, 0, 0.44, 0.015.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE604() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.88F, 0.03F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 604 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE605() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Full yellow plus 0.07 black dominates here, and the 0.02 magenta only shifts the
            ' fallback slightly at full tint. At 0.5 it contributes 0.01.
            [function].C1 = New Single() {0, 0.02F, 1, 0.07F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 605 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 1.16. Its 0.04 magenta ties with 613 as the largest magenta value in the list.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE606() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0.04F, 1, 0.12F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 606 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE607() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Full tint totals only 0.18 + 0.01 = 0.19, tied with the 5807 entry as the lightest
            ' in this list. A 0.5 tint gives 0.09 yellow and 0.005 black.
            [function].C1 = New Single() {0, 0, 0.18F, 0.01F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 607 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Starts a short climb through 610, with yellow at 0.32, 0.46 and 0.58 and black at 0.02, 0.04
    ''' and 0.06.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE608() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.32F, 0.02F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 608 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.50. A 0.5 tint gives 0, 0, 0.23, 0.02.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE609() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.46F, 0.04F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 609 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.64.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE610() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.58F, 0.06F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 610 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE611() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            ' Magenta appears here at 0.01 and rises to 0.02 and 0.04 in the next two entries,
            ' while yellow climbs toward 1. Changing one of these shifts the fallback for the
            ' entries around it unevenly.
            [function].C1 = New Single() {0, 0.01F, 0.92F, 0.11F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 611 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 1.22. A 0.5 tint gives 0, 0.01, 0.5, 0.1.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE612() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0.02F, 1, 0.2F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 612 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.04 + 1 + 0.3 = 1.34.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE613() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0.04F, 1, 0.3F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 613 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.24, a yellow-and-black mix far lighter than the entries just before it.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE614() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0, 0.2F, 0.04F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 614 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property
    ''' <summary>
    ''' Totals 0.34. A 0.5 tint gives 0, 0.005, 0.135, 0.03, so the magenta here stays below one
    ''' percent at any tint under 1.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE615() As PDFPantoneColor
        Get
            Dim [function] As New PDFType2Function(True)
            [function].C1 = New Single() {0, 0.01F, 0.27F, 0.06F}
            Dim p As New PDFSeparationColorSpace
            p.Colorant = "PANTONE 615 C"
            p.TintTransform = [function]
            Dim sc As New PDFPantoneColor(p)
            Return sc
        End Get
    End Property

End Class
End Namespace
