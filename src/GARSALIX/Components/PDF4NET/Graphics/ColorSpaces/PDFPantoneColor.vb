Imports GARSALIX.Components.PDF4NET.Functions

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
<System.Runtime.InteropServices.ComVisible(True)>
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>
    ''' The constructor is protected, so callers get instances only through the shared properties
    ''' below or through a derived class. Each property pairs a colorant name with a tint transform
    ''' before calling it.
    ''' </summary>
    Protected Sub New(separation As PDFSeparationColorSpace)
        MyBase.New(separation)
    End Sub

#Region "Fixed Colorants"
#Region "Yellow"
    ''' <summary>
    ''' Gets the Yellow PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Yellow() As PDFPantoneColor
        Get
            ' C1 holds the ink mix at full tint as four fractions from 0 to 1 in cyan, magenta,
            ' yellow, black order. The four process properties further down fix that order, each
            ' with a single 1 in its own slot. Keep exactly four entries in that order in every
            ' property, or the colour is mixed from the wrong inks.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.01, 1, 0}}
            ' The colorant string is the separation name written into the PDF, and output devices
            ' match plates by this exact text. A change in spelling, spacing or the trailing " C"
            ' names a different ink, even when the mix stays the same.
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Yellow C", .TintTransform = func}
            ' Every read of a property builds a new function, colour space and colour, so two
            ' reads never return the same object. Reference comparison between them is false, and
            ' changing a returned object does not change what the next read returns.
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the Yellow012 PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Yellow012() As PDFPantoneColor
        Get
            ' This is the same colorant family as Yellow, with magenta raised from 0.01 to 0.04.
            ' The different colorant name still makes it a separate plate.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.04, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Yellow 012 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the Orange021 PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Orange021() As PDFPantoneColor
        Get
            ' HexachromeOrange below uses nearly the same mix, 0.52 magenta against 0.53. The
            ' colorant names differ, so the two are never merged into one separation.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.53, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Orange 021 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region

#Region "Red"
    ''' <summary>
    ''' Gets the WarmRed PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property WarmRed() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.75, 0.9, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Warm Red C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the Red032 PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Red032() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.9, 0.86, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Red 032 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the RubineRed PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property RubineRed() As PDFPantoneColor
        Get
            ' If the function starts from zero ink at tint 0 and interpolates linearly, a 0.25
            ' tint of this mix gives 0, 0.25, 0.0375, 0.01. Every non-zero entry scales by the
            ' same tint.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 1, 0.15, 0.04}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Rubine Red C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the RhodamineRed PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property RhodamineRed() As PDFPantoneColor
        Get
            ' Cyan is the only non-zero entry in the first slot of the red group. Dropping it to 0
            ' shifts the on-screen approximation toward Rubine Red's mix.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0.03, 0.89, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Rhodamine Red C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region

#Region "Purple and Violet"
    ''' <summary>
    ''' Gets the Purple PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Purple() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0.38, 0.88, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Purple C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the Violet PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Violet() As PDFPantoneColor
        Get
            ' Cyan 0.98 plus magenta 1 totals 1.98, so 198 percent coverage at full tint. The
            ' values are per-ink fractions, not shares of a whole, and do not need to sum to 1.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0.98, 1, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Violet C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region

#Region "Blue and Green"
    ''' <summary>
    ''' Gets the Blue072 PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Blue072() As PDFPantoneColor
        Get
            ' Blue 072 and Reflex Blue share full cyan and differ in magenta, 0.88 against 0.73,
            ' and in black, 0.05 against 0.02. Keep both values when editing either entry, or the
            ' two swatches become hard to tell apart.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {1, 0.88, 0, 0.05}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Blue 072 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the ReflexBlue PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property ReflexBlue() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {1, 0.73, 0, 0.02}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Reflex Blue C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the ProcessBlue PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property ProcessBlue() As PDFPantoneColor
        Get
            ' Process Blue carries equal 0.1 magenta and 0.1 black. It is not the same as
            ' ProcessCyan, which is pure cyan.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {1, 0.1, 0, 0.1}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Process Blue C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the Green PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Green() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {1, 0, 0.59, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Green C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region

#Region "Black, Cyan, Magenta, and Yellow"
    ''' <summary>
    ''' Gets the Black PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property Black() As PDFPantoneColor
        Get
            ' PANTONE Black C is approximated with magenta and yellow under 0.98 black.
            ' ProcessBlack is pure black at 1, so the two give different alternate colours and are
            ' not interchangeable.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.13, 0.49, 0.98}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Black C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the ProcessYellow PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property ProcessYellow() As PDFPantoneColor
        Get
            ' The four process entries each put 1 in one slot and 0 elsewhere. These are the
            ' entries that show which slot belongs to which ink.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Process Yellow C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the ProcessMagenta PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property ProcessMagenta() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 1, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Process Magenta C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the ProcessCyan PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property ProcessCyan() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {1, 0, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Process Cyan C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the ProcessBlack PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property ProcessBlack() As PDFPantoneColor
        Get
            ' This is the only mix in the class that is black alone at full strength.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0, 0, 1}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Process Black C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region

