Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor


#Region "Shared colors"

#Region "PANTONE 7401-7500 C"
    ''' <summary>
    ''' Every property in this region follows one pattern: build a tint transform, build a
    ''' separation color space named after the swatch, then wrap it. Nothing is cached. Each read
    ''' allocates new objects, so two reads never return the same instance, and a test with Is
    ''' between them is always False. Compare swatches by colorant name and components instead.
    ''' Changes a caller makes to a returned color never reach later reads, because those are
    ''' rebuilt from the literals below.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7404() As PDFPantoneColor
        Get
            ' A PDF Type 2 function interpolates from C0 at tint 0 toward C1 at tint 1. C1
            ' therefore holds the process mix for full-strength ink. At tint 1 the result is C1
            ' exactly, whatever the exponent, since 1 raised to any power is 1.
            Dim b As New PDFType2Function(True)
            ' Four values, each in the range 0 to 1. The count must equal the component count of
            ' the alternate space the separation falls back to, or the transform and that space
            ' disagree. Worked example: at full tint this swatch yields 0, 0.09, 0.79, 0, a total
            ' coverage of 0.88.
            b.C1 = New Single() {0, 0.09, 0.79, 0}
            ' A new space is made per call. If one were shared across properties, the colorant
            ' assignment in one getter would rename every other swatch that used it.
            Dim e As New PDFSeparationColorSpace()
            ' This string becomes the separation name written to the PDF. A device with an ink of
            ' exactly this name prints on that plate; otherwise the tint transform is used.
            ' Spacing, case and the trailing C are part of the name. The digits here and in the
            ' property name are kept in step only by hand, and nothing checks that they agree.
            e.Colorant = "PANTONE 7404 C"
            ' Linking the function here makes it the fallback mapping from a single tint value to
            ' the four components of the alternate space. A PDF Separation space needs a tint
            ' transform, so this assignment has to happen before the space is wrapped and
            ' returned.
            e.TintTransform = b
            ' The space is handed straight to the constructor and not stored anywhere else here,
            ' so the returned color is its only holder.
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' Built exactly like PANTONE7404. Every getter from here to PANTONE7460 differs from it only
    ''' in the C1 literal and the colorant string, so a change to the construction steps has to be
    ''' repeated in each of them.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7405() As PDFPantoneColor
        Get
            ' A new function object per read keeps this swatch's transform apart from every other
            ' swatch's, so setting C1 on it cannot affect a neighbour.
            Dim b As New PDFType2Function(True)
            ' Full tint gives 0 + 0.1 + 0.99 + 0 = 1.09. Against PANTONE 7404 only the second and
            ' third components move, from 0.09 and 0.79.
            b.C1 = New Single() {0, 0.1, 0.99, 0}
            Dim e As New PDFSeparationColorSpace()
            ' The property name and this string are typed separately. A slip in the digits here
            ' would write a different separation name into the PDF, while PANTONE7405 still
            ' compiles and returns normally.
            e.Colorant = "PANTONE 7405 C"
            e.TintTransform = b
            ' The space handed over already carries both its colorant and its tint transform, and
            ' nothing in this getter touches it after the constructor runs.
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' With its third component at the ceiling, this swatch's full tint totals 0 + 0.18 + 1 + 0 =
    ''' 1.18.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7406() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The third component sits at 1, the top of the allowed range; it cannot be raised
            ' further.
            b.C1 = New Single() {0, 0.18, 1, 0}
            Dim e As New PDFSeparationColorSpace()
            ' As in every getter here, the four-digit number matches the one in the property name
            ' and is followed by a single space and C.
            e.Colorant = "PANTONE 7406 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' This swatch also totals 1.18, as 0.22 + 0.85 + 0.11, equal to PANTONE 7406 though built from
    ''' a different mix, so equal coverage is no test that two swatches are the same.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7407() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The fourth component turns nonzero for the first time in the region here, at 0.11.
            b.C1 = New Single() {0, 0.22, 0.85, 0.11}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7407 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' Full tint totals 0 + 0.25 + 0.95 + 0 = 1.2.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7408() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' This differs from PANTONE 7409 only in the second component, 0.25 against 0.3. Each
            ' getter holds its own literal, so editing one leaves the other as it is.
            b.C1 = New Single() {0, 0.25, 0.95, 0}
            Dim e As New PDFSeparationColorSpace()
            ' Adding a swatch by copying one of these blocks means changing three places: the
            ' property name, the C1 literal and this string. The compiler flags only a duplicated
            ' property name.
            e.Colorant = "PANTONE 7408 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' Coverage here is 0.3 + 0.95 = 1.25, exactly 0.05 above PANTONE 7408.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7409() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Worked example, assuming the function carries an all-zero C0 and an exponent of 1: a
            ' tint of 0.5 gives 0, 0.15, 0.475, 0, half of each value set here.
            b.C1 = New Single() {0, 0.3, 0.95, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7409 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' Full tint totals 0.3 + 0.55 = 0.85.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7410() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Same second component as PANTONE 7409, 0.3, with the third cut from 0.95 to 0.55.
            b.C1 = New Single() {0, 0.3, 0.55, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7410 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7411() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint gives 0.35 + 0.69 = 1.04.
            b.C1 = New Single() {0, 0.35, 0.69, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7411 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' The third component is at the ceiling again, as in PANTONE 7406, for a total of 0.42 + 1 +
    ''' 0.07 = 1.49.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7412() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            b.C1 = New Single() {0, 0.42, 1, 0.07}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7412 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7413() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Coverage is 0.53 + 1 + 0.04 = 1.57.
            b.C1 = New Single() {0, 0.53, 1, 0.04}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7413 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7414() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' This also totals 1.57, as 0.46 + 1 + 0.11, the same as PANTONE 7413 but reached with
            ' a lower second component and a higher fourth.
            b.C1 = New Single() {0, 0.46, 1, 0.11}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7414 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7415() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The third component drops from 1 in the three swatches before to 0.15 here, for a
            ' total of 0.18 + 0.15 = 0.33.
            b.C1 = New Single() {0, 0.18, 0.15, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7415 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7416() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The second and third components are equal, 0.6 each, for a total of 1.2.
            b.C1 = New Single() {0, 0.6, 0.6, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7416 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7417() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Again the second and third are equal, now 0.75 each, which raises the total to 1.5.
            b.C1 = New Single() {0, 0.75, 0.75, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7417 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7418() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.7 + 0.6 + 0.05 = 1.35.
            b.C1 = New Single() {0, 0.7, 0.6, 0.05}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7418 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7419() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.6 + 0.45 + 0.18 = 1.23.
            b.C1 = New Single() {0, 0.6, 0.45, 0.18}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7419 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7420() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.8 + 0.42 + 0.2 = 1.42.
            b.C1 = New Single() {0, 0.8, 0.42, 0.2}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7420 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' Next to PANTONE 7420, the second component climbs to its ceiling and the third falls from
    ''' 0.42 to 0.3.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7421() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The second component is at its ceiling and the fourth is at 0.61, giving a full-tint
            ' coverage of 1 + 0.3 + 0.61 = 1.91.
            b.C1 = New Single() {0, 1, 0.3, 0.61}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7421 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7422() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.09 + 0.05 = 0.14. That is the same total as PANTONE 7457,
            ' although the two put it in different components.
            b.C1 = New Single() {0, 0.09, 0.05, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7422 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7423() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.55 + 0.23 = 0.78.
            b.C1 = New Single() {0, 0.55, 0.23, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7423 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7424() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.75 + 0.3 = 1.05.
            b.C1 = New Single() {0, 0.75, 0.3, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7424 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7425() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.9 + 0.3 + 0.07 = 1.27, and the third component repeats PANTONE
            ' 7424's 0.3.
            b.C1 = New Single() {0, 0.9, 0.3, 0.07}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7425 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7426() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The second component is at its ceiling, as in PANTONE 7421 and 7427, for a total of
            ' 1 + 0.45 + 0.18 = 1.63.
            b.C1 = New Single() {0, 1, 0.45, 0.18}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7426 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7427() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Coverage is 1 + 0.65 + 0.28 = 1.93, the second heaviest in this region after PANTONE
            ' 7449.
            b.C1 = New Single() {0, 1, 0.65, 0.28}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7427 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7428() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.8 + 0.45 + 0.55 = 1.8. The third component repeats PANTONE 7426's
            ' 0.45.
            b.C1 = New Single() {0, 0.8, 0.45, 0.55}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7428 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7429() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.18 + 0.03 = 0.21.
            b.C1 = New Single() {0, 0.18, 0.03, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7429 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7430() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' This is the first entry in the region with a nonzero first component. It and the
            ' entries that follow up to PANTONE 7456 leave the third component at 0.
            b.C1 = New Single() {0.02, 0.31, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7430 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7431() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0 + 0.38 + 0.02 + 0.05 = 0.45.
            b.C1 = New Single() {0, 0.38, 0.02, 0.05}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7431 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7432() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.55 + 0.03 + 0.1 = 0.68.
            b.C1 = New Single() {0, 0.55, 0.03, 0.1}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7432 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7433() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The second component is 0.75 and the third and fourth are both 0.15, for 1.05 in
            ' total.
            b.C1 = New Single() {0, 0.75, 0.15, 0.15}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7433 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7434() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Against PANTONE 7433, the second and fourth components each rise by 0.05 and the
            ' third stays at 0.15, giving 1.15.
            b.C1 = New Single() {0, 0.8, 0.15, 0.2}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7434 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7435() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The second component is at its ceiling with a small third, for a total of 1 + 0.1 +
            ' 0.35 = 1.45.
            b.C1 = New Single() {0, 1, 0.1, 0.35}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7435 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7436() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' This is the lightest mix in the region, 0.03 + 0.08 = 0.11 in total, matched only by
            ' PANTONE 7443.
            b.C1 = New Single() {0.03, 0.08, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7436 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7437() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.06 + 0.2 = 0.26. From here through PANTONE 7442 the first
            ' component rises at every step and the second never falls.
            b.C1 = New Single() {0.06, 0.2, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7437 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7438() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.15 + 0.35 = 0.5.
            b.C1 = New Single() {0.15, 0.35, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7438 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7439() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Only the first component differs from PANTONE 7438, 0.2 against 0.15, so the total
            ' is 0.55.
            b.C1 = New Single() {0.2, 0.35, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7439 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7440() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.3 + 0.4 = 0.7.
            b.C1 = New Single() {0.3, 0.4, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7440 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7441() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.36 + 0.5 = 0.86.
            b.C1 = New Single() {0.36, 0.5, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7441 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7442() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.5 + 0.7 = 1.2, the end of the rising run that began at PANTONE
            ' 7437.
            b.C1 = New Single() {0.5, 0.7, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7442 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7443() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' The total is 0.06 + 0.05 = 0.11, equal to PANTONE 7436 for the lightest mix here.
            b.C1 = New Single() {0.06, 0.05, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7443 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7444() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.2 + 0.17 = 0.37.
            b.C1 = New Single() {0.2, 0.17, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7444 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7445() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.3 + 0.2 + 0.03 = 0.53.
            b.C1 = New Single() {0.3, 0.2, 0, 0.03}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7445 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7446() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.43 + 0.38 = 0.81.
            b.C1 = New Single() {0.43, 0.38, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7446 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7447() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.6 + 0.58 + 0.19 = 1.37.
            b.C1 = New Single() {0.6, 0.58, 0, 0.19}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7447 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7448() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.32 + 0.42 + 0.55 = 1.29, with the fourth component larger than
            ' either of the other two that are nonzero.
            b.C1 = New Single() {0.32, 0.42, 0, 0.55}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7448 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7449() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' This is the only entry in the region with all four components above zero. Full tint
            ' totals 0.72 + 1 + 0.77 + 0.4 = 2.89, the heaviest mix here.
            b.C1 = New Single() {0.72, 1, 0.77, 0.4}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7449 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7450() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.2 + 0.1 = 0.3.
            b.C1 = New Single() {0.2, 0.1, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7450 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7451() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.4 + 0.21 = 0.61.
            b.C1 = New Single() {0.4, 0.21, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7451 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7452() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.5 + 0.32 = 0.82.
            b.C1 = New Single() {0.5, 0.32, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7452 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7453() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' This differs from PANTONE 7452 only in the second component, 0.26 against 0.32, for
            ' a total of 0.76.
            b.C1 = New Single() {0.5, 0.26, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7453 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7454() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' It keeps the first component of 0.5 shared with PANTONE 7452 and 7453 and adds 0.1
            ' in the fourth, for a total of 0.84.
            b.C1 = New Single() {0.5, 0.24, 0, 0.1}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7454 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7455() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.8 + 0.53 = 1.33.
            b.C1 = New Single() {0.8, 0.53, 0, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7455 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7456() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.55 + 0.35 + 0.07 = 0.97.
            b.C1 = New Single() {0.55, 0.35, 0, 0.07}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7456 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    ''' <summary>
    ''' This and the three getters after it are the only ones in the region whose second component
    ''' is 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7457() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.12 + 0.02 = 0.14.
            b.C1 = New Single() {0.12, 0, 0.02, 0}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7457 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7458() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.4 + 0.05 + 0.06 = 0.51.
            b.C1 = New Single() {0.4, 0, 0.05, 0.06}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7458 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7459() As PDFPantoneColor
        Get
            Dim b As New PDFType2Function(True)
            ' Full tint totals 0.57 + 0.06 + 0.13 = 0.76, equal to PANTONE 7453's total.
            b.C1 = New Single() {0.57, 0, 0.06, 0.13}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7459 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
    Public Shared ReadOnly Property PANTONE7460() As PDFPantoneColor
        Get
            ' Every getter in the region passes the same True to this constructor, so changing
            ' that argument for the whole set means editing each getter in turn.
            Dim b As New PDFType2Function(True)
            ' The first component reaches its ceiling of 1 here, the only entry in this region
            ' where it does. The total at full tint is 1.05.
            b.C1 = New Single() {1, 0, 0, 0.05}
            Dim e As New PDFSeparationColorSpace()
            e.Colorant = "PANTONE 7460 C"
            e.TintTransform = b
            Return New PDFPantoneColor(e)
        End Get
    End Property
#End Region


#End Region

End Class

End Namespace
