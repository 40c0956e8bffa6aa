' Supplies a fixed set of named spot colors as shared read-only properties of PDFPantoneColor, and
' builds each one fresh on every read. Every getter follows the same three steps. It creates a
' PDFType2Function and fills its C1 array with four values between 0 and 1. It then creates a
' PDFSeparationColorSpace whose Colorant is the color's name and whose TintTransform is that
' function, and wraps that color space in a new PDFPantoneColor. Properties share no state, with
' each other or between reads, so a caller may change a returned object without affecting later
' reads, and the getters need no particular call order.
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
    Partial Public Class PDFPantoneColor
        Inherits PDFSeparationColor

#Region "Generated Pantone colors"
        ''' <summary>
        ''' PANTONE 164 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE164() As PDFPantoneColor
            Get
                ' A new function object is made on each read, so two reads of PANTONE164 never
                ' share a transform, and comparing the two results by reference shows them as
                ' different objects.
                Dim transform As New PDFType2Function(True)
                ' Under the PDF exponential interpolation rule, output = C0 + t^N × (C1 − C0), so
                ' at tint t = 1 the function returns C1 whatever N is: a full tint yields 0, 0.46,
                ' 0.73, 0. If C0 is all zeros and N is 1, a 50% tint yields 0, 0.23, 0.365, 0.
                transform.C1 = New Single() {0, 0.46F, 0.73F, 0}
                Dim sep As New PDFSeparationColorSpace()
                ' The colorant string is the separation name carried by the color space. It is the
                ' property's digits followed by " C", and editing it renames the ink while leaving
                ' the property name unchanged.
                sep.Colorant = "PANTONE 164 C"
                ' The color space receives the transform with C1 already filled, so nothing later
                ' in the getter needs to touch the function again.
                sep.TintTransform = transform
                ' Wrapping comes last, so the returned color holds a color space whose name and
                ' transform are both in place.
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 165 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE165() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A Type 2 function outputs as many components as C1 holds, so each array here has
                ' four entries. Relative to PANTONE164, the second and third components rise by
                ' 0.13 and 0.23, while the first and fourth stay 0.
                transform.C1 = New Single() {0, 0.59F, 0.96F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 165 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 166 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE166() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The third component reaches the top of the 0 to 1 range. If C0 is zero and N is
                ' 1, a 25% tint gives 0, 0.16, 0.25, 0.
                transform.C1 = New Single() {0, 0.64F, 1, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 166 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 167 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE167() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' This is the first entry with a nonzero fourth component. A full tint returns 0,
                ' 0.6, 1, 0.17, and with zero C0 and an N of 1, a 50% tint returns 0, 0.3, 0.5,
                ' 0.085.
                transform.C1 = New Single() {0, 0.6F, 1, 0.17F}
                Dim sep As New PDFSeparationColorSpace()
                ' Every colorant string in this file is distinct, so no two properties here
                ' produce separations with the same name.
                sep.Colorant = "PANTONE 167 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 168 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE168() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The third component matches PANTONE167, but the fourth rises from 0.17 to 0.59,
                ' so these two entries differ mainly in that last value.
                transform.C1 = New Single() {0, 0.57F, 1, 0.59F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 168 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1625 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1625() As PDFPantoneColor
            Get
                ' The four-digit names from here to PANTONE1685 sit after PANTONE168 rather than
                ' in numeric order. Property order in a VB class has no effect on behaviour, so a
                ' new entry can go anywhere in the region.
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.31, 0.37, 0. These are the lowest middle components in
                ' this four-digit run.
                transform.C1 = New Single() {0, 0.31F, 0.37F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1625 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1635 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1635() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' 0.39F and 0.48F are Single literals, so the array holds the nearest
                ' single-precision values rather than the exact decimals.
                transform.C1 = New Single() {0, 0.39F, 0.48F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1635 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1645 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1645() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.49, 0.66, 0. With zero C0 and an N of 1, a 20% tint gives
                ' 0, 0.098, 0.132, 0.
                transform.C1 = New Single() {0, 0.49F, 0.66F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1645 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1655 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1655() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' Each step in this run raises the middle components: from PANTONE1645 the second
                ' goes from 0.49 to 0.63 and the third from 0.66 to 0.91.
                transform.C1 = New Single() {0, 0.63F, 0.91F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1655 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1665 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1665() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The 1 is an integer literal that VB widens to Single inside the array, so it is
                ' stored as 1.0 like the other entries.
                transform.C1 = New Single() {0, 0.68F, 1, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1665 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1675 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1675() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The fourth component turns nonzero, 0.28 here and 0.44 in PANTONE1685, while the
                ' third stays at 1.
                transform.C1 = New Single() {0, 0.67F, 1, 0.28F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1675 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1685 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1685() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' With zero C0 and an N of 1, a 50% tint gives 0, 0.34, 0.5, 0.22.
                transform.C1 = New Single() {0, 0.68F, 1, 0.44F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1685 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 169 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE169() As PDFPantoneColor
            Get
                ' The three-digit sequence resumes at 169, after the four-digit block that began
                ' at PANTONE1625.
                Dim transform As New PDFType2Function(True)
                ' The second and third components are equal at 0.2 each, so when C0 is zero every
                ' tint keeps them equal, whatever N is.
                transform.C1 = New Single() {0, 0.2F, 0.2F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 169 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 170 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE170() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.4, 0.44, 0. If C0 is zero and N is 1, a 75% tint gives 0,
                ' 0.3, 0.33, 0.
                transform.C1 = New Single() {0, 0.4F, 0.44F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 170 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 171 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE171() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' Compared with PANTONE170, both middle components rise: 0.4 to 0.53 and 0.44 to
                ' 0.68.
                transform.C1 = New Single() {0, 0.53F, 0.68F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 171 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 172 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE172() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.66, 0.88, 0. With zero C0 and an N of 1, a 50% tint gives
                ' 0, 0.33, 0.44, 0.
                transform.C1 = New Single() {0, 0.66F, 0.88F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 172 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 173 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE173() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The fourth component is small at 0.04. At half tint, with zero C0 and an N of 1,
                ' it becomes 0.02, next to 0.345 and 0.5.
                transform.C1 = New Single() {0, 0.69F, 1, 0.04F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 173 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 174 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE174() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' This matches PANTONE173 in its first and third components. The second moves from
                ' 0.69 to 0.7 and the fourth from 0.04 to 0.36.
                transform.C1 = New Single() {0, 0.7F, 1, 0.36F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 174 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 175 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE175() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The fourth component, 0.6, is the largest in the 169 to 175 run, and the second
                ' drops back to 0.65 from 0.7.
                transform.C1 = New Single() {0, 0.65F, 1, 0.6F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 175 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 176 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE176() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' Here the third component is smaller than the second, 0.18 against 0.25, unlike
                ' the entries just before it, where the third was the larger.
                transform.C1 = New Single() {0, 0.25F, 0.18F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 176 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 177 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE177() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.45, 0.4, 0. With zero C0 and an N of 1, a 40% tint gives
                ' 0, 0.18, 0.16, 0.
                transform.C1 = New Single() {0, 0.45F, 0.4F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 177 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 178 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE178() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The middle components are close together at 0.59 and 0.56, and the first and
                ' fourth stay 0.
                transform.C1 = New Single() {0, 0.59F, 0.56F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 178 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 179 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE179() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.79, 1, 0. The third component is at its maximum, as in
                ' most of the entries that follow.
                transform.C1 = New Single() {0, 0.79F, 1, 0}
                Dim sep As New PDFSeparationColorSpace()
                ' The name follows the same digits-plus-" C" pattern, so searching for a colorant
                ' string in output leads straight back to the property of the same number.
                sep.Colorant = "PANTONE 179 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 180 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE180() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The first three components match PANTONE179, and only the fourth differs, 0.11
                ' against 0.
                transform.C1 = New Single() {0, 0.79F, 1, 0.11F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 180 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 181 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE181() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.74, 1, 0.47. With zero C0 and an N of 1, a 50% tint gives
                ' 0, 0.37, 0.5, 0.235.
                transform.C1 = New Single() {0, 0.74F, 1, 0.47F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 181 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1765 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1765() As PDFPantoneColor
            Get
                ' A four-digit run from 1765 to 1815 follows, again placed among the three-digit
                ' names rather than in numeric order.
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.38, 0.21, 0, so the second component is nearly twice the
                ' third.
                transform.C1 = New Single() {0, 0.38F, 0.21F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1765 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1775 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1775() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' Both middle components rise from PANTONE1765, by 0.09 and 0.08.
                transform.C1 = New Single() {0, 0.47F, 0.29F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1775 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1785 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1785() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' With zero C0 and an N of 1, a 50% tint gives 0, 0.335, 0.25, 0.
                transform.C1 = New Single() {0, 0.67F, 0.5F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1785 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1788 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1788() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The middle components are close at 0.84 and 0.88. Unlike the entries on either
                ' side, 1788 does not end in 5.
                transform.C1 = New Single() {0, 0.84F, 0.88F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1788 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1795 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1795() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.94, 1, 0. The second component is the highest so far in
                ' the file.
                transform.C1 = New Single() {0, 0.94F, 1, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1795 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1805 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1805() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component eases to 0.91 and the fourth rises to 0.23, while the third
                ' stays at 1.
                transform.C1 = New Single() {0, 0.91F, 1, 0.23F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1805 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1815 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1815() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The fourth component grows to 0.51, continuing the rise from 0 in PANTONE1795
                ' and 0.23 in PANTONE1805.
                transform.C1 = New Single() {0, 0.9F, 1, 0.51F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1815 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1767 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1767() As PDFPantoneColor
            Get
                ' The entries whose names end in 7 form their own run, from 1767 to 1817.
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.27, 0.12, 0. With zero C0 and an N of 1, a 50% tint gives
                ' 0, 0.135, 0.06, 0.
                transform.C1 = New Single() {0, 0.27F, 0.12F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1767 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1777 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1777() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The middle components rise from 0.27 and 0.12 in PANTONE1767 to 0.58 and 0.36
                ' here.
                transform.C1 = New Single() {0, 0.58F, 0.36F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1777 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1787 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1787() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.76, 0.6, 0. With zero C0 and an N of 1, a 25% tint gives
                ' 0, 0.19, 0.15, 0.
                transform.C1 = New Single() {0, 0.76F, 0.6F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1787 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1797 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1797() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component reaches 1 here, the first entry in the file to do so, and
                ' the third sits just under it at 0.99.
                transform.C1 = New Single() {0, 1, 0.99F, 0.04F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1797 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1807 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1807() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component stays at 1, the third drops to 0.96 and the fourth rises to
                ' 0.28.
                transform.C1 = New Single() {0, 1, 0.96F, 0.28F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1807 C"
                ' The colorant name is set before the transform, as in every getter, but the two
                ' assignments touch different properties and neither reads the other here.
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1817 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1817() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The fourth component, 0.66, is the largest value in that position anywhere in
                ' this file.
                transform.C1 = New Single() {0, 0.9F, 1, 0.66F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1817 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 182 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE182() As PDFPantoneColor
            Get
                ' The three-digit run resumes with 182 and continues to 195.
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.26, 0.1, 0. With zero C0 and an N of 1, a 50% tint gives
                ' 0, 0.13, 0.05, 0.
                transform.C1 = New Single() {0, 0.26F, 0.1F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 182 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 183 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE183() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component is more than twice the third, 0.46 against 0.21.
                transform.C1 = New Single() {0, 0.46F, 0.21F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 183 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 184 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE184() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.68, 0.41, 0, up from 0.46 and 0.21 in PANTONE183.
                transform.C1 = New Single() {0, 0.68F, 0.41F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 184 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 185 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE185() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The middle components are high at 0.91 and 0.76, while the first and fourth
                ' remain 0.
                transform.C1 = New Single() {0, 0.91F, 0.76F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 185 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 186 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE186() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component is 1 and a small fourth component of 0.04 appears. At half
                ' tint, with zero C0 and an N of 1, that gives 0, 0.5, 0.405, 0.02.
                transform.C1 = New Single() {0, 1, 0.81F, 0.04F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 186 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 187 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE187() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' This is close to PANTONE186 in its first three components, 1 and 0.79 against 1
                ' and 0.81, but the fourth rises to 0.2.
                transform.C1 = New Single() {0, 1, 0.79F, 0.2F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 187 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 188 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE188() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The third component returns to 1 while the second is 0.97 and the fourth 0.5.
                transform.C1 = New Single() {0, 0.97F, 1, 0.5F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 188 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 189 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE189() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.37, 0.1, 0. The third component is low, as at the start
                ' of the 182 run.
                transform.C1 = New Single() {0, 0.37F, 0.1F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 189 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 190 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE190() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' With zero C0 and an N of 1, a 50% tint gives 0, 0.275, 0.11, 0.
                transform.C1 = New Single() {0, 0.55F, 0.22F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 190 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 191 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE191() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The third component is exactly half the second, so when C0 is zero every tint
                ' keeps that 2 to 1 ratio, whatever N is.
                transform.C1 = New Single() {0, 0.76F, 0.38F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 191 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 192 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE192() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 1, 0.68, 0. The fourth component is 0.
                transform.C1 = New Single() {0, 1, 0.68F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 192 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 193 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE193() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component stays at 1, the third eases to 0.66 and the fourth appears
                ' at 0.13.
                transform.C1 = New Single() {0, 1, 0.66F, 0.13F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 193 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 194 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE194() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 1, 0.64, 0.33. With zero C0 and an N of 1, a 50% tint gives
                ' 0, 0.5, 0.32, 0.165.
                transform.C1 = New Single() {0, 1, 0.64F, 0.33F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 194 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 195 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE195() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' From 192 to 195 the second component stays at 1, the third falls 0.68, 0.66,
                ' 0.64, 0.6 and the fourth climbs 0, 0.13, 0.33, 0.55.
                transform.C1 = New Single() {0, 1, 0.6F, 0.55F}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 195 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1895 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1895() As PDFPantoneColor
            Get
                ' The last four-digit run begins here and ends at 1935.
                Dim transform As New PDFType2Function(True)
                ' A full tint gives 0, 0.28, 0.07, 0. The third component, 0.07, is the smallest
                ' nonzero value in that position in this file.
                transform.C1 = New Single() {0, 0.28F, 0.07F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1895 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1905 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1905() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component rises to 0.41 and the third to 0.09.
                transform.C1 = New Single() {0, 0.41F, 0.09F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1905 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1915 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1915() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' With zero C0 and an N of 1, a 50% tint gives 0, 0.355, 0.1, 0.
                transform.C1 = New Single() {0, 0.71F, 0.2F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1915 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1925 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1925() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The second component reaches 1 and the third is 0.55, with the first and fourth
                ' at 0.
                transform.C1 = New Single() {0, 1, 0.55F, 0}
                Dim sep As New PDFSeparationColorSpace()
                sep.Colorant = "PANTONE 1925 C"
                sep.TintTransform = transform
                Return New PDFPantoneColor(sep)
            End Get
        End Property
        ''' <summary>
        ''' PANTONE 1935 C color constant.
        ''' </summary>
        Public Shared ReadOnly Property PANTONE1935() As PDFPantoneColor
            Get
                Dim transform As New PDFType2Function(True)
                ' The first three components are close to PANTONE1925, at 1 and 0.57 against 1 and
                ' 0.55, plus a small fourth component of 0.05.
                transform.C1 = New Single() {0, 1, 0.57F, 0.05F}
                Dim sep As New PDFSeparationColorSpace()
                ' As in every getter, the colorant name is written as a literal rather than built
                ' from the property name, so renaming the property leaves the separation name
                ' unchanged.
                sep.Colorant = "PANTONE 1935 C"
                sep.TintTransform = transform
                ' Each read allocates three new objects, so code that uses this color many times
                ' can read it once and reuse the result.
                Return New PDFPantoneColor(sep)
            End Get
        End Property
#End Region
    End Class
End Namespace