#Region "Hexachrome"
    ''' <summary>
    ''' Gets the HexachromeYellow PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property HexachromeYellow() As PDFPantoneColor
        Get
            ' Hexachrome Yellow is close to Yellow, with 0.98 against 1 yellow, but it is a
            ' separate colorant and gets its own plate.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.01, 0.98, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Hexachrome Yellow C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the HexachromeOrange PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property HexachromeOrange() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.52, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Hexachrome Orange C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the HexachromeMagenta PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property HexachromeMagenta() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.97, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Hexachrome Magenta C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the HexachromeCyan PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property HexachromeCyan() As PDFPantoneColor
        Get
            ' Cyan is 0.98 rather than 1, so this differs slightly from ProcessCyan's alternate
            ' colour as well as by name.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0.98, 0, 0, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Hexachrome Cyan C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the HexachromeGreen PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property HexachromeGreen() As PDFPantoneColor
        Get
            ' Cyan 0.93 plus yellow 1 totals 1.93 coverage with no magenta or black.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0.93, 0, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Hexachrome Green C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the HexachromeBlack PANTONE color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property HexachromeBlack() As PDFPantoneColor
        Get
            ' A trace of 0.01 of each colour ink sits under full black. This keeps it distinct
            ' from ProcessBlack's alternate values.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0.01, 0.01, 0.01, 1}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE Hexachrome Black C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region
#End Region

#Region "PANTONE 100-126"
    ''' <summary>
    ''' Gets the PANTONE 100 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE100() As PDFPantoneColor
        Get
            ' This group of numbered colours uses no cyan, and most entries use at most a small
            ' amount of black. Hue is set by the magenta-to-yellow ratio and depth by black.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0, 0.51, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 100 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 101 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE101() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0, 0.79, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 101 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 102 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE102() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0, 0.95, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 102 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 103 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE103() As PDFPantoneColor
        Get
            ' 103, 104 and 105 share magenta 0.03 and yellow 1 and differ only in black: 0.18, 0.3
            ' and 0.5. Each step darkens the same hue.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.03, 1, 0.18}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 103 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 104 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE104() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.03, 1, 0.3}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 104 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 105 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE105() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.03, 1, 0.5}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 105 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 106 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE106() As PDFPantoneColor
        Get
            ' 106 to 109 keep black at 0 while magenta climbs from 0.02 to 0.1 and yellow from
            ' 0.69 to 1. Each step is warmer and stronger.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.02, 0.69, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 106 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 107 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE107() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.04, 0.79, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 107 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 108 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE108() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.06, 0.95, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 108 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 109 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE109() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.1, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 109 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 110 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE110() As PDFPantoneColor
        Get
            ' 110 to 112 hold yellow at 1 and magenta at 0.1 to 0.12, while black rises from 0.07
            ' to 0.38.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.12, 1, 0.07}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 110 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 111 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE111() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.11, 1, 0.27}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 111 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 112 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE112() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.1, 1, 0.38}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 112 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 113 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE113() As PDFPantoneColor
        Get
            ' 113 to 115 repeat the light, no-black pattern of 106 to 108 at slightly higher
            ' magenta: 0.07, 0.08 and 0.09.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.07, 0.66, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 113 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 114 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE114() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.08, 0.73, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 114 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 115 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE115() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.09, 0.8, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 115 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 116 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE116() As PDFPantoneColor
        Get
            ' 116 to 119 hold yellow at 1 with magenta near 0.12 to 0.18. Black steps 0, 0.15,
            ' 0.27, 0.49, so 119 is the darkest of the four.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.16, 1, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 116 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 117 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE117() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.18, 1, 0.15}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 117 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 118 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE118() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.18, 1, 0.27}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 118 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 119 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE119() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.12, 1, 0.49}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 119 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 120 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE120() As PDFPantoneColor
        Get
            ' 120 to 122 are the lighter end of this row, with yellow 0.58 to 0.8 and no black.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.09, 0.58, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 120 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 121 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE121() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.11, 0.69, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 121 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 122 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE122() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.17, 0.8, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 122 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 123 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE123() As PDFPantoneColor
        Get
            ' 123 to 126 raise magenta to 0.24 to 0.28, giving an orange-yellow. Black in 124 to
            ' 126 steps 0.06, 0.26, 0.37.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.24, 0.94, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 123 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 124 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE124() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.28, 1, 0.06}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 124 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 125 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE125() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.26, 1, 0.26}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 125 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 126 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE126() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.25, 1, 0.37}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 126 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region

#Region "PANTONE 1205-1255"
    ''' <summary>
    ''' Gets the PANTONE 1205 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE1205() As PDFPantoneColor
        Get
            ' The 1205 to 1255 group steps by 10 in its names, and only those six numbers have
            ' properties. Yellow rises 0.31, 0.45, 0.62, 0.91, then holds at 1 while black is
            ' added.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.05, 0.31, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 1205 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 1215 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE1215() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.09, 0.45, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 1215 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 1225 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE1225() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.17, 0.62, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 1225 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 1235 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE1235() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.29, 0.91, 0}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 1235 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 1245 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE1245() As PDFPantoneColor
        Get
            ' 1245 and 1255 hold yellow at 1 and magenta near 0.28 and differ in black, 0.18
            ' against 0.34. Unlike the lighter members of this group, these two carry black.
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.28, 1, 0.18}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 1245 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property

    ''' <summary>
    ''' Gets the PANTONE 1255 color.
    ''' </summary>
    ''' <value>The PANTONE color.</value>
    Public Shared ReadOnly Property PANTONE1255() As PDFPantoneColor
        Get
            Dim func = New PDFType2Function(True) With {.C1 = New Single() {0, 0.27, 1, 0.34}}
            Dim separation = New PDFSeparationColorSpace() With {.Colorant = "PANTONE 1255 C", .TintTransform = func}
            Return New PDFPantoneColor(separation)
        End Get
    End Property
#End Region
End Class
End Namespace
