' Supplies a catalogue of spot colours as shared read-only properties, each returning a freshly
' built PDFPantoneColor. Every getter takes the same three steps: it creates a PDFType2Function
' with a four-element C1 array, installs that function as the tint transform of a new
' PDFSeparationColorSpace whose Colorant string names the ink, and passes the configured space to
' the PDFPantoneColor constructor. No getter reads or writes shared state and nothing is cached.
' Each read therefore allocates a new function, array, colour space and colour, and two reads of
' the same property never yield the same instance.
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
    Partial Public Class PDFPantoneColor
        Inherits PDFSeparationColor

#Region "Pantone Colors"

#Region "PANTONE 427 C - PANTONE 447 C"


        ''' <summary>
        ''' Gets the Pantone 427 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE427() As PDFPantoneColor
            Get
                ' In the PDF Separation model a single tint from 0 to 1 goes through the tint
                ' transform to produce the components of an alternate colour. A Type 2 function
                ' computes C0 + t^N × (C1 − C0), so at full tint (t = 1) the output is exactly C1,
                ' whatever C0 and N are. Each C1 below is therefore the alternate colour shown
                ' when the ink is at 100 percent.
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Four entries mean the transform yields four components, so the alternate space
                ' paired with this separation must take four. For 427 only the last is non-zero:
                ' 0.11 at full tint. All values in this file lie between 0 and 1, the range PDF
                ' colour components use.
                oType2Function.C1 = New Single() {0F, 0F, 0F, 0.11F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                ' The colorant string identifies the ink in the output. In PDF, separations with
                ' the same name are treated as one colorant, so the text must stay exactly as
                ' written, including the trailing " C", for this colour to merge with other uses
                ' of the same ink.
                oSeparationColor.Colorant = "PANTONE 427 C"
                ' The transform is attached before construction so that the constructor receives a
                ' complete space. A separation with no tint transform has no way to map tints to
                ' its alternate colour.
                oSeparationColor.TintTransform = oType2Function
                ' Every object passed in was created during this call, so each caller gets an
                ' independent colour. Two reads compare unequal by reference, so any comparison
                ' must look at contents.
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 428 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE428() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Across 427 to 433 the third component stays 0 while the first and fourth rise
                ' together. Here the first appears at 0.02 and the fourth goes from 0.11 to 0.18.
                oType2Function.C1 = New Single() {0.02F, 0F, 0F, 0.18F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 428 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 429 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE429() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The bare 0 literals widen from Integer to Single, so they equal the 0F used in
                ' 427 and 428. The fourth component nearly doubles from 428 (0.18 to 0.32), while
                ' the first rises by only 0.01.
                oType2Function.C1 = New Single() {0.03F, 0, 0, 0.32F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 429 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 430 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE430() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' At full tint this gives 0.05 and 0.45 in the first and fourth places. Compared
                ' with 429, the first grows by 0.02 and the fourth by 0.13.
                oType2Function.C1 = New Single() {0.05F, 0, 0, 0.45F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 430 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 431 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE431() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 431 is the first in this run to use the second component, at 0.01. The first
                ' component more than doubles, from 430's 0.05 to 0.11.
                oType2Function.C1 = New Single() {0.11F, 0.01F, 0, 0.64F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 431 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 432 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE432() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The step from 431 adds 0.12 to the first component, 0.01 to the second and 0.13
                ' to the fourth, leaving the third at 0.
                oType2Function.C1 = New Single() {0.23F, 0.02F, 0, 0.77F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 432 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 433 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE433() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 433 closes the run with a fourth component of 0.95, the highest value in the 427
                ' to 447 block. The third is still 0, as it is in every entry from 427 to here.
                oType2Function.C1 = New Single() {0.33F, 0.03F, 0, 0.95F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 433 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 434 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE434() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 434 to 437 reverse the earlier pattern: the fourth component is 0 and the first
                ' three carry the colour. All three rise on every step through 437.
                oType2Function.C1 = New Single() {0.07F, 0.09F, 0.1F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 434 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 435 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE435() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Each of the first three components roughly doubles from 434 (0.07, 0.09, 0.1) to
                ' 435 (0.13, 0.15, 0.15). The fourth stays 0.
                oType2Function.C1 = New Single() {0.13F, 0.15F, 0.15F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 435 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 436 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE436() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The three non-zero components are now within 0.02 of each other (0.24, 0.25,
                ' 0.26). The next step nearly doubles all of them.
                oType2Function.C1 = New Single() {0.24F, 0.25F, 0.26F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 436 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 437 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE437() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 437 ends the zero-fourth run. Its three components, 0.46, 0.45 and 0.49, sum to
                ' 1.4, and it is the only entry in the run where the second is below the first.
                oType2Function.C1 = New Single() {0.46F, 0.45F, 0.49F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 437 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 438 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE438() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 438 to 440 hold the third component at the maximum of 1 and raise the fourth by
                ' 0.1 per step: 0.1 here, 0.2 at 439 and 0.3 at 440.
                oType2Function.C1 = New Single() {0.75F, 0.68F, 1, 0.1F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 438 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 439 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE439() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Compared with 438, the first and second components each rise by 0.05 (to 0.8 and
                ' 0.73) while the fourth rises by 0.1.
                oType2Function.C1 = New Single() {0.8F, 0.73F, 1, 0.2F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 439 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 440 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE440() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' This is the heaviest of 438 to 440, with first 0.82, second 0.76, third 1 and
                ' fourth 0.3, a component sum of 2.88.
                oType2Function.C1 = New Single() {0.82F, 0.76F, 1, 0.3F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 440 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property


        ''' <summary>
        ''' Gets the Pantone 441 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE441() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 441 to 447 keep the second component at 0, and the fourth rises on every step,
                ' from 0.09 here to 0.82 at 447.
                oType2Function.C1 = New Single() {0.06F, 0, 0.07F, 0.09F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 441 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 442 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE442() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The first and third components each grow by 0.02 over 441, while the fourth more
                ' than doubles, from 0.09 to 0.19.
                oType2Function.C1 = New Single() {0.08F, 0, 0.09F, 0.19F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 442 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 443 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE443() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' In 443 the first and third components are equal at 0.12. 444 and 445 also keep
                ' them equal.
                oType2Function.C1 = New Single() {0.12F, 0, 0.12F, 0.3F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 443 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 444 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE444() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The first and third are both 0.15. The fourth rises by 0.12 over 443's 0.3.
                oType2Function.C1 = New Single() {0.15F, 0, 0.15F, 0.42F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 444 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property


        ''' <summary>
        ''' Gets the Pantone 445 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE445() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The first and third are both 0.2. The fourth makes the largest jump in this run,
                ' from 0.42 to 0.65.
                oType2Function.C1 = New Single() {0.2F, 0, 0.2F, 0.65F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 445 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 446 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE446() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The first and third separate again (0.21 and 0.23), and the fourth reaches 0.75.
                oType2Function.C1 = New Single() {0.21F, 0, 0.23F, 0.75F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 446 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone 447 Color.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE447() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The third component, 0.31, is the largest of the run, while the first is 0.16,
                ' below 446's 0.21. The fourth ends the run at 0.82.
                oType2Function.C1 = New Single() {0.16F, 0, 0.31F, 0.82F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 447 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

#End Region

#Region "PANTONE WARM GRAY 1 C - PANTONE WARM GRAY 11 C"

        ''' <summary>
        ''' Gets the Pantone Warm Gray 1 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray1() As PDFPantoneColor
            Get
                ' The Warm Gray getters follow the same construction. Only the C1 values and the
                ' colorant text differ, and the property names drop the "PANTONE" prefix that the
                ' colorant strings keep.
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' All eleven Warm Gray entries keep the first component at 0, and the other three
                ' never fall from one level to the next. At level 1 the fourth is 0.06, the same
                ' as Cool Gray 1's.
                oType2Function.C1 = New Single() {0F, 0.02F, 0.03F, 0.06F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                ' The name mixes case and contains spaces. The exact text, including "Warm Gray"
                ' spelled this way, is what the output carries as the ink name.
                oSeparationColor.Colorant = "PANTONE Warm Gray 1 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 2 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray2() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Only the third and fourth components move from level 1: the third from 0.03 to
                ' 0.05 and the fourth from 0.06 to 0.09.
                oType2Function.C1 = New Single() {0F, 0.02F, 0.05F, 0.09F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 2 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 3 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray3() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth component, 0.17, matches Cool Gray 3's. Here the colour also has
                ' second and third components of 0.04 and 0.08.
                oType2Function.C1 = New Single() {0F, 0.04F, 0.08F, 0.17F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 3 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 4 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray4() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth, 0.24, again matches the Cool Gray entry of the same level. The
                ' second component stays at 0.04, as in level 3.
                oType2Function.C1 = New Single() {0F, 0.04F, 0.09F, 0.24F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 4 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 5 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray5() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth component, 0.29, matches Cool Gray 5's. The second and third rise by
                ' 0.01 each over level 4.
                oType2Function.C1 = New Single() {0F, 0.05F, 0.1F, 0.29F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 5 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 6 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray6() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth, 0.31, matches Cool Gray 6's. The third component, 0.12, is exactly
                ' twice the second, 0.06.
                oType2Function.C1 = New Single() {0F, 0.06F, 0.12F, 0.31F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 6 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 7 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray7() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth, 0.38, is 0.01 above Cool Gray 7's 0.37. The third, 0.14, is under
                ' twice the second, 0.08.
                oType2Function.C1 = New Single() {0F, 0.08F, 0.14F, 0.38F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 7 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 8 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray8() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth component, 0.43, matches Cool Gray 8's. The second and third rise by
                ' 0.01 and 0.02 over level 7.
                oType2Function.C1 = New Single() {0F, 0.09F, 0.16F, 0.43F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 8 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 9 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray9() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth component, 0.47, sits below Cool Gray 9's 0.51. The second and third
                ' rise by 0.02 and 0.04.
                oType2Function.C1 = New Single() {0F, 0.11F, 0.2F, 0.47F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 9 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 10 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray10() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The step from level 9 adds 0.03 to the second component, 0.08 to the third and
                ' 0.08 to the fourth. The third, 0.28, is twice the second.
                oType2Function.C1 = New Single() {0F, 0.14F, 0.28F, 0.55F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Warm Gray 10 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Warm Gray 11 C
        ''' </summary>
        Public Shared ReadOnly Property WarmGray11() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The last Warm Gray keeps the third at twice the second (0.34 versus 0.17), and
                ' its fourth, 0.62, is the highest of the series.
                oType2Function.C1 = New Single() {0F, 0.17F, 0.34F, 0.62F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                ' The number in the string is written without padding, so "11" here and "1" in
                ' WarmGray1 are distinct names with no shared prefix rule applied.
                oSeparationColor.Colorant = "PANTONE Warm Gray 11 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

#End Region

#Region "PANTONE COOL GRAY 1 C - PANTONE COOL GRAY 11 C"

        ''' <summary>
        ''' Gets the Pantone Cool Gray 1 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray1() As PDFPantoneColor
            Get
                ' The Cool Gray getters repeat the same construction. Only the C1 values and the
                ' "Cool Gray" colorant text change.
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Cool Gray 1 through 7 use only the fourth component, so each is a single-channel
                ' value. It runs from 0.06 here to 0.37 at level 7.
                oType2Function.C1 = New Single() {0, 0, 0, 0.06F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 1 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property


        ''' <summary>
        ''' Gets the Pantone Cool Gray 2 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray2() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth rises from 0.06 to 0.1; the other three stay 0.
                oType2Function.C1 = New Single() {0, 0, 0, 0.1F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 2 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 3 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray3() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The fourth, 0.17, is the same value Warm Gray 3 uses. Here it is the only
                ' non-zero component.
                oType2Function.C1 = New Single() {0, 0, 0, 0.17F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 3 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 4 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray4() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The value rises by 0.07 over level 3, the same step as from level 2 to 3.
                oType2Function.C1 = New Single() {0, 0, 0, 0.24F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 4 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 5 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray5() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Level 5 adds 0.05 to level 4's fourth component.
                oType2Function.C1 = New Single() {0, 0, 0, 0.29F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 5 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 6 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray6() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The step from level 5 is the smallest in the series, 0.02.
                oType2Function.C1 = New Single() {0, 0, 0, 0.31F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 6 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 7 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray7() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Cool Gray 7 is the last single-channel entry. From level 8 on, a second
                ' component joins.
                oType2Function.C1 = New Single() {0, 0, 0, 0.37F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 7 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 8 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray8() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' From Cool Gray 8 on, a small second component appears, 0.01 here and 0.02 from
                ' level 10. The fourth jumps by 0.06 over level 7.
                oType2Function.C1 = New Single() {0, 0.01F, 0, 0.43F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 8 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 9 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray9() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The second component stays at 0.01, and the fourth rises by 0.08 to 0.51.
                oType2Function.C1 = New Single() {0, 0.01F, 0, 0.51F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 9 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 10 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray10() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The second component doubles to 0.02, and the fourth reaches 0.6.
                oType2Function.C1 = New Single() {0, 0.02F, 0, 0.6F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 10 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Cool Gray 11 C
        ''' </summary>
        Public Shared ReadOnly Property CoolGray11() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' This is the darkest Cool Gray, with a fourth component of 0.68, 0.08 above level
                ' 10. It shares level 10's second component.
                oType2Function.C1 = New Single() {0, 0.02F, 0, 0.68F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Cool Gray 11 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

#End Region

#Region "BLACK 2 - BLACK 7"

        ''' <summary>
        ''' Gets the Pantone Black 2 C
        ''' </summary>
        Public Shared ReadOnly Property Black2() As PDFPantoneColor
            Get
                ' The Black 2 to Black 7 getters use the same construction, but their C1 values
                ' follow no common pattern, so each entry below stands on its own.
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Black 2 leaves the first component at 0 and puts most of its weight in the third
                ' (0.55) and fourth (0.87).
                oType2Function.C1 = New Single() {0, 0.03F, 0.55F, 0.87F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Black 2 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Black 3 C
        ''' </summary>
        Public Shared ReadOnly Property Black3() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Black 3 has equal first and third components (0.6) and a second component of 0.
                ' Its fourth, 0.91, is the highest of Black 2 to 5.
                oType2Function.C1 = New Single() {0.6F, 0, 0.6F, 0.91F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Black 3 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Black 4 C
        ''' </summary>
        Public Shared ReadOnly Property Black4() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Black 4 saturates the third component at 1 and pairs it with 0.89 in the fourth,
                ' a component sum of 2.11.
                oType2Function.C1 = New Single() {0, 0.22F, 1, 0.89F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Black 4 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Black 5 C
        ''' </summary>
        Public Shared ReadOnly Property Black5() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Black 5 is the only black with its second component above its third (0.4 versus
                ' 0.22).
                oType2Function.C1 = New Single() {0, 0.4F, 0.22F, 0.87F}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Black 5 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Black 6 C
        ''' </summary>
        Public Shared ReadOnly Property Black6() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Black 6 sets both the first and fourth components to the maximum of 1. This
                ' gives a component sum of 2.35, the largest in this file.
                oType2Function.C1 = New Single() {1, 0.35F, 0, 1}


                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Black 6 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' Gets the Pantone Black 7 C
        ''' </summary>
        Public Shared ReadOnly Property Black7() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Black 7 uses only the third and fourth components (0.15 and 0.82), with the
                ' first two at 0.
                oType2Function.C1 = New Single() {0, 0, 0.15F, 0.82F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE Black 7 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

#End Region

#Region "PANTONE 448 C - PANTONE 4535 C"


        ''' <summary>
        ''' Built the same way as the getters above. Each read creates a new PDFType2Function, a
        ''' PDFSeparationColorSpace named "PANTONE 448 C" and a PDFPantoneColor.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE448() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 448 to 450 keep the third component at 1, as 438 to 440 do. Here the fourth
                ' falls from 0.35 to 0.28 to 0.22 as the number rises.
                oType2Function.C1 = New Single() {0.65F, 0.58F, 1, 0.35F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 448 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE449() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' Compared with 448, only the second component (0.58 to 0.55) and the fourth (0.35
                ' to 0.28) change. The first stays at 0.65.
                oType2Function.C1 = New Single() {0.65F, 0.55F, 1, 0.28F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 449 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE450() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The first component drops to 0.6 and the second to 0.5, giving the lowest
                ' component sum of 448 to 450: 2.32.
                oType2Function.C1 = New Single() {0.6F, 0.5F, 1, 0.22F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 450 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE451() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 451 to 454 set the fourth component to 0, and every other component falls on
                ' each step. The third is always the largest.
                oType2Function.C1 = New Single() {0.33F, 0.28F, 0.58F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 451 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE452() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The first, second and third fall by 0.09, 0.1 and 0.16 from 451.
                oType2Function.C1 = New Single() {0.24F, 0.18F, 0.42F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 452 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE453() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The values drop again to 0.14, 0.1 and 0.27, with the fourth still 0.
                oType2Function.C1 = New Single() {0.14F, 0.1F, 0.27F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 453 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE454() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The lightest of 451 to 454: 0.09, 0.06 and 0.17 sum to only 0.32.
                oType2Function.C1 = New Single() {0.09F, 0.06F, 0.17F, 0}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 454 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        ''' <summary>
        ''' The four-digit properties use the same naming: the property carries the number and the
        ''' colorant string reads "PANTONE 4485 C".
        ''' </summary>
        Public Shared ReadOnly Property PANTONE4485() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' 4485 to 4535 keep the first component at 0, and every other component falls on
                ' each step. Here the third is saturated at 1.
                oType2Function.C1 = New Single() {0, 0.26F, 1, 0.69F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 4485 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE4495() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' From 4485 the second drops by 0.06, the third by 0.05 and the fourth by 0.23.
                oType2Function.C1 = New Single() {0, 0.2F, 0.95F, 0.46F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 4495 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE4505() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The third falls to 0.78 and the fourth to 0.36. The second stays below a fifth
                ' of the third.
                oType2Function.C1 = New Single() {0, 0.15F, 0.78F, 0.36F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 4505 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE4515() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The third component makes the largest drop in this run, from 0.78 to 0.5.
                oType2Function.C1 = New Single() {0, 0.09F, 0.5F, 0.24F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 4515 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE4525() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The second, third and fourth components are now 0.07, 0.39 and 0.17. Their sum
                ' is 0.63.
                oType2Function.C1 = New Single() {0, 0.07F, 0.39F, 0.17F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 4525 C"
                oSeparationColor.TintTransform = oType2Function
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

        Public Shared ReadOnly Property PANTONE4535() As PDFPantoneColor
            Get
                Dim oType2Function As PDFType2Function = New PDFType2Function(True)
                ' The lightest of the four-digit run, with components summing to 0.45. It has the
                ' lowest second and third values in 4485 to 4535.
                oType2Function.C1 = New Single() {0, 0.04F, 0.3F, 0.11F}

                Dim oSeparationColor As PDFSeparationColorSpace = New PDFSeparationColorSpace
                oSeparationColor.Colorant = "PANTONE 4535 C"
                oSeparationColor.TintTransform = oType2Function
                ' As with every getter in this file, the returned colour wraps objects created
                ' during this call only.
                Return New PDFPantoneColor(oSeparationColor)
            End Get
        End Property

#End Region

#End Region

    End Class
End Namespace
