Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces.Patterns
Imports GARSALIX.Components.PDF4NET.Graphics.Text

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>
    ''' Each read builds a new separation colour space and wraps it in a new PDFPantoneColor.
    ''' Nothing is cached, so two reads give two separate objects, and changing one never affects
    ''' the other. Keep one instance where the same object must be reused or compared by reference.
    ''' Every property below follows this same recipe, and only the colorant text and the C1 values
    ''' differ.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7521() As PDFPantoneColor
        Get
            ' Building a new colour space on every call keeps callers from sharing one definition
            ' and changing it under each other.
            Dim cs As New PDFSeparationColorSpace()
            ' The colorant text is written out as the separation's ink name, and output devices
            ' match plates by that name, so keep it exactly as it is. The number in the text
            ' always matches the property name, as "PANTONE 7521 C" for PANTONE7521, with the
            ' trailing " C".
            cs.Colorant = "PANTONE 7521 C"
            ' Under the PDF Type 2 function the output at tint 1.0 equals C1 whatever the
            ' exponent, so full tint here gives 0, 0.25, 0.2, 0.1. Each value must stay within 0
            ' to 1, and the four positions must mean the same thing in every property.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.25, 0.2, 0.1}}
            ' The tint transform maps one tint value to four outputs, so the alternate space
            ' paired with this separation needs exactly four components.
            cs.TintTransform = tintTransform

            ' The constructor receives cs only after both Colorant and TintTransform are set.
            ' Every getter in this file keeps that order, and this getter holds no other reference
            ' to cs once it returns.
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Same recipe as PANTONE7521 with larger second and third values. Full tint gives 0, 0.4, 0.3,
    ''' 0.16.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7522() As PDFPantoneColor
        Get
            ' cs is a local created on this read, so this getter never reaches back into the space
            ' built by PANTONE7521 or by any earlier read of PANTONE7522.
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7522 C"
            ' The object initializer runs after the PDFType2Function constructor returns, so C1 is
            ' assigned to an already built function. A new Single array is created on every read,
            ' so no two returned colours hold the same array.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.4, 0.3, 0.16}}
            ' C1 is already filled when the function is attached, so cs never holds a transform
            ' without its output values.
            cs.TintTransform = tintTransform

            ' Only the PDFPantoneColor leaves this getter. cs and tintTransform are locals and go
            ' out of scope here.
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Compared with PANTONE7522, the second value stays at 0.4, the third rises from 0.3 to 0.35
    ''' and the fourth rises from 0.16 to 0.2. Full tint gives 0, 0.4, 0.35, 0.2.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7523() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7523 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.4, 0.35, 0.2}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.55, 0.6, 0.27. Here the third value is larger than the second, the
    ''' reverse of PANTONE7521 to PANTONE7523.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7524() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7524 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.55, 0.6, 0.27}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.45, 0.5, 0.3. The fourth value rises through this run: 0.1, 0.16, 0.2,
    ''' 0.27, 0.3, and then 0.35 in PANTONE7526.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7525() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7525 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.45, 0.5, 0.3}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' The third value is exactly 1, the top of the allowed range, so full tint gives 0, 0.65, 1,
    ''' 0.35.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7526() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            ' The text ends in 7526, like the property name. A getter copied to add a colour needs
            ' both the property name and this text changed together.
            cs.Colorant = "PANTONE 7526 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.65, 1, 0.35}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' From here to PANTONE7536 the values are small. Full tint of PANTONE7527 gives only 0, 0.02,
    ''' 0.06, 0.07.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7527() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7527 C"
            ' The first value is 0, as in every property from PANTONE7521 to PANTONE7536. The
            ' other three rise in order: 0.02, 0.06, 0.07.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.02, 0.06, 0.07}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.03, 0.1, 0.1. The third and fourth values are equal, a pattern
    ''' PANTONE7533 repeats at 0.85.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7528() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7528 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.03, 0.1, 0.1}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.04, 0.12, 0.17, and now the fourth value is larger than the third.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7529() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7529 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.04, 0.12, 0.17}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.08, 0.21, 0.32. From PANTONE7527 to PANTONE7533, each of the last three
    ''' values grows from one property to the next.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7530() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7530 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.08, 0.21, 0.32}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.1, 0.27, 0.5, which puts the fourth value at the midpoint of the 0 to 1
    ''' range.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7531() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7531 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.1, 0.27, 0.5}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.17, 0.5, 0.65, and the third value reaches 0.5.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7532() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7532 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.17, 0.5, 0.65}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.22, 0.85, 0.85, the largest values in the run that starts at
    ''' PANTONE7527. With C0 at zero and an exponent of 1, a half tint would give 0, 0.11, 0.425,
    ''' 0.425.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7533() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7533 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.22, 0.85, 0.85}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' The values drop back to 0, 0.02, 0.08, 0.1 at full tint, then rise again through
    ''' PANTONE7536.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7534() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7534 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.02, 0.08, 0.1}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.03, 0.15, 0.2. Each of the last three values is above the value in the
    ''' same position in PANTONE7534.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7535() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7535 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.03, 0.15, 0.2}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.04, 0.22, 0.32, which ends this run. PANTONE7537 moves the weight from
    ''' the second position to the first.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7536() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7536 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.04, 0.22, 0.32}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' From PANTONE7537 to PANTONE7547 the second value is zero or at most 0.04, and the first
    ''' value carries the weight instead. Keep each value in its position rather than reordering the
    ''' arrays.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7537() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7537 C"
            ' Full tint gives 0.03, 0, 0.1, 0.2. The first value is nonzero and the second is
            ' exactly zero, the reverse of the run just before it.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.03, 0, 0.1, 0.2}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.09, 0, 0.13, 0.3. The second position stays at zero from PANTONE7537 to
    ''' PANTONE7543.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7538() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7538 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.09, 0, 0.13, 0.3}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.02, 0, 0.09, 0.36. The fourth value is the largest of the four, as in
    ''' every property from PANTONE7537 to PANTONE7547.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7539() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7539 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.02, 0, 0.09, 0.36}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Only the fourth output is nonzero, so full tint gives 0, 0, 0, 0.72 and the other three stay
    ''' at zero.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7540() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7540 C"
            ' With C0 at zero, the first three outputs stay zero at every tint, because their C1
            ' entries are zero. Only the fourth output follows the tint.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0, 0, 0.72}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Small first and fourth values only. Full tint gives 0.02, 0, 0, 0.05.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7541() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7541 C"
            ' 0.05 is the smallest fourth value from PANTONE7537 to PANTONE7547. The other fourth
            ' values in that run range from 0.16 to 0.94.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.02, 0, 0, 0.05}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.1, 0, 0.03, 0.16. Within this run, the third value is nonzero only here
    ''' and in PANTONE7537 to PANTONE7539.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7542() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7542 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.1, 0, 0.03, 0.16}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.07, 0, 0, 0.3, so only the first and fourth positions are set.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7543() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7543 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.07, 0, 0, 0.3}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.1, 0.01, 0, 0.4. From here to PANTONE7547, the second value is nonzero
    ''' again and the third is zero.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7544() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7544 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.1, 0.01, 0, 0.4}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.23, 0.02, 0, 0.63. The first and fourth values grow through PANTONE7547,
    ''' while the second reaches 0.04 and stays there.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7545() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7545 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.23, 0.02, 0, 0.63}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.33, 0.04, 0, 0.72. Its fourth value equals the fourth value of
    ''' PANTONE7540.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7546() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7546 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.33, 0.04, 0, 0.72}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.35, 0.04, 0, 0.94. This is the largest fourth value in this file.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE7547() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 7547 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.35, 0.04, 0, 0.94}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' From PANTONE801 through PANTONE814 the fourth value is always 0. Full tint of this one gives
    ''' 0.9, 0.05, 0.05, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE801() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 801 C"
            ' 0.9 is the largest first value in this file. The second and third values are equal
            ' at 0.05.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.9, 0.05, 0.05, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.35, 0, 0.6, 0, with the second and fourth positions at zero.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE802() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 802 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.35, 0, 0.6, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Only the third output is set, so full tint gives 0, 0, 0.7, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE803() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 803 C"
            ' Only the third output follows the tint, since C1 is zero in the other three
            ' positions. With C0 at zero and an exponent of 1, tint 0.5 gives 0, 0, 0.35, 0.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0, 0.7, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.2, 0.35, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE804() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 804 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.2, 0.35, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.4, 0.25, 0. Unlike PANTONE804, the second value is now larger than the
    ''' third.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE805() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 805 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.4, 0.25, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Only the second output is set, at 0.5. PANTONE813 follows the same pattern with 0.7.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE806() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            ' This text and the text in PANTONE813 carry different numbers, so the two colours
            ' write distinct ink names even though both set only the second output.
            cs.Colorant = "PANTONE 806 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.5, 0, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.15, 0.75, 0, 0, and the second value carries most of the weight.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE807() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 807 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.15, 0.75, 0, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.8, 0, 0.4, 0, so the first value is twice the third.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE808() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 808 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.8, 0, 0.4, 0}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' The third value is exactly 1 here as well, and the second and fourth are zero. Full tint
    ''' gives 0.1, 0, 1, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE809() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 809 C"
            ' The entries 1 and 0 are integer literals that widen to Single exactly, so full tint
            ' reaches the range ends 1 and 0 with no rounding.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.1, 0, 1, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.1, 0.35, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE810() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 810 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.1, 0.35, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.25, 0.25, 0, with equal second and third values.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE811() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 811 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.25, 0.25, 0}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.5, 0.15, 0. Its second value matches the 0.5 of PANTONE806, and it adds
    ''' a third value.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE812() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 812 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.5, 0.15, 0}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.7, 0, 0. With C0 at zero and an exponent of 1, a 0.5 tint would give 0,
    ''' 0.35, 0, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE813() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 813 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.7, 0, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' The first two outputs carry the colour and the last two are zero. Full tint gives 0.55, 0.6,
    ''' 0, 0.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE814() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 814 C"
            ' Among PANTONE801 to PANTONE814, only this property and PANTONE807 set the first two
            ' positions and leave the third at zero.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.55, 0.6, 0, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' From PANTONE871 to PANTONE876 all four positions may be nonzero. Full tint of this one gives
    ''' 0.2, 0.25, 0.6, 0.25.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE871() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 871 C"
            ' The third value, 0.6, is the largest of the four. The third value is the largest in
            ' every property from PANTONE871 to PANTONE876.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.2, 0.25, 0.6, 0.25}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.2, 0.3, 0.7, 0.15.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE872() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 872 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.2, 0.3, 0.7, 0.15}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.3, 0.3, 0.6, 0.1, with equal first and second values.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE873() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 873 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.3, 0.3, 0.6, 0.1}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.2, 0.5, 0.3. Within PANTONE871 to PANTONE876, only this property has a
    ''' zero in the first position.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE874() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 874 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.2, 0.5, 0.3}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.3, 0.4, 0.7, 0, with the fourth position at zero.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE875() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 875 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.3, 0.4, 0.7, 0}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.3, 0.5, 0.85, 0. Compared with PANTONE875, the second and third values
    ''' rise while the first and fourth stay the same.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE876() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 876 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.3, 0.5, 0.85, 0}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' As with PANTONE7540, only the fourth value is nonzero, here 0.4.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE877() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 877 C"
            ' Full tint gives 0, 0, 0, 0.4, a little over half of the 0.72 in PANTONE7540.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0, 0, 0.4}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE8003 to PANTONE8321 use four-digit numbers. The colorant text still repeats the
    ''' property number followed by " C".
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8003() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8003 C"
            ' Full tint gives 0.3, 0.25, 0.4, 0.2, and every position is nonzero.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.3, 0.25, 0.4, 0.2}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0, 0.2, 0.3, 0.25.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8021() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8021 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0, 0.2, 0.3, 0.25}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.05, 0.35, 0.15, 0.25, with the second value the largest.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8062() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8062 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.05, 0.35, 0.15, 0.25}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.1, 0.15, 0.05, 0.2, so all four values are 0.2 or below.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8100() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8100 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.1, 0.15, 0.05, 0.2}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' The middle two outputs are zero. Full tint gives 0.25, 0, 0, 0.25.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8201() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8201 C"
            ' The first and fourth values are equal at 0.25. From PANTONE8003 to PANTONE8321, the
            ' fourth value is always either 0.2 or 0.25.
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.25, 0, 0, 0.25}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.35, 0, 0.2, 0.25.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8281() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8281 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.35, 0, 0.2, 0.25}}
            cs.TintTransform = tintTransform
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' Full tint gives 0.2, 0, 0.3, 0.25. Like PANTONE8281, the second position is zero and the
    ''' other three are set.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE8321() As PDFPantoneColor
        Get
            Dim cs As New PDFSeparationColorSpace()
            cs.Colorant = "PANTONE 8321 C"
            Dim tintTransform As New PDF4NET.Functions.PDFType2Function(True) With _
            {.C1 = New Single() {0.2, 0, 0.3, 0.25}}
            cs.TintTransform = tintTransform

            Return New PDFPantoneColor(cs)
        End Get
    End Property

End Class

End Namespace
