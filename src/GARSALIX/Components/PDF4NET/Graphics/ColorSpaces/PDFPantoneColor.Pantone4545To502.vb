Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces

    Partial Public Class PDFPantoneColor
        Inherits PDFSeparationColor

#Region "Shared Fields"
        ''' <summary>
        ''' Every getter in this region builds a new function, a new separation space and a new
        ''' colour on each read. Two reads of the same property therefore never return the same
        ''' instance, and a change made to one returned colour does not reach later reads. A caller
        ''' that draws many times with one colour keeps the returned value instead of reading the
        ''' property again.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE4545() As PDFPantoneColor
            Get
                ' Every entry in this catalogue passes True here. A new entry keeps the same
                ' argument so it is built like the others.
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' C1 holds four values, one per process-colour component, each within 0 to 1.
                ' Under the PDF Type 2 function rule, a tint of 1.0 yields C1 exactly, so
                ' full-strength 4545 previews as 0, 0.03, 0.19, 0.06. A wrong count or order here
                ' changes only the preview, not the named ink that is printed.
                func.C1 = New Single() {0.0F, 0.03F, 0.19F, 0.06F}
                ' spec is a local created on every read, so each returned colour gets its own
                ' separation space and no field of the class keeps a reference to it between
                ' reads.
                Dim spec As New PDFSeparationColorSpace()
                ' The colorant string is the ink name written into the PDF. An output device
                ' matches it exactly against its own inks, including the space and the trailing "
                ' C". Changing the text sends this colour to a different or new separation.
                ' Nothing ties it to the property name, so the two are kept in step by hand.
                spec.Colorant = "PANTONE 4545 C"
                ' The tint transform is what a device without this named ink uses to turn a tint
                ' into process values, for screen preview and composite output. It does not alter
                ' what is printed on a device that has the ink.
                spec.TintTransform = func
                ' The name and the tint transform are both set before the space is passed to the
                ' constructor, so the colour is built from a space that is already complete.
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        ''' <summary>
        ''' Adding a colour by copying a block means changing three things together: the property
        ''' name, the C1 values and the colorant text. A missed edit yields two properties that
        ''' produce the same ink under different names, or one name with another colour's preview.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE455() As PDFPantoneColor
            Get
                ' This block repeats the 4545 steps in the same order: function, C1, space,
                ' colorant, tint transform, constructor. There is no shared helper, so a change to
                ' how a colour is assembled has to be made in every getter.
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At full tint 455 gives 0, 0.17, 1, 0.65. If C0 is all zeros and the exponent is
                ' 1, a 50 percent tint gives 0, 0.085, 0.5, 0.325: each value is scaled by the
                ' tint.
                func.C1 = New Single() {0.0F, 0.17F, 1.0F, 0.65F}
                Dim spec As New PDFSeparationColorSpace()
                ' The text has the same shape as every entry here: "PANTONE", a space, the number
                ' exactly as it appears in the property name, a space and "C".
                spec.Colorant = "PANTONE 455 C"
                spec.TintTransform = func
                ' The getter keeps no reference after this line, so the returned colour, its space
                ' and its function can be reached only through what the caller holds.
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE456() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 456 and 457 share the first three values 0, 0.15 and 1 and differ only in the
                ' last, 0.43 against 0.28, so in preview they differ only in black. If C0 is zero
                ' and the exponent is 1, a half tint of 456 gives 0, 0.075, 0.5, 0.215.
                func.C1 = New Single() {0.0F, 0.15F, 1.0F, 0.43F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 456 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE457() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 457 totals 1.43 at full tint. If C0 is zero and the exponent is 1, a 40 percent
                ' tint gives 0, 0.06, 0.4, 0.112.
                func.C1 = New Single() {0.0F, 0.15F, 1.0F, 0.28F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 457 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE458() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 458 is one of the entries whose first component is nonzero and whose last is
                ' zero. At full tint its preview uses no black.
                func.C1 = New Single() {0.1F, 0.1F, 0.73F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 458 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE459() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 459 totals 0.68 at full tint. If C0 is zero and the exponent is 1, a 25 percent
                ' tint gives 0.015, 0.0175, 0.1375, 0.
                func.C1 = New Single() {0.06F, 0.07F, 0.55F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 459 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE460() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' Across 458 to 461 the third value falls from 0.73 to 0.55, 0.44 and 0.35 while
                ' the last stays zero, so the run previews lighter step by step without adding
                ' black.
                func.C1 = New Single() {0.04F, 0.05F, 0.44F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 460 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE461() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 461 totals 0.41 at full tint, the lightest of the 458 to 461 run, and its first
                ' two values are equal at 0.03.
                func.C1 = New Single() {0.03F, 0.03F, 0.35F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 461 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE462() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At full tint the four values of 462 add up to 2.53, meaning 253 percent total
                ' coverage when the colour is previewed in process inks.
                func.C1 = New Single() {0.5F, 0.58F, 1.0F, 0.45F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 462 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE463() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 463 shares the full third value with 462 and has a similar black, but its first
                ' value is lower, 0.3 against 0.5. It totals 2.23 at full tint.
                func.C1 = New Single() {0.3F, 0.56F, 1.0F, 0.37F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 463 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE464() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 464 totals 1.94. If C0 is zero and the exponent is 1, a 60 percent tint gives
                ' 0.06, 0.294, 0.6, 0.21.
                func.C1 = New Single() {0.1F, 0.49F, 1.0F, 0.35F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 464 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE465() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' From 465 to 468 each of the first three values falls from entry to entry while
                ' the last stays zero. 465 totals 1.10 at full tint.
                func.C1 = New Single() {0.2F, 0.32F, 0.58F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 465 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE466() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 466 totals 0.77. If C0 is zero and the exponent is 1, halving the tint gives
                ' 0.06, 0.11, 0.215, 0.
                func.C1 = New Single() {0.12F, 0.22F, 0.43F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 466 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE467() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' The braces build a new Single array on every read, so no two functions share one
                ' C1 array. 467 totals 0.58 at full tint.
                func.C1 = New Single() {0.09F, 0.15F, 0.34F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 467 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE468() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 468 totals 0.38, the lightest of its run. If C0 is zero and the exponent is
                ' above zero, a tint of 0 gives all zeros whatever C1 holds, so any entry previews
                ' as blank paper at zero tint.
                func.C1 = New Single() {0.06F, 0.09F, 0.23F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 468 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        ''' <summary>
        ''' The four-digit entries 4625 to 4685 come after 468 instead of in numeric order. Each
        ''' property stands alone, so the order in the source changes neither behaviour nor the
        ''' names written to the PDF.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE4625() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4625 has a zero first component. If C0 is zero, that component stays zero at
                ' every tint, because scaling zero leaves zero.
                func.C1 = New Single() {0.0F, 0.6F, 1.0F, 0.79F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4625 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4635() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At 4635 the black value drops from 4625's 0.79 to 0.44, while the third value
                ' stays near full at 0.96.
                func.C1 = New Single() {0.0F, 0.48F, 0.96F, 0.44F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4635 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4645() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4645 totals 1.33. From 4625 to 4685 the first value stays zero while the other
                ' three fall at every step, so the run gets lighter with no change in the first
                ' component.
                func.C1 = New Single() {0.0F, 0.37F, 0.68F, 0.28F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4645 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4655() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 30 percent tint of 4655 gives 0, 0.078,
                ' 0.135, 0.054.
                func.C1 = New Single() {0.0F, 0.26F, 0.45F, 0.18F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4655 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4665() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                func.C1 = New Single() {0.0F, 0.18F, 0.32F, 0.1F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4665 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4675() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4675 has the same 0.06 black as 4545 but different middle values, so the two
                ' names differ in preview as well as in ink.
                func.C1 = New Single() {0.0F, 0.11F, 0.21F, 0.06F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4675 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4685() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4685 totals 0.25, the lightest of its run. The values are Single literals, so
                ' 0.07F and 0.14F are stored as the nearest single-precision numbers and not as
                ' exact decimals.
                func.C1 = New Single() {0.0F, 0.07F, 0.14F, 0.04F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4685 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE469() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 469 totals 2.14 at full tint. Like 4625 and 470, it has a zero first value and a
                ' full third value.
                func.C1 = New Single() {0.0F, 0.52F, 1.0F, 0.62F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 469 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE470() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At full tint 470 gives 0, 0.58, 1, 0.33. If C0 is zero and the exponent is 1, a
                ' 20 percent tint gives 0, 0.116, 0.2, 0.066.
                func.C1 = New Single() {0.0F, 0.58F, 1.0F, 0.33F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 470 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE471() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 471 keeps the full third value of 470 but has less black, 0.18 against 0.33, and
                ' totals 1.77.
                func.C1 = New Single() {0.0F, 0.59F, 1.0F, 0.18F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 471 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE472() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 472 to 475 have zeros in the first and last places. If C0 is zero, only the
                ' middle two components ever carry ink in their preview. 472 totals 0.86.
                func.C1 = New Single() {0.0F, 0.34F, 0.52F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 472 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE473() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' Under the PDF rule for Type 2 functions, C0 and C1 hold the same number of
                ' values, so a C0 with values set must also have four entries to match this array.
                ' 473 totals 0.59.
                func.C1 = New Single() {0.0F, 0.23F, 0.36F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 473 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE474() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 70 percent tint of 474 gives 0, 0.105,
                ' 0.182, 0.
                func.C1 = New Single() {0.0F, 0.15F, 0.26F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 474 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE475() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 475 totals 0.31 at full tint. If C0 is zero and the exponent is 1, a 50 percent
                ' tint gives 0, 0.055, 0.1, 0.
                func.C1 = New Single() {0.0F, 0.11F, 0.2F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 475 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4695() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At full tint the values of 4695 add up to 2.58, second only to 476 in this
                ' catalogue.
                func.C1 = New Single() {0.0F, 0.81F, 1.0F, 0.77F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4695 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4705() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4705 totals 1.82. From 4705 to 4755 the second and third values stay close to
                ' each other, starting at 0.62 and 0.71 here and ending at 0.1 and 0.12 in 4755.
                func.C1 = New Single() {0.0F, 0.62F, 0.71F, 0.49F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4705 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4715() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 40 percent tint of 4715 gives 0, 0.168,
                ' 0.18, 0.136.
                func.C1 = New Single() {0.0F, 0.42F, 0.45F, 0.34F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4715 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4725() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4725 totals 0.92. As in 4715, its second and third values differ by 0.03, which
                ' keeps those two components nearly even in preview.
                func.C1 = New Single() {0.0F, 0.32F, 0.35F, 0.25F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4725 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4735() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4735 totals 0.60, the same full-tint total as 4665, with the values spread
                ' differently: 0.22, 0.23, 0.15 against 0.18, 0.32, 0.1.
                func.C1 = New Single() {0.0F, 0.22F, 0.23F, 0.15F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4735 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4745() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 50 percent tint of 4745 gives 0, 0.085,
                ' 0.09, 0.05.
                func.C1 = New Single() {0.0F, 0.17F, 0.18F, 0.1F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4745 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE4755() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 4755 totals 0.28 and ends the four-digit run that follows 475. The next entry,
                ' 476, starts a run with a nonzero first value.
                func.C1 = New Single() {0.0F, 0.1F, 0.12F, 0.06F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 4755 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE476() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At full tint the values of 476 add up to 2.82, the largest total of any entry in
                ' this catalogue.
                func.C1 = New Single() {0.57F, 0.8F, 1.0F, 0.45F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 476 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE477() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 477 totals 2.70 at full tint. If C0 is zero and the exponent is 1, a 50 percent
                ' tint gives 0.25, 0.425, 0.5, 0.175.
                func.C1 = New Single() {0.5F, 0.85F, 1.0F, 0.35F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 477 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE478() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' Within 476 to 478, 478 has the largest second value, 0.86, and the least black,
                ' 0.3. It totals 2.56.
                func.C1 = New Single() {0.4F, 0.86F, 1.0F, 0.3F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 478 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE479() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 479 has a zero last component. If C0 is zero, its preview uses no black at any
                ' tint.
                func.C1 = New Single() {0.3F, 0.48F, 0.57F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 479 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE480() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 20 percent tint of 480 gives 0.03, 0.058,
                ' 0.066, 0. At full tint it totals 0.77.
                func.C1 = New Single() {0.15F, 0.29F, 0.33F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 480 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE481() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 481 totals 0.51 at full tint. Like 479, 480 and 482, it has no black, so any
                ' darkening in its preview comes from the other three components.
                func.C1 = New Single() {0.09F, 0.19F, 0.23F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 481 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE482() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 482 totals 0.31, the lightest of 479 to 482, and each of its first three values
                ' is below the matching value in 481.
                func.C1 = New Single() {0.05F, 0.11F, 0.15F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 482 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE483() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 483 totals 2.51. Among 483 to 485 it has the lowest second value, 0.91, and the
                ' most black, 0.6.
                func.C1 = New Single() {0.0F, 0.91F, 1.0F, 0.6F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 483 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE484() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 70 percent tint of 484 gives 0, 0.665,
                ' 0.7, 0.203.
                func.C1 = New Single() {0.0F, 0.95F, 1.0F, 0.29F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 484 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE485() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 485 has zeros in the first and last positions. If C0 is zero, only the middle
                ' two components are ever nonzero in its preview, whatever the tint.
                func.C1 = New Single() {0.0F, 0.95F, 1.0F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 485 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE486() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' In 486 to 489 the second value is larger than the third, unlike 483 to 485 just
                ' above, where the third is 1. 486 totals 0.88.
                func.C1 = New Single() {0.0F, 0.47F, 0.41F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 486 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE487() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 487 totals 0.63. If C0 is zero and the exponent is 1, a 40 percent tint gives 0,
                ' 0.14, 0.112, 0.
                func.C1 = New Single() {0.0F, 0.35F, 0.28F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 487 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE488() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 50 percent tint of 488 gives 0, 0.13,
                ' 0.095, 0.
                func.C1 = New Single() {0.0F, 0.26F, 0.19F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 488 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE489() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 489 totals 0.26, the lightest of 486 to 489.
                func.C1 = New Single() {0.0F, 0.15F, 0.11F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 489 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE490() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' At full tint 490 gives 0, 0.74, 1, 0.72. If C0 is zero and the exponent is 1, a
                ' 75 percent tint gives 0, 0.555, 0.75, 0.54.
                func.C1 = New Single() {0.0F, 0.74F, 1.0F, 0.72F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 490 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE491() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 491 totals 2.31. It has the same zero first value and full third value as 490
                ' but less black, 0.52 against 0.72.
                func.C1 = New Single() {0.0F, 0.79F, 1.0F, 0.52F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 491 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE492() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 492 totals 1.66. Its third value drops below 1 to 0.66 while the second stays
                ' high at 0.7.
                func.C1 = New Single() {0.0F, 0.7F, 0.66F, 0.3F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 492 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE493() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 493 carries a small black value of 0.05, where the next two entries, 494 and
                ' 495, have none.
                func.C1 = New Single() {0.0F, 0.46F, 0.23F, 0.05F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 493 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE494() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 494 totals 0.46 and 495 totals 0.35. Their first and last values are zero, so if
                ' C0 is zero their preview uses only the middle two components.
                func.C1 = New Single() {0.0F, 0.33F, 0.13F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 494 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE495() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                func.C1 = New Single() {0.0F, 0.24F, 0.11F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 495 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE496() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 496 totals 0.25, the lightest of 493 to 496. If C0 is zero and the exponent is
                ' 1, a 50 percent tint gives 0, 0.08, 0.045, 0.
                func.C1 = New Single() {0.0F, 0.16F, 0.09F, 0.0F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 496 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE497() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 497 totals 2.48. Across 497 to 499 the third value stays at 1 while the second
                ' falls from 0.7 to 0.64 and 0.58, and black falls from 0.78 to 0.6 and 0.49.
                func.C1 = New Single() {0.0F, 0.7F, 1.0F, 0.78F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 497 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE498() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 50 percent tint of 498 gives 0, 0.32,
                ' 0.5, 0.3.
                func.C1 = New Single() {0.0F, 0.64F, 1.0F, 0.6F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 498 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE499() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' If C0 is zero and the exponent is 1, a 30 percent tint of 499 gives 0, 0.174,
                ' 0.3, 0.147.
                func.C1 = New Single() {0.0F, 0.58F, 1.0F, 0.49F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 499 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE500() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 500 sums to 0.70 at full tint. If C0 is zero and the exponent is 1, a 50 percent
                ' tint gives 0, 0.19, 0.105, 0.055.
                func.C1 = New Single() {0.0F, 0.38F, 0.21F, 0.11F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 500 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE501() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 501 totals 0.43 and lies between 500 and 502 in every nonzero component: 0.27
                ' between 0.38 and 0.18, 0.13 between 0.21 and 0.1, and 0.03 between 0.11 and
                ' 0.01.
                func.C1 = New Single() {0.0F, 0.27F, 0.13F, 0.03F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 501 C"
                spec.TintTransform = func
                Return New PDFPantoneColor(spec)
            End Get
        End Property
        Public Shared ReadOnly Property PANTONE502() As PDFPantoneColor
            Get
                Dim func As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
                ' 502 has the smallest values in its series. If C0 is zero and the exponent is 1,
                ' a 10 percent tint gives 0, 0.018, 0.01, 0.001, which previews close to paper
                ' white.
                func.C1 = New Single() {0.0F, 0.18F, 0.1F, 0.01F}
                Dim spec As New PDFSeparationColorSpace()
                spec.Colorant = "PANTONE 502 C"
                spec.TintTransform = func
                ' This is the last entry in the catalogue. A colour added after it keeps the same
                ' four steps, with both assignments made before the constructor call.
                Return New PDFPantoneColor(spec)
            End Get
        End Property
#End Region

    End Class
End Namespace
