Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Partial Public Class PDFPantoneColor
    Inherits PDFSeparationColor

    ''' <summary>The PANTONE 677 color.</summary>
    Public Shared ReadOnly Property PANTONE677() As PDFPantoneColor
        Get
            ' Every property here builds new objects on each read, so two reads of the same
            ' property return two separate instances. Changing one never affects the other, and
            ' comparing them by reference is always False.
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' C1 holds the four process components produced at full tint. Under the PDF Type 2
                ' rule y = C0 + t^N × (C1 − C0), a tint t of 1.0 yields C1 exactly, whatever C0
                ' and N are, so these four numbers are the solid-ink appearance. Keep each value
                ' between 0.0 and 1.0, the range of a four-component process colour, and keep
                ' exactly four entries, because the array length sets how many outputs the
                ' function returns.
                .C1 = New Single() {0.02, 0.13, 0.0, 0.0}
            End With
            ' The colour space is fully set up here, with its ink name and tint function, before
            ' the new PDFPantoneColor is built from it.
            Dim c As New PDFSeparationColorSpace
            ' This string is the ink name written into the document. In PDF, separation spaces
            ' with the same name refer to the same ink, so the number must match the property
            ' name. The same name must also never be paired with a different C1 elsewhere in this
            ' catalogue.
            c.Colorant = "PANTONE 677 C"
            ' When the output cannot use the named ink, the tint transform converts the tint into
            ' process values instead. Leaving it unset leaves no fallback appearance.
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 678 color.</summary>
    Public Shared ReadOnly Property PANTONE678() As PDFPantoneColor
        Get
            ' Each getter in this file repeats the same five steps in the same order. It builds
            ' the tint function, sets C1, builds the colour space, assigns the ink name and
            ' transform, and wraps the result. Only the C1 array and the ink name change from one
            ' property to the next.
            Dim tintFunction As New Functions.PDFType2Function(True)
            ' Inside the With block, .C1 refers to tintFunction. C1 is the only member set, so C0
            ' and the exponent keep whatever the constructor called with True leaves in them. The
            ' worked tints below assume C0 of zero and the stated exponent only where they say so.
            With tintFunction
                ' Against 677, this entry raises the first two components from 0.02 to 0.03 and
                ' from 0.13 to 0.21, and leaves the other two at 0.0. With C0 of zero and an
                ' exponent of 1, a tint of 0.4 gives {0.012, 0.084, 0.0, 0.0}, which is each C1
                ' value times 0.4.
                .C1 = New Single() {0.03, 0.21, 0.0, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            ' The number in this string and the one in the property name must agree when entries
            ' are copied or renumbered. Nothing in the getter compares them, so a mismatch would
            ' compile and quietly attach this C1 to another ink name.
            c.Colorant = "PANTONE 678 C"
            ' Each property builds its own tint function rather than sharing one object. A later
            ' change to C1 through one colour's transform therefore cannot show up in another
            ' colour.
            c.TintTransform = tintFunction
            ' Both c and tintFunction are locals, so this getter keeps no reference to either once
            ' it returns. Any later change has to go through whatever the returned object exposes.
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 679 color.</summary>
    Public Shared ReadOnly Property PANTONE679() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' From 677 through 683, the second component rises 0.13, 0.21, 0.27, 0.43, 0.61,
                ' 0.79, 1.0. This entry is the third step of that run, and each step is larger
                ' than the one before it.
                .C1 = New Single() {0.05, 0.27, 0.0, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 679 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 680 color.</summary>
    Public Shared ReadOnly Property PANTONE680() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The fourth component first becomes non-zero in this run here, at 0.02. Entries
                ' 677 to 679 have 0.0 there. With C0 of zero and an exponent of 2, a tint of 0.5
                ' scales by 0.5² = 0.25 and gives {0.025, 0.1075, 0.0, 0.005}.
                .C1 = New Single() {0.1, 0.43, 0.0, 0.02}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 680 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 681 color.</summary>
    Public Shared ReadOnly Property PANTONE681() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.25 gives {0.0525, 0.1525, 0.0,
                ' 0.01}. The zero third component stays zero at every tint under that assumption.
                .C1 = New Single() {0.21, 0.61, 0.0, 0.04}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 681 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 682 color.</summary>
    Public Shared ReadOnly Property PANTONE682() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' These literals are stored as Single, and decimals such as 0.79 or 0.12 have no
                ' exact binary form. The value held is the nearest Single, and results computed
                ' from it can differ from the written decimal in the last digits.
                .C1 = New Single() {0.25, 0.79, 0.0, 0.12}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 682 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 683 color.</summary>
    Public Shared ReadOnly Property PANTONE683() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' Magenta here sits at the top of the range, 1.0. For example, if C0 is zero in
                ' all four components and the exponent is 1, a tint of 0.5 gives {0.055, 0.5, 0.0,
                ' 0.215}, which is each C1 value halved.
                .C1 = New Single() {0.11, 1.0, 0.0, 0.43}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 683 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 684 color.</summary>
    Public Shared ReadOnly Property PANTONE684() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' A new run starts here, with the first component back at 0.0. From 684 through
                ' 686, only the second and fourth components are non-zero, rising from {0.17,
                ' 0.02} to {0.3, 0.05}.
                .C1 = New Single() {0.0, 0.17, 0.0, 0.02}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 684 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 685 color.</summary>
    Public Shared ReadOnly Property PANTONE685() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.6 gives {0.0, 0.15, 0.0,
                ' 0.018}, which is 0.25 × 0.6 and 0.03 × 0.6 in the two inked components.
                .C1 = New Single() {0.0, 0.25, 0.0, 0.03}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 685 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 686 color.</summary>
    Public Shared ReadOnly Property PANTONE686() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' For any positive exponent, a tint of 0 gives 0^N = 0 under the Type 2 rule, so
                ' the result is C0 whatever C1 holds. At zero tint, this entry therefore matches
                ' any other entry here whose C0 agrees.
                .C1 = New Single() {0.0, 0.3, 0.0, 0.05}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 686 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 687 color.</summary>
    Public Shared ReadOnly Property PANTONE687() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The first component returns here at 0.02 and grows to 0.05 and then 0.07 by 689,
                ' so 687 to 689 use three of the four components. The fourth keeps rising through
                ' the run: 0.12, 0.19, 0.34, then 0.59 at 690.
                .C1 = New Single() {0.02, 0.44, 0.0, 0.12}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 687 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 688 color.</summary>
    Public Shared ReadOnly Property PANTONE688() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.5 gives {0.025, 0.285, 0.0,
                ' 0.095}, each C1 value halved.
                .C1 = New Single() {0.05, 0.57, 0.0, 0.19}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 688 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 689 color.</summary>
    Public Shared ReadOnly Property PANTONE689() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.07, 0.77, 0.0, 0.34}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 689 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 690 color.</summary>
    Public Shared ReadOnly Property PANTONE690() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' First and third components are both zero, so at any tint only the second and
                ' fourth process components carry ink.
                .C1 = New Single() {0.0, 0.97, 0.0, 0.59}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 690 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 691 color.</summary>
    Public Shared ReadOnly Property PANTONE691() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' Another run begins here and lasts through 697. In it, the first component stays
                ' 0.0 and the third becomes non-zero, rising 0.08, 0.1, 0.12, 0.21, 0.28, 0.36,
                ' 0.47 across the seven entries.
                .C1 = New Single() {0.0, 0.15, 0.08, 0.01}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 691 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 692 color.</summary>
    Public Shared ReadOnly Property PANTONE692() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.5 gives {0.0, 0.115, 0.05,
                ' 0.01}.
                .C1 = New Single() {0.0, 0.23, 0.1, 0.02}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 692 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 693 color.</summary>
    Public Shared ReadOnly Property PANTONE693() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.3, 0.12, 0.06}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 693 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 694 color.</summary>
    Public Shared ReadOnly Property PANTONE694() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 2, a tint of 0.3 scales by 0.09 and gives
                ' {0.0, 0.0324, 0.0189, 0.009}. The same tint with an exponent of 1 would give
                ' {0.0, 0.108, 0.063, 0.03}.
                .C1 = New Single() {0.0, 0.36, 0.21, 0.1}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 694 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 695 color.</summary>
    Public Shared ReadOnly Property PANTONE695() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.5, 0.28, 0.2}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 695 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 696 color.</summary>
    Public Shared ReadOnly Property PANTONE696() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.6, 0.36, 0.32}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 696 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 697 color.</summary>
    Public Shared ReadOnly Property PANTONE697() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The largest value in this array is 0.68, so no component of this entry reaches
                ' the 1.0 bound. Entries 683 and 711 do reach it.
                .C1 = New Single() {0.0, 0.68, 0.47, 0.42}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 697 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 698 color.</summary>
    Public Shared ReadOnly Property PANTONE698() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' From 698 through 701, the fourth component is 0.0 and only the second and third
                ' carry ink. The fourth first appears at 702 with 0.05 and reaches 0.29 at 704.
                .C1 = New Single() {0.0, 0.16, 0.08, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 698 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 699 color.</summary>
    Public Shared ReadOnly Property PANTONE699() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.75 gives {0.0, 0.18, 0.075,
                ' 0.0}.
                .C1 = New Single() {0.0, 0.24, 0.1, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 699 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 700 color.</summary>
    Public Shared ReadOnly Property PANTONE700() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' Under the Type 2 rule, a component whose C1 value equals its C0 value stays the
                ' same at every tint. Only components where the two differ change as the tint
                ' moves between 0 and 1.
                .C1 = New Single() {0.0, 0.36, 0.14, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 700 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 701 color.</summary>
    Public Shared ReadOnly Property PANTONE701() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.45, 0.2, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 701 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 702 color.</summary>
    Public Shared ReadOnly Property PANTONE702() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.69, 0.34, 0.05}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 702 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 703 color.</summary>
    Public Shared ReadOnly Property PANTONE703() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.83, 0.54, 0.16}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 703 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 704 color.</summary>
    Public Shared ReadOnly Property PANTONE704() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.5 gives {0.0, 0.45, 0.36,
                ' 0.145}. The second component ends this run at 0.9, up from 0.16 at 698.
                .C1 = New Single() {0.0, 0.9, 0.72, 0.29}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 704 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 705 color.</summary>
    Public Shared ReadOnly Property PANTONE705() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' A new run starts here and ends at 711. The second component goes 0.09, 0.17,
                ' 0.3, 0.46, 0.66, 0.79, 1.0 and the third goes 0.06, 0.1, 0.14, 0.22, 0.38, 0.58,
                ' 0.8. The fourth stays 0.0 until 711.
                .C1 = New Single() {0.0, 0.09, 0.06, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 705 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 706 color.</summary>
    Public Shared ReadOnly Property PANTONE706() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' This array is close to 698's {0.0, 0.16, 0.08, 0.0} but not equal. Each ink name
                ' keeps its own literal, so editing one entry never moves a neighbour with similar
                ' values.
                .C1 = New Single() {0.0, 0.17, 0.1, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 706 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 707 color.</summary>
    Public Shared ReadOnly Property PANTONE707() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.3, 0.14, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 707 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 708 color.</summary>
    Public Shared ReadOnly Property PANTONE708() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.46, 0.22, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 708 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 709 color.</summary>
    Public Shared ReadOnly Property PANTONE709() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.66, 0.38, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 709 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 710 color.</summary>
    Public Shared ReadOnly Property PANTONE710() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.2 gives {0.0, 0.158, 0.116,
                ' 0.0}.
                .C1 = New Single() {0.0, 0.79, 0.58, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 710 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 711 color.</summary>
    Public Shared ReadOnly Property PANTONE711() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The second component is already at the 1.0 ceiling. Any darker variant has to
                ' come from the other components, not from raising this one.
                .C1 = New Single() {0.0, 1.0, 0.8, 0.02}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 711 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 712 color.</summary>
    Public Shared ReadOnly Property PANTONE712() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' A new run starts here and ends at 718. In it, the third component is larger than
                ' the second, 0.31 against 0.14 here, and rises to the 1.0 bound at 717 and 718.
                .C1 = New Single() {0.0, 0.14, 0.31, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 712 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 713 color.</summary>
    Public Shared ReadOnly Property PANTONE713() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.19, 0.41, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 713 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 714 color.</summary>
    Public Shared ReadOnly Property PANTONE714() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.27, 0.55, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 714 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 715 color.</summary>
    Public Shared ReadOnly Property PANTONE715() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 2, a tint of 0.5 scales by 0.25 and gives
                ' {0.0, 0.09, 0.1775, 0.0}.
                .C1 = New Single() {0.0, 0.36, 0.71, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 715 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 716 color.</summary>
    Public Shared ReadOnly Property PANTONE716() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.45, 0.91, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 716 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 717 color.</summary>
    Public Shared ReadOnly Property PANTONE717() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' Here it is the third component that sits at the 1.0 ceiling, as the second does
                ' at 711. Further entries in this run can only change the second and fourth
                ' components.
                .C1 = New Single() {0.0, 0.53, 1.0, 0.02}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 717 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 718 color.</summary>
    Public Shared ReadOnly Property PANTONE718() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' Both 717 and 718 hold 1.0 in the third component, so they differ only in the
                ' second (0.53 against 0.56) and the fourth (0.02 against 0.08).
                .C1 = New Single() {0.0, 0.56, 1.0, 0.08}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 718 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 719 color.</summary>
    Public Shared ReadOnly Property PANTONE719() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' A new run starts here and ends at 725. The third component rises 0.25, 0.36,
                ' 0.52, 0.76, 0.97, 1.0, 1.0. The fourth goes 0.0, 0.01, 0.03, 0.09, 0.17, 0.36,
                ' 0.48.
                .C1 = New Single() {0.0, 0.1, 0.25, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 719 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 720 color.</summary>
    Public Shared ReadOnly Property PANTONE720() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.15, 0.36, 0.01}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 720 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 721 color.</summary>
    Public Shared ReadOnly Property PANTONE721() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.24, 0.52, 0.03}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 721 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 722 color.</summary>
    Public Shared ReadOnly Property PANTONE722() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.5 gives {0.0, 0.18, 0.38,
                ' 0.045}.
                .C1 = New Single() {0.0, 0.36, 0.76, 0.09}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 722 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 723 color.</summary>
    Public Shared ReadOnly Property PANTONE723() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.43, 0.97, 0.17}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 723 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 724 color.</summary>
    Public Shared ReadOnly Property PANTONE724() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.51, 1.0, 0.36}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 724 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 725 color.</summary>
    Public Shared ReadOnly Property PANTONE725() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.53, 1.0, 0.48}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 725 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 726 color.</summary>
    Public Shared ReadOnly Property PANTONE726() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The last three-digit run starts here and ends at 732. Across it, the second
                ' component goes from 0.08 to 0.55, the third from 0.23 to 1.0, and the fourth
                ' from 0.02 to 0.64.
                .C1 = New Single() {0.0, 0.08, 0.23, 0.02}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 726 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 727 color.</summary>
    Public Shared ReadOnly Property PANTONE727() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.15, 0.34, 0.05}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 727 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 728 color.</summary>
    Public Shared ReadOnly Property PANTONE728() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.21, 0.48, 0.1}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 728 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 729 color.</summary>
    Public Shared ReadOnly Property PANTONE729() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.4 gives {0.0, 0.124, 0.248,
                ' 0.072}.
                .C1 = New Single() {0.0, 0.31, 0.62, 0.18}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 729 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 730 color.</summary>
    Public Shared ReadOnly Property PANTONE730() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.38, 0.78, 0.29}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 730 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 731 color.</summary>
    Public Shared ReadOnly Property PANTONE731() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                .C1 = New Single() {0.0, 0.52, 1.0, 0.54}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 731 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 732 color.</summary>
    Public Shared ReadOnly Property PANTONE732() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The fourth component here, 0.64, is the largest fourth value in this file. The
                ' next largest are 0.59 at 690 and 0.54 at 731.
                .C1 = New Single() {0.0, 0.55, 1.0, 0.64}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 732 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 7401 color.</summary>
    Public Shared ReadOnly Property PANTONE7401() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The four-digit entries 7401 to 7403 follow 732 in the file. Their second
                ' component goes 0.04, 0.06, 0.1 and their third goes 0.18, 0.3, 0.5, with the
                ' first and fourth at 0.0 throughout.
                .C1 = New Single() {0.0, 0.04, 0.18, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            ' The colorant keeps the same "PANTONE nnnn C" form as the three-digit entries.
            ' Anything that looks colours up by ink name depends on that exact spelling, including
            ' the space before the trailing C.
            c.Colorant = "PANTONE 7401 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 7402 color.</summary>
    Public Shared ReadOnly Property PANTONE7402() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' With C0 of zero and an exponent of 1, a tint of 0.5 gives {0.0, 0.03, 0.15,
                ' 0.0}.
                .C1 = New Single() {0.0, 0.06, 0.3, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 7402 C"
            c.TintTransform = tintFunction
            Return New PDFPantoneColor(c)
        End Get
    End Property

    ''' <summary>The PANTONE 7403 color.</summary>
    Public Shared ReadOnly Property PANTONE7403() As PDFPantoneColor
        Get
            Dim tintFunction As New Functions.PDFType2Function(True)
            With tintFunction
                ' The literal 0.5 has an exact Single form, unlike 0.1 in the same array. This
                ' third component is therefore stored exactly as written.
                .C1 = New Single() {0.0, 0.1, 0.5, 0.0}
            End With
            Dim c As New PDFSeparationColorSpace
            c.Colorant = "PANTONE 7403 C"
            c.TintTransform = tintFunction
            ' This is the last getter in the file. Like every other one, it returns a new color
            ' that shares no colour space or tint function with any earlier read.
            Return New PDFPantoneColor(c)
        End Get
    End Property
End Class
End Namespace
