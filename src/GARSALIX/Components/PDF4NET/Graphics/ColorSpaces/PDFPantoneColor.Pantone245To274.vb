Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    Partial Public Class PDFPantoneColor
        Inherits PDFSeparationColor

#Region "Properties"
        ''' <summary>
        ''' Each read of these shared properties builds a new tint function, a new separation colour
        ''' space and a new colour, so two reads never return the same object and a change made to
        ''' one returned colour does not reach the next caller. A property's name is its colorant
        ''' string with the spaces and the trailing " C" removed. Renaming a property does not
        ''' change the PDF; editing the Colorant string or the C1 values does.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE245() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' C1 is the tint transform's output at full tint (input 1.0), so at 100% this
                ' colour falls back to 0.14, 0.53, 0, 0. The array length must equal the number of
                ' components in the separation's alternate space. Four entries fit a four-ink
                ' space and would not fit an RGB or gray one. Each entry must stay within 0 to 1.
                tintTransform.C1 = New Single() {0.14F, 0.53F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 245 C"
                Dim cs As New PDFSeparationColorSpace()
                ' An output device matches this name against the inks it has. When a plate with
                ' exactly this name exists, the tint goes to that plate and C1 is not used.
                ' Otherwise the tint transform's output is printed. Spelling, spacing and case
                ' must match the ink name used at the press.
                cs.Colorant = "PANTONE 245 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE246() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' At full tint: 0.29, 0.9, 0, 0, for a total coverage of 1.19 (119%). The second
                ' entry is three times the first or more, as for 245 (0.14 to 0.53).
                tintTransform.C1 = New Single() {0.29F, 0.9F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 246 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 246 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE247() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.36, 1.0, 0, 0. The second entry is already at the 1.0 ceiling, so
                ' any darker colour in this run has to raise the first or fourth entry instead. If
                ' the function keeps C0 at zero and an exponent of 1, a 40% tint gives 0.4 × 0.36
                ' = 0.144 and 0.4 × 1.0 = 0.4 for the first two entries.
                tintTransform.C1 = New Single() {0.36F, 1.0F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 247 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 247 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE248() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' This is the first colour in the block with a non-zero fourth entry (0.02).
                ' Full-tint total: 0.4 + 1.0 + 0 + 0.02 = 1.42.
                tintTransform.C1 = New Single() {0.4F, 1.0F, 0.0F, 0.02F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 248 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 248 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE249() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The same first two entries as 248, with only the fourth raised from 0.02 to
                ' 0.28. In this block the fourth entry is what separates otherwise matching
                ' colours. Total: 1.68.
                tintTransform.C1 = New Single() {0.4F, 1.0F, 0.0F, 0.28F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 249 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 249 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE250() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The third entry is 0 in every colour of this block, so only the first, second
                ' and fourth entries decide the fallback. This is the lightest colour of the
                ' 245–262 run, with a total of 0.23.
                tintTransform.C1 = New Single() {0.05F, 0.18F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 250 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 250 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE251() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.13, 0.39, 0, 0, total 0.52. That is roughly double 250 and still
                ' lighter than 252.
                tintTransform.C1 = New Single() {0.13F, 0.39F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 251 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 251 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE252() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.24, 0.56, 0, 0, total 0.80.
                tintTransform.C1 = New Single() {0.24F, 0.56F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 252 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 252 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE253() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.43, 0.95, 0, 0, total 1.38. The second entry is just short of the
                ' ceiling, unlike 254 next to it.
                tintTransform.C1 = New Single() {0.43F, 0.95F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 253 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 253 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE254() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.5, 1.0, 0, 0, total 1.5.
                tintTransform.C1 = New Single() {0.5F, 1.0F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 254 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 254 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE255() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Like 254 but with 0.25 in the fourth entry and 0.51 in the first. Total: 1.76.
                tintTransform.C1 = New Single() {0.51F, 1.0F, 0.0F, 0.25F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 255 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 255 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE256() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.07, 0.2, 0, 0, total 0.27. This is the light end of the 256–262
                ' run.
                tintTransform.C1 = New Single() {0.07F, 0.2F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 256 C"
                Dim cs As New PDFSeparationColorSpace()
                ' "PANTONE 256 C" differs from "PANTONE 2562 C" and "PANTONE 2567 C" by one digit.
                ' Colours that share a colorant name are treated as one ink, so a mistyped name
                ' would put two colours on the same plate, and their fallbacks would disagree.
                cs.Colorant = "PANTONE 256 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE257() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.14, 0.34, 0, 0, total 0.48.
                tintTransform.C1 = New Single() {0.14F, 0.34F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 257 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 257 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE258() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.43, 0.76, 0, 0, total 1.19.
                tintTransform.C1 = New Single() {0.43F, 0.76F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 258 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 258 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE259() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.55, 1.0, 0, 0.15, total 1.70.
                tintTransform.C1 = New Single() {0.55F, 1.0F, 0.0F, 0.15F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 259 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 259 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE260() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.52, 1.0, 0, 0.26, total 1.78. The first entry is lower than for
                ' 259; the extra darkness comes from the fourth entry.
                tintTransform.C1 = New Single() {0.52F, 1.0F, 0.0F, 0.26F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 260 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 260 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE261() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.48, 1.0, 0, 0.4, total 1.88.
                tintTransform.C1 = New Single() {0.48F, 1.0F, 0.0F, 0.4F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 261 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 261 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE262() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' At 0.55, this fourth entry is the largest in the block. Total: 0.45 + 1.0 + 0 +
                ' 0.55 = 2.00.
                tintTransform.C1 = New Single() {0.45F, 1.0F, 0.0F, 0.55F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 262 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 262 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2562() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' This starts the 2562–2622 run. Full tint: 0.19, 0.35, 0, 0, total 0.54.
                tintTransform.C1 = New Single() {0.19F, 0.35F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2562 C"
                Dim cs As New PDFSeparationColorSpace()
                ' The colorant carries the full four-digit number. It must not be shortened to
                ' match another property, or the two colours would share one plate.
                cs.Colorant = "PANTONE 2562 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2572() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.3, 0.47, 0, 0, total 0.77.
                tintTransform.C1 = New Single() {0.3F, 0.47F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2572 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2572 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2582() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.46, 0.72, 0, 0, total 1.18.
                tintTransform.C1 = New Single() {0.46F, 0.72F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2582 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2582 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2592() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.6, 0.9, 0, 0, total 1.50.
                tintTransform.C1 = New Single() {0.6F, 0.9F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2592 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2592 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2602() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.63, 1.0, 0, 0.03, total 1.66.
                tintTransform.C1 = New Single() {0.63F, 1.0F, 0.0F, 0.03F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2602 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2602 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2612() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.64, 1.0, 0, 0.14, total 1.78.
                tintTransform.C1 = New Single() {0.64F, 1.0F, 0.0F, 0.14F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2612 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2612 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2622() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The second entry is 0.98, not 1.0, unlike its neighbours. Total: 0.57 + 0.98 + 0
                ' + 0.46 = 2.01.
                tintTransform.C1 = New Single() {0.57F, 0.98F, 0.0F, 0.46F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2622 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2622 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2563() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' This starts the 2563–2623 run. Full tint: 0.22, 0.33, 0, 0, total 0.55. The
                ' first and second entries are closer together than in the 2562 run.
                tintTransform.C1 = New Single() {0.22F, 0.33F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2563 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2563 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2573() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The first entry equals 2572's (0.3), and the second is 0.43 against 0.47. The
                ' two are close, so a value copied into the wrong property is easy to miss.
                tintTransform.C1 = New Single() {0.3F, 0.43F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2573 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2573 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2583() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.46, 0.63, 0, 0, total 1.09. The first entry matches 2582's.
                tintTransform.C1 = New Single() {0.46F, 0.63F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2583 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2583 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2593() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.61, 0.89, 0, 0, total 1.50.
                tintTransform.C1 = New Single() {0.61F, 0.89F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2593 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2593 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2603() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.69, 1.0, 0, 0.02, total 1.71.
                tintTransform.C1 = New Single() {0.69F, 1.0F, 0.0F, 0.02F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2603 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2603 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2613() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.63, 1.0, 0, 0.15, total 1.78. The first entry is lower than for
                ' 2603; the fourth makes up the difference.
                tintTransform.C1 = New Single() {0.63F, 1.0F, 0.0F, 0.15F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2613 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2613 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2623() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.59, 1.0, 0, 0.32, total 1.91.
                tintTransform.C1 = New Single() {0.59F, 1.0F, 0.0F, 0.32F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2623 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2623 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2567() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' This starts the 2567–2627 run. Full tint: 0.29, 0.36, 0, 0, total 0.65. The
                ' first and second entries are nearer each other than in the earlier runs.
                tintTransform.C1 = New Single() {0.29F, 0.36F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2567 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2567 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2577() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.4, 0.45, 0, 0, total 0.85.
                tintTransform.C1 = New Single() {0.4F, 0.45F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2577 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2577 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2587() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.59, 0.66, 0, 0, total 1.25.
                tintTransform.C1 = New Single() {0.59F, 0.66F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2587 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2587 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2597() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The first entry (0.85) is well above its counterparts in the 2562 and 2563 runs
                ' (0.6 and 0.61). Total: 1.85.
                tintTransform.C1 = New Single() {0.85F, 1.0F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2597 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2597 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2607() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.81, 1.0, 0, 0.07, total 1.88.
                tintTransform.C1 = New Single() {0.81F, 1.0F, 0.0F, 0.07F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2607 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2607 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2617() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.79, 1.0, 0, 0.15, total 1.94.
                tintTransform.C1 = New Single() {0.79F, 1.0F, 0.0F, 0.15F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2617 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2617 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2627() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.77, 1.0, 0, 0.31, total 2.08.
                tintTransform.C1 = New Single() {0.77F, 1.0F, 0.0F, 0.31F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2627 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2627 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE263() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' This starts the 263–269 run. Full tint: 0.1, 0.14, 0, 0, total 0.24.
                tintTransform.C1 = New Single() {0.1F, 0.14F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 263 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 263 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE264() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The first and second entries are nearly equal here (0.26 and 0.28). Total: 0.54.
                tintTransform.C1 = New Single() {0.26F, 0.28F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 264 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 264 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE265() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.54, 0.56, 0, 0, total 1.10.
                tintTransform.C1 = New Single() {0.54F, 0.56F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 265 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 265 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE266() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.79, 0.9, 0, 0, total 1.69.
                tintTransform.C1 = New Single() {0.79F, 0.9F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 266 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 266 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE267() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.89, 1.0, 0, 0, total 1.89.
                tintTransform.C1 = New Single() {0.89F, 1.0F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 267 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 267 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE268() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.82, 1.0, 0, 0.12, total 1.94.
                tintTransform.C1 = New Single() {0.82F, 1.0F, 0.0F, 0.12F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 268 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 268 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE269() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.78, 1.0, 0, 0.33, total 2.11.
                tintTransform.C1 = New Single() {0.78F, 1.0F, 0.0F, 0.33F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 269 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 269 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2635() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' From here on, the first entry is usually larger than the second (0.28 against
                ' 0.27), the reverse of the colours above. This is a different mix, not an error
                ' to bring in line with the others. Total: 0.55.
                tintTransform.C1 = New Single() {0.28F, 0.27F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2635 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2635 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2645() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.4, 0.36, 0, 0, total 0.76.
                tintTransform.C1 = New Single() {0.4F, 0.36F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2645 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2645 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2655() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.54, 0.49, 0, 0, total 1.03.
                tintTransform.C1 = New Single() {0.54F, 0.49F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2655 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2655 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2665() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.62, 0.6, 0, 0, total 1.22.
                tintTransform.C1 = New Single() {0.62F, 0.6F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2665 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2665 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2685() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.96, 1.0, 0, 0.1, total 2.06.
                tintTransform.C1 = New Single() {0.96F, 1.0F, 0.0F, 0.1F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2685 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2685 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE2695() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.91, 1.0, 0, 0.49. The total of 2.40 is the highest of any colour in
                ' this block.
                tintTransform.C1 = New Single() {0.91F, 1.0F, 0.0F, 0.49F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 2695 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 2695 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE270() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' This starts the 270–274 run. Full tint: 0.31, 0.27, 0, 0, total 0.58.
                tintTransform.C1 = New Single() {0.31F, 0.27F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 270 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 270 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE271() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.43, 0.37, 0, 0, total 0.80.
                tintTransform.C1 = New Single() {0.43F, 0.37F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 271 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 271 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE272() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' Full tint: 0.58, 0.48, 0, 0, total 1.06.
                tintTransform.C1 = New Single() {0.58F, 0.48F, 0.0F, 0.0F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 272 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 272 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE273() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The first entry reaches the 1.0 ceiling here, so 274 can only go darker through
                ' the second and fourth entries. Total: 2.04.
                tintTransform.C1 = New Single() {1.0F, 0.96F, 0.0F, 0.08F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 273 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 273 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE274() As PDFPantoneColor
            Get
                ' Create new tint tranform function
                Dim tintTransform As New PDFType2Function(True)
                ' The first two entries are both at 1.0, so the fourth entry (0.28) is the only
                ' one left to deepen this colour. Total: 2.28.
                tintTransform.C1 = New Single() {1.0F, 1.0F, 0.0F, 0.28F}
                ' alternate colors. 0 means no ink at all. 1 means maximum ink. The higher the darker.

                ' Create separation colorspace with custom name  "PANTONE 274 C"
                Dim cs As New PDFSeparationColorSpace()
                cs.Colorant = "PANTONE 274 C"

                ' Use tint transform function now
                cs.TintTransform = tintTransform

                ' Return new color object
                Return New PDFPantoneColor(cs)
            End Get
        End Property
#End Region

    End Class
End Namespace
