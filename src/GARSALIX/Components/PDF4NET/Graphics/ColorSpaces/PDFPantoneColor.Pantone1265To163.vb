Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Functions


Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

#Region "Pantone Colors"
    ''' <summary>
    ''' Every read of a property here builds the colour from scratch: a new tint function, a new
    ''' separation colour space and a new PDFPantoneColor. Callers never share an instance, so
    ''' changes to the object one caller received do not reach the next read of the same property.
    ''' Every entry in this region follows the same three steps and differs only in the four C1
    ''' values and the colorant name. A new entry should copy the whole block.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE1265() As PDFPantoneColor
        Get
            ' A PDF Type 2 function maps the single tint input t to its outputs by exponential
            ' interpolation, C0 + t^N × (C1 − C0). C1 is therefore the output at full tint, and C0
            ' is the output at zero tint.
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' These are the process-colour values at full tint, one per component of the alternate
            ' colour space, in that space's component order. PDF requires the function's output
            ' count to equal the alternate space's component count, so each entry keeps exactly
            ' four values, each between 0 and 1. With C0 all zero and exponent 1, a 50% tint gives
            ' {0, 0.135, 0.5, 0.255}.
            type2Function.C1 = New Single() {0.0!, 0.27!, 1.0!, 0.51!}

            ' A separation colour space stands for one named ink. A tint from 0 to 1 sets how much
            ' of that ink is laid down.
            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            ' The output device matches this name against its own inks. The spelling, the spaces
            ' and the trailing " C" must stay exactly as written, because any change names a
            ' different ink. The property name is the same number without the prefix, the space or
            ' the suffix. Two spaces with the same name are one ink to the device. If their C1
            ' values differed, proofs of that ink would not agree, so keep one entry per name.
            separationColorSpace.Colorant = "PANTONE 1265 C"
            ' A device that has the named ink prints it directly. The tint transform is used only
            ' where the ink is absent, such as on screen or on a process-only proof. These values
            ' therefore decide the appearance of the fallback, not of the spot plate.
            separationColorSpace.TintTransform = type2Function

            ' The colour space gets both its name and its transform before it is passed in here.
            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' The fourth component is zero, so at any tint this entry's fallback takes nothing from it.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE127() As PDFPantoneColor
        Get
            ' Every entry in this region passes True to this constructor. A new entry should pass
            ' the same value, so that its function is built like its neighbours'.
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' 0! and 0.0! are the same Single zero. At a 50% tint, with C0 zero and exponent 1,
            ' this gives {0, 0.035, 0.25, 0}.
            type2Function.C1 = New Single() {0.0!, 0.07!, 0.5!, 0!}

            ' The colour space starts empty and gets filled by the two assignments below. It stays
            ' in a local variable until the Return, so no other code can see it half configured.
            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            ' The digits in this string match those in the property name. Nothing checks that they
            ' agree, so a typo here would make the property hand out a different ink than its name
            ' promises, and no compile or run error would flag it.
            separationColorSpace.Colorant = "PANTONE 127 C"
            ' This hands over the same function instance built at the top of the getter. The three
            ' objects made in one read form a single chain: the colour holds the colour space, and
            ' the colour space holds the function.
            separationColorSpace.TintTransform = type2Function

            ' The getter keeps no other reference to the colour space or the function. After this
            ' line they are reachable only through the returned colour.
            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' Next to the entry above, the second and third components rise from 0.07 and 0.5 to 0.11 and
    ''' 0.65, while the first and fourth stay zero. The full-tint fallback is therefore stronger in
    ''' exactly two components.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE128() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, if C0 is zero and the exponent is 1, this gives {0, 0.055, 0.325, 0}.
            ' The ! suffix makes each literal a Single, which matches the array's element type.
            type2Function.C1 = New Single() {0.0!, 0.11!, 0.65!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 128 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE129() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 20% tint, under the same zero C0 and unit exponent, this gives {0, 0.032,
            ' 0.154, 0}. Each value is 0.2 times its full-tint value.
            type2Function.C1 = New Single() {0.0!, 0.16!, 0.77!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 129 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE130() As PDFPantoneColor
        Get
            ' As in the earlier entries, the getter configures the function only through C1. C0
            ' and the exponent are not set anywhere in this getter, so the worked tints in this
            ' region take them as given.
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 25% tint, with C0 zero and exponent 1, this gives {0, 0.075, 0.25, 0}. A
            ' full-strength component scales straight with the tint.
            type2Function.C1 = New Single() {0.0!, 0.3!, 1.0!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            ' The colorant keeps the same three digits as the property name. Only the leading word
            ' with its space and the trailing " C" are added around them.
            separationColorSpace.Colorant = "PANTONE 130 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE131() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The fourth component is non-zero here, 0.09 at full tint. At a 50% tint, with C0
            ' zero and exponent 1, the output is {0, 0.16, 0.5, 0.045}.
            type2Function.C1 = New Single() {0.0!, 0.32!, 1.0!, 0.09!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 131 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE132() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 75% tint this gives {0, 0.21, 0.75, 0.225}, taking C0 as zero and the exponent
            ' as 1.
            type2Function.C1 = New Single() {0.0!, 0.28!, 1.0!, 0.3!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 132 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE133() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.1, 0.5, 0.28}. The fourth value, 0.56, also appears
            ' in the 147 entry. Two different colorant names may share a value; only a repeated
            ' name makes two spaces one ink.
            type2Function.C1 = New Single() {0.0!, 0.2!, 1.0!, 0.56!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 133 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE134() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The second component equals the one in the 128 entry, but the third is lower. At a
            ' 50% tint this gives {0, 0.055, 0.225, 0}.
            type2Function.C1 = New Single() {0.0!, 0.11!, 0.45!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 134 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE135() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 25% tint, with C0 zero and exponent 1, this gives {0, 0.0475, 0.15, 0}.
            type2Function.C1 = New Single() {0.0!, 0.19!, 0.6!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 135 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE136() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.135, 0.38, 0}. The third value, 0.76, recurs in the
            ' 142 entry.
            type2Function.C1 = New Single() {0.0!, 0.27!, 0.76!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 136 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE137() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 10% tint, with C0 zero and exponent 1, this gives {0, 0.035, 0.09, 0}.
            type2Function.C1 = New Single() {0.0!, 0.35!, 0.9!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 137 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE138() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' A fourth value of 0.01 is small but not zero. At a 50% tint it becomes 0.005, so the
            ' output is {0, 0.21, 0.5, 0.005}. Single arithmetic makes every such result
            ' approximate rather than exact.
            type2Function.C1 = New Single() {0.0!, 0.42!, 1.0!, 0.01!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 138 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE139() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.185, 0.5, 0.115}.
            type2Function.C1 = New Single() {0.0!, 0.37!, 1.0!, 0.23!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 139 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE140() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The second value, 0.27, matches the 1265 entry, and the fourth, 0.54, is close to
            ' that entry's 0.51. Values this close still belong to different colorant names, so
            ' each keeps its own block. At a 50% tint this gives {0, 0.135, 0.5, 0.27}.
            type2Function.C1 = New Single() {0.0!, 0.27!, 1.0!, 0.54!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 140 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    ''' <summary>
    ''' The number here has four digits, so the colorant string must keep all four ahead of the " C"
    ''' suffix.
    ''' </summary>
    Public Shared ReadOnly Property PANTONE1345() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.07, 0.235, 0}.
            type2Function.C1 = New Single() {0.0!, 0.14!, 0.47!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1345 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1355() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 40% tint this gives {0, 0.08, 0.224, 0}, since 0.2 × 0.4 = 0.08 and 0.56 × 0.4
            ' = 0.224.
            type2Function.C1 = New Single() {0.0!, 0.2!, 0.56!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1355 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1365() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.145, 0.36, 0}. The third value, 0.72, recurs in the
            ' 1575 entry.
            type2Function.C1 = New Single() {0.0!, 0.29!, 0.72!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1365 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1375() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The third value, 0.9, equals the one in the 137 entry, while the second is higher.
            ' At a 50% tint this gives {0, 0.2, 0.45, 0}.
            type2Function.C1 = New Single() {0.0!, 0.4!, 0.9!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1375 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1385() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.22, 0.5, 0.035}.
            type2Function.C1 = New Single() {0.0!, 0.44!, 1.0!, 0.07!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1385 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1395() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.205, 0.5, 0.185}.
            type2Function.C1 = New Single() {0.0!, 0.41!, 1.0!, 0.37!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1395 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1405() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.18, 0.5, 0.315}. Every
            ' non-zero component halves together, so lighter tints keep the same proportions.
            type2Function.C1 = New Single() {0.0!, 0.36!, 1.0!, 0.63!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            ' No getter reads another, so a property's place in the class changes nothing. A new
            ' entry may go anywhere inside the region.
            separationColorSpace.Colorant = "PANTONE 1405 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE141() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.095, 0.255, 0}.
            type2Function.C1 = New Single() {0.0!, 0.19!, 0.51!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 141 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE142() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.14, 0.38, 0}.
            type2Function.C1 = New Single() {0.0!, 0.28!, 0.76!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 142 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE143() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 60% tint this gives {0, 0.21, 0.51, 0}, since 0.35 × 0.6 = 0.21 and 0.85 × 0.6
            ' = 0.51.
            type2Function.C1 = New Single() {0.0!, 0.35!, 0.85!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 143 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE144() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' Only this entry and the 130 entry have a full third component with a zero fourth. At
            ' a 50% tint this gives {0, 0.24, 0.5, 0}.
            type2Function.C1 = New Single() {0.0!, 0.48!, 1.0!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 144 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE145() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.235, 0.5, 0.04}.
            type2Function.C1 = New Single() {0.0!, 0.47!, 1.0!, 0.08!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 145 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE146() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.215, 0.5, 0.165}.
            type2Function.C1 = New Single() {0.0!, 0.43!, 1.0!, 0.33!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 146 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE147() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.14, 0.5, 0.28}. The second and fourth values are the
            ' 133 entry's raised by 0.08 in the second place only.
            type2Function.C1 = New Single() {0.0!, 0.28!, 1.0!, 0.56!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 147 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE148() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.08, 0.185, 0}.
            type2Function.C1 = New Single() {0.0!, 0.16!, 0.37!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 148 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE149() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.115, 0.235, 0}.
            type2Function.C1 = New Single() {0.0!, 0.23!, 0.47!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 149 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE150() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The second value is exactly half the third, and any tint keeps that ratio. At a 50%
            ' tint this gives {0, 0.175, 0.35, 0}.
            type2Function.C1 = New Single() {0.0!, 0.35!, 0.7!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 150 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE151() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 30% tint this gives {0, 0.144, 0.285, 0}, since 0.48 × 0.3 = 0.144 and 0.95 ×
            ' 0.3 = 0.285.
            type2Function.C1 = New Single() {0.0!, 0.48!, 0.95!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 151 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE152() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.255, 0.5, 0.005}. As in the 138 entry, the fourth
            ' value is small but kept.
            type2Function.C1 = New Single() {0.0!, 0.51!, 1.0!, 0.01!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 152 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE153() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The second value, 0.46, is shared with the 154 entry, which differs only in its
            ' fourth value. At a 50% tint this gives {0, 0.23, 0.5, 0.09}.
            type2Function.C1 = New Single() {0.0!, 0.46!, 1.0!, 0.18!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 153 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE154() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.23, 0.5, 0.17}.
            type2Function.C1 = New Single() {0.0!, 0.46!, 1.0!, 0.34!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 154 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1485() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The second value is half the third, as in the 150 entry. At a 50% tint this gives
            ' {0, 0.135, 0.27, 0}.
            type2Function.C1 = New Single() {0.0!, 0.27!, 0.54!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1485 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1495() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.165, 0.335, 0}.
            type2Function.C1 = New Single() {0.0!, 0.33!, 0.67!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1495 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1505() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.21, 0.385, 0}.
            type2Function.C1 = New Single() {0.0!, 0.42!, 0.77!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1505 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1525() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.29, 0.5, 0.05}.
            type2Function.C1 = New Single() {0.0!, 0.58!, 1.0!, 0.1!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1525 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1535() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.265, 0.5, 0.19}. The second and third values match
            ' the 1545 entry, whose fourth value is 0.72.
            type2Function.C1 = New Single() {0.0!, 0.53!, 1.0!, 0.38!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1535 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1545() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.265, 0.5, 0.36}.
            type2Function.C1 = New Single() {0.0!, 0.53!, 1.0!, 0.72!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            ' This string and the one in the 1535 entry differ in a single digit. Because their C1
            ' values also differ, a slip between them would give a proof whose fallback does not
            ' match its named ink.
            separationColorSpace.Colorant = "PANTONE 1545 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE155() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.06, 0.14, 0}.
            type2Function.C1 = New Single() {0.0!, 0.12!, 0.28!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 155 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE156() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.11, 0.21, 0}.
            type2Function.C1 = New Single() {0.0!, 0.22!, 0.42!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 156 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE157() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.215, 0.35, 0}.
            type2Function.C1 = New Single() {0.0!, 0.43!, 0.7!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 157 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE158() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The third value, 0.97, is just below full strength, so at full tint this fallback
            ' nearly saturates that component. At a 50% tint this gives {0, 0.305, 0.485, 0}.
            type2Function.C1 = New Single() {0.0!, 0.61!, 0.97!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 158 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE159() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' The second value, 0.66, is the largest second component among the entries here. At a
            ' 50% tint this gives {0, 0.33, 0.5, 0.035}.
            type2Function.C1 = New Single() {0.0!, 0.66!, 1.0!, 0.07!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 159 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE160() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.31, 0.5, 0.16}.
            type2Function.C1 = New Single() {0.0!, 0.62!, 1.0!, 0.32!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 160 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE161() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.26, 0.5, 0.32}.
            type2Function.C1 = New Single() {0.0!, 0.52!, 1.0!, 0.64!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 161 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1555() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.11, 0.17, 0}.
            type2Function.C1 = New Single() {0.0!, 0.22!, 0.34!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1555 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1565() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.17, 0.245, 0}.
            type2Function.C1 = New Single() {0.0!, 0.34!, 0.49!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1565 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1575() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.225, 0.36, 0}.
            type2Function.C1 = New Single() {0.0!, 0.45!, 0.72!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1575 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1585() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.28, 0.45, 0}. The second value, 0.56, recurs in the
            ' 1605 and 1615 entries.
            type2Function.C1 = New Single() {0.0!, 0.56!, 0.9!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1585 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1595() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.295, 0.5, 0.025}.
            type2Function.C1 = New Single() {0.0!, 0.59!, 1.0!, 0.05!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1595 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1605() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint this gives {0, 0.28, 0.5, 0.15}.
            type2Function.C1 = New Single() {0.0!, 0.56!, 1.0!, 0.3!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1605 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE1615() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' This entry differs from the one above only in its fourth value, 0.43 against 0.3. At
            ' a 50% tint this gives {0, 0.28, 0.5, 0.215}.
            type2Function.C1 = New Single() {0.0!, 0.56!, 1.0!, 0.43!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 1615 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE162() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' This has the smallest full-tint values in this region. At a 50% tint, with C0 zero
            ' and exponent 1, the fallback drops to {0, 0.075, 0.11, 0}.
            type2Function.C1 = New Single() {0.0!, 0.15!, 0.22!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            ' The first component of every C1 array in this region is zero. A zero C0 keeps it at
            ' zero at every tint, so no fallback here draws on it.
            separationColorSpace.Colorant = "PANTONE 162 C"
            separationColorSpace.TintTransform = type2Function

            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property

    Public Shared ReadOnly Property PANTONE163() As PDFPantoneColor
        Get
            Dim type2Function As PDFType2Function = New PDFType2Function(True)
            ' At a 50% tint, with C0 zero and exponent 1, this gives {0, 0.155, 0.22, 0}.
            type2Function.C1 = New Single() {0.0!, 0.31!, 0.44!, 0!}

            Dim separationColorSpace As PDFSeparationColorSpace = New PDFSeparationColorSpace()

            separationColorSpace.Colorant = "PANTONE 163 C"
            separationColorSpace.TintTransform = type2Function

            ' This is the last entry in the region. A new one goes inside the #Region before #End
            ' Region and, as the others do, returns a fresh colour built from its own function and
            ' colour space.
            Return New PDFPantoneColor(separationColorSpace)
        End Get
    End Property
#End Region

End Class
End Namespace
