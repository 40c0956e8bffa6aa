' Supplies a library of named spot colors as shared read-only properties of PDFPantoneColor, which
' derives from PDFSeparationColor. Each getter builds a PDFType2Function whose C1 holds four
' component values, sets it as the tint transform of a new PDFSeparationColorSpace named after the
' colorant, and wraps that color space in a new PDFPantoneColor. Nothing is cached or shared
' between getters, so each read returns its own separate set of objects that a caller may change
' without affecting later reads. From one property to the next, only the colorant string and the
' C1 array differ.
Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

#Region "Pantone Library"


    ''' <summary>
    ''' PANTONE 503 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE503() As PDFPantoneColor
        Get
            ' A new function object is made on each read, so changing C1 on a color obtained from
            ' PANTONE503 cannot change what the next read of PANTONE503 returns.
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' In the PDF Type 2 formula C0 + t^N·(C1 − C0), C1 is the output at full tint t = 1.
            ' If C0 is all zeros and N is 1, a tint of 0.5 here gives 0, 0.055, 0.04, 0.
            fct.C1 = New Single() {0.0F, 0.11F, 0.08F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            ' A PDF separation is identified by this colorant name, so the text must match the ink
            ' name exactly, including the space and the trailing C. The property name has a
            ' different form, so renaming the property leaves the PDF output unchanged.
            cs.Colorant = "PANTONE 503 C"
            ' In a PDF separation space, the tint transform maps the single tint input to the
            ' alternate color space. Its output count, four here, must therefore match that
            ' space's component count.
            cs.TintTransform = fct
            ' Both members are set before the space is passed on, so the constructor receives a
            ' complete definition.
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 4975 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE4975() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The third component is 1.0, the top of the 0 to 1 range a component may take. In the
            ' same linear, zero-C0 case, a tint of 0.25 gives 0, 0.1825, 0.25, 0.2.
            fct.C1 = New Single() {0.0F, 0.73F, 1.0F, 0.8F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 4975 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 4985 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE4985() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, the linear zero-C0 case gives 0, 0.295, 0.24, 0.24. Each value stays
            ' inside 0 to 1 at every tint, because each C1 entry does.
            fct.C1 = New Single() {0.0F, 0.59F, 0.48F, 0.48F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 4985 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 4995 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE4995() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' From 4975 down to 5035, the second component runs 0.73, 0.59, 0.48, 0.38, 0.25,
            ' 0.18, 0.10 in property order. An entry edited on its own stands out from its
            ' neighbours.
            fct.C1 = New Single() {0.0F, 0.48F, 0.38F, 0.34F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 4995 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5005 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5005() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.2, this array gives 0, 0.076, 0.054, 0.046 in the linear zero-C0 case.
            fct.C1 = New Single() {0.0F, 0.38F, 0.27F, 0.23F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5005 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5015 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5015() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 1, the Type 2 output equals C1 exactly, here 0, 0.25, 0.15, 0.11. At tint 0
            ' it equals C0, whatever C1 holds.
            fct.C1 = New Single() {0.0F, 0.25F, 0.15F, 0.11F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5015 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5025 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5025() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The F suffix makes each literal a Single, matching the Single() element type without
            ' a narrowing conversion from Double.
            fct.C1 = New Single() {0.0F, 0.18F, 0.12F, 0.07F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5025 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5035 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5035() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' In the linear zero-C0 case, tint 0.5 halves each value: 0, 0.05, 0.045, 0.015.
            fct.C1 = New Single() {0.0F, 0.1F, 0.09F, 0.03F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5035 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 504 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE504() As PDFPantoneColor
        Get
            ' Each read performs three allocations: the function, the color space and the color. A
            ' caller that uses PANTONE504 many times can hold one instance in a local instead of
            ' reading the property repeatedly.
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.4, this array gives 0.26, 0.4, 0.4, 0.14 in the linear zero-C0 case.
            fct.C1 = New Single() {0.65F, 1.0F, 1.0F, 0.35F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 504 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 505 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE505() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.25, 0.5, 0.5, 0.125 in the linear zero-C0 case.
            fct.C1 = New Single() {0.5F, 1.0F, 1.0F, 0.25F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 505 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 506 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE506() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Only the first and fourth entries differ from PANTONE505 (0.45 against 0.5, and 0.15
            ' against 0.25). The second and third entries are both 1.0 in both arrays.
            fct.C1 = New Single() {0.45F, 1.0F, 1.0F, 0.15F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 506 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 507 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE507() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.055, 0.225, 0.11, 0. The fourth output stays 0 at
            ' any tint because its C1 entry is 0.
            fct.C1 = New Single() {0.11F, 0.45F, 0.22F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 507 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 508 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE508() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.75, the linear zero-C0 case gives 0.03, 0.255, 0.0825, 0.
            fct.C1 = New Single() {0.04F, 0.34F, 0.11F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 508 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 509 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE509() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0, 0.12, 0.035, 0.
            fct.C1 = New Single() {0.0F, 0.24F, 0.07F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 509 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 510 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE510() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' When C0 is zero, a zero C1 entry gives 0 for every tint and every exponent N, so
            ' only the second and third outputs ever change here.
            fct.C1 = New Single() {0.0F, 0.17F, 0.06F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 510 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 511 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE511() As PDFPantoneColor
        Get
            ' The True argument is passed identically by every getter in this file, so changing it
            ' here alone would make this color's function differ from all the others.
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.3, 0.5, 0.225, 0.15 in the linear zero-C0 case.
            fct.C1 = New Single() {0.6F, 1.0F, 0.45F, 0.3F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 511 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 512 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE512() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.2, this array gives 0.1, 0.2, 0.03, 0.02.
            fct.C1 = New Single() {0.5F, 1.0F, 0.15F, 0.1F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 512 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 513 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE513() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.22, 0.415, 0, 0. The last two outputs stay 0 at any
            ' tint.
            fct.C1 = New Single() {0.44F, 0.83F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 513 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 514 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE514() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.6, this array gives 0.09, 0.3, 0, 0 in the linear zero-C0 case.
            fct.C1 = New Single() {0.15F, 0.5F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 514 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 515 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE515() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.035, 0.19, 0, 0.
            fct.C1 = New Single() {0.07F, 0.38F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 515 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 516 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE516() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At full tint, the output is this array unchanged: 0.03, 0.27, 0, 0.
            fct.C1 = New Single() {0.03F, 0.27F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 516 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 517 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE517() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' The second entry is the only nonzero value, so it is the only output that varies
            ' with tint: 0.09 at tint 0.5 in the linear zero-C0 case.
            fct.C1 = New Single() {0.0F, 0.18F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 517 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5115 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5115() As PDFPantoneColor
        Get
            ' Because the getter is Shared, callers reach this color through the class name; no
            ' PDFPantoneColor instance is needed to call it.
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.4, this array gives 0.3, 0.4, 0.28, 0.06.
            fct.C1 = New Single() {0.75F, 1.0F, 0.7F, 0.15F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5115 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5125 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5125() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.325, 0.43, 0.245, 0.
            fct.C1 = New Single() {0.65F, 0.86F, 0.49F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5125 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5135 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5135() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.25, the linear zero-C0 case gives 0.1175, 0.16, 0.07, 0.
            fct.C1 = New Single() {0.47F, 0.64F, 0.28F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5135 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5145 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5145() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.15, 0.22, 0.065, 0.
            fct.C1 = New Single() {0.3F, 0.44F, 0.13F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5145 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5155 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5155() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.085, 0.145, 0.04, 0.
            fct.C1 = New Single() {0.17F, 0.29F, 0.08F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5155 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5165 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5165() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.04, 0.085, 0.025, 0.
            fct.C1 = New Single() {0.08F, 0.17F, 0.05F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5165 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5175 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5175() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.025, 0.05, 0.015, 0. This is the smallest array in
            ' the 5115 to 5175 run, whose first entry falls 0.75, 0.65, 0.47, 0.3, 0.17, 0.08,
            ' 0.05 in property order.
            fct.C1 = New Single() {0.05F, 0.1F, 0.03F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5175 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 518 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE518() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.2, this array gives 0.14, 0.2, 0.11, 0.05.
            fct.C1 = New Single() {0.7F, 1.0F, 0.55F, 0.25F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 518 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 519 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE519() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.335, 0.5, 0.15, 0.05.
            fct.C1 = New Single() {0.67F, 1.0F, 0.3F, 0.1F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 519 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 520 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE520() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.32, 0.5, 0.06, 0.
            fct.C1 = New Single() {0.64F, 1.0F, 0.12F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 520 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 521 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE521() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.135, 0.235, 0, 0.
            fct.C1 = New Single() {0.27F, 0.47F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 521 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 522 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE522() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.085, 0.185, 0, 0.
            fct.C1 = New Single() {0.17F, 0.37F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 522 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 523 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE523() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.05, 0.13, 0, 0.
            fct.C1 = New Single() {0.1F, 0.26F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 523 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 524 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE524() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.03, 0.075, 0, 0.
            fct.C1 = New Single() {0.06F, 0.15F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 524 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5185 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5185() As PDFPantoneColor
        Get
            ' The separation color space is also built fresh on each read, so setting a different
            ' Colorant on a returned space renames only that one color.
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.4, 0.5, 0.425, 0.125.
            fct.C1 = New Single() {0.8F, 1.0F, 0.85F, 0.25F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5185 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5195 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5195() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.36, 0.45, 0.375, 0.075.
            fct.C1 = New Single() {0.72F, 0.9F, 0.75F, 0.15F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5195 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5205 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5205() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.25, 0.29, 0.25, 0.
            fct.C1 = New Single() {0.5F, 0.58F, 0.5F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5205 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5215 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5215() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.14, 0.175, 0.12, 0.
            fct.C1 = New Single() {0.28F, 0.35F, 0.24F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5215 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5225 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5225() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.085, 0.125, 0.075, 0.
            fct.C1 = New Single() {0.17F, 0.25F, 0.15F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5225 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5235 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5235() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.05, 0.075, 0.05, 0.
            fct.C1 = New Single() {0.1F, 0.15F, 0.1F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5235 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5245 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5245() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.03, 0.04, 0.035, 0.
            fct.C1 = New Single() {0.06F, 0.08F, 0.07F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5245 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 525 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE525() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.42, 0.5, 0.225, 0.025.
            fct.C1 = New Single() {0.84F, 1.0F, 0.45F, 0.05F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 525 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 526 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE526() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.38, 0.5, 0.035, 0.
            fct.C1 = New Single() {0.76F, 1.0F, 0.07F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 526 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 527 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE527() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Only the first two entries are nonzero. At tint 0.5 the output is 0.365, 0.5, 0, 0.
            fct.C1 = New Single() {0.73F, 1.0F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 527 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 528 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE528() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.205, 0.275, 0, 0.
            fct.C1 = New Single() {0.41F, 0.55F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 528 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 529 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE529() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.13, 0.2, 0, 0.
            fct.C1 = New Single() {0.26F, 0.4F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 529 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 530 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE530() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.09, 0.155, 0, 0.
            fct.C1 = New Single() {0.18F, 0.31F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 530 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 531 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE531() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.05, 0.1, 0, 0.
            fct.C1 = New Single() {0.1F, 0.2F, 0.0F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 531 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5255 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5255() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' Here the first entry, not the second, is 1.0, and the third is 0. At tint 0.5 the
            ' output is 0.5, 0.4, 0, 0.275.
            fct.C1 = New Single() {1.0F, 0.8F, 0.0F, 0.55F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5255 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5265 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5265() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.385, 0.35, 0, 0.2.
            fct.C1 = New Single() {0.77F, 0.7F, 0.0F, 0.4F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5265 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5275 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5275() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.3, 0.235, 0, 0.15.
            fct.C1 = New Single() {0.6F, 0.47F, 0.0F, 0.3F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5275 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5285 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5285() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.155, 0.135, 0, 0.1.
            fct.C1 = New Single() {0.31F, 0.27F, 0.0F, 0.2F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5285 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5295 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5295() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.1, 0.075, 0, 0.05.
            fct.C1 = New Single() {0.2F, 0.15F, 0.0F, 0.1F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5295 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5305 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5305() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.07, 0.05, 0, 0.03.
            fct.C1 = New Single() {0.14F, 0.1F, 0.0F, 0.06F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5305 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 5315 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE5315() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.03, 0.03, 0, 0.025. The third output stays 0
            ' throughout the 5255 to 5315 run.
            fct.C1 = New Single() {0.06F, 0.06F, 0.0F, 0.05F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 5315 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 532 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE532() As PDFPantoneColor
        Get
            ' Two reads of PANTONE532 give objects for which the Is operator returns False,
            ' because each read constructs its own instance.
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.5, 0.4, 0.35, 0.125.
            fct.C1 = New Single() {1.0F, 0.8F, 0.7F, 0.25F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 532 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 533 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE533() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.5, 0.415, 0.23, 0.065.
            fct.C1 = New Single() {1.0F, 0.83F, 0.46F, 0.13F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 533 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 534 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE534() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.5, 0.4, 0.15, 0.025.
            fct.C1 = New Single() {1.0F, 0.8F, 0.3F, 0.05F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 534 C"
            cs.TintTransform = fct
            Return New PDFPantoneColor(cs)
        End Get
    End Property
    ''' <summary>
    ''' PANTONE 535 C
    '''</summary>
    Public Shared ReadOnly Property PANTONE535() As PDFPantoneColor
        Get
            Dim fct As New GARSALIX.Components.PDF4NET.Functions.PDFType2Function(True)
            ' At tint 0.5, this array gives 0.21, 0.135, 0.035, 0.
            fct.C1 = New Single() {0.42F, 0.27F, 0.07F, 0.0F}

            Dim cs As New PDFSeparationColorSpace
            cs.Colorant = "PANTONE 535 C"
            cs.TintTransform = fct
            ' The returned color is the last object built here and owns the space and function
            ' created above; no other property in this file holds a reference to them.
            Return New PDFPantoneColor(cs)
        End Get
    End Property

#End Region

End Class
End Namespace
