' Supplies a run of named spot colors as shared read-only properties, each building its color from
' scratch on every read. Every getter follows the same steps: create a Type 2 (exponential
' interpolation) function, set its C1 endpoint to four fixed values, attach that function as the
' tint transform of a new separation color space named by the colorant string, and wrap the space
' in a PDFPantoneColor. The properties share no state with each other or across reads, since each
' read constructs new objects. The only data that differ between properties are the colorant
' string and the four C1 values.
#Region "Imports directives"
Imports System
Imports System.Drawing
Imports GARSALIX.Components.PDF4NET.IO
Imports GARSALIX.Components.PDF4NET.Graphics.Patterns
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.PDFObjects
Imports GARSALIX.Components.PDF4NET.Graphics.Shadings
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.Functions
#End Region

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
	Partial Public Class PDFPantoneColor
		Inherits PDFSeparationColor

		''' <summary>
		''' Gets a Pantone 1945 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE1945() As PDFPantoneColor
			Get
				' Under the PDF Type 2 function, the single tint input t is mapped to C0 + t^N ×
				' (C1 − C0) for each output. At t = 1 the output is exactly C1 whatever C0 and N
				' are, because 1 raised to any power is 1.
				Dim [function] As New PDFType2Function(True)
				' C1 has four entries, so the function produces four outputs, and the alternate
				' space it feeds must take four components. With C0 at zeros and N = 1, a 0.5 tint
				' of this color gives {0, 0.5, 0.28, 0.095}, each entry halved.
				[function].C1 = New Single() {0, 1, 0.56F, 0.19F}
				' The separation space starts empty and is filled by the next two assignments.
				' Both are set before the space is handed to the constructor below, so the color
				' receives a complete space.
				Dim sp As New PDFSeparationColorSpace()
				' The colorant string becomes the separation's name in output. A device that has a
				' colorant with exactly this spelling and spacing prints it directly; otherwise
				' the tint transform is used instead.
				sp.Colorant = "PANTONE 1945 C"
				' The tint transform is what renderers fall back on when they have no colorant
				' named by Colorant, so without it the color would have no alternate appearance.
				sp.TintTransform = [function]
				' A new PDFPantoneColor is constructed on every read, so two reads of the same
				' property return distinct instances that hold equal values.
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 1955 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE1955() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This color keeps the same second entry as 1945, at 1. The third entry rises from
				' 0.56 to 0.6 and the fourth nearly doubles from 0.19 to 0.37, so at full tint
				' this color yields the larger fourth output.
				[function].C1 = New Single() {0, 1, 0.6F, 0.37F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 1955 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 196 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE196() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Only the second and third entries are nonzero here (0.25 and 0.04). The first
				' and fourth outputs stay at their C0 values at every tint, since C0 + t^N × (C1 −
				' C0) does not move when C1 equals C0.
				[function].C1 = New Single() {0, 0.25F, 0.04F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 196 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 197 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE197() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Values climb along 196, 197, 198 and 199: the second entry goes 0.25, 0.45,
				' 0.78, 1 and the third goes 0.04, 0.1, 0.33, 0.62, with the fourth kept at 0
				' throughout.
				[function].C1 = New Single() {0, 0.45F, 0.1F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 197 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 198 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE198() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.78F, 0.33F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 198 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 199 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE199() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.62F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 199 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 200 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE200() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This matches 199 in the first three slots, except that 0.62 becomes 0.63. The
				' added 0.12 in the fourth slot is what separates the two colors at any nonzero
				' tint.
				[function].C1 = New Single() {0, 1, 0.63F, 0.12F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 200 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 201 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE201() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 201 and 202 keep 1 and about 0.6 in the middle slots and differ mainly in
				' the fourth slot: 0.29 here and 0.43 next. With C0 at zeros and N = 1, a 0.5 tint
				' gives 0.145 versus 0.215 there.
				[function].C1 = New Single() {0, 1, 0.63F, 0.29F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 201 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 202 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE202() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.61F, 0.43F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 202 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 203 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE203() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 203, 204 and 205 keep a small third entry (0.03, 0.03, 0.09) while the
				' second climbs 0.34, 0.58, 0.84. A zero fourth entry keeps all three from adding
				' any fourth output.
				[function].C1 = New Single() {0, 0.34F, 0.03F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 203 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 204 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE204() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.58F, 0.03F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 204 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 205 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE205() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.84F, 0.09F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 205 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 206 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE206() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 206 to 209 keep the second slot at 1 and the third between 0.34 and 0.43,
				' while the fourth slot moves through 0.03, 0.19, 0.37 and 0.53.
				[function].C1 = New Single() {0, 1, 0.38F, 0.03F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 206 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 207 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE207() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.43F, 0.19F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 207 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 208 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE208() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.36F, 0.37F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 208 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 209 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE209() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' With C0 at zeros and N = 1, a 0.4 tint of this color gives {0, 0.4, 0.136,
				' 0.212}, because every entry is scaled by the same factor.
				[function].C1 = New Single() {0, 1, 0.34F, 0.53F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 209 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 210 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE210() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 210 to 213 again keep the fourth entry at 0. The second entry rises 0.39,
				' 0.55, 0.72, 0.95 and the third rises 0.06, 0.08, 0.11, 0.27.
				[function].C1 = New Single() {0, 0.39F, 0.06F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 210 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 211 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE211() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.55F, 0.08F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 211 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 212 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE212() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.72F, 0.11F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 212 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 213 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE213() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.95F, 0.27F, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 213 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 214 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE214() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 214, 215 and 216 return to a saturated second slot. Color 216 is the only
				' one of the three whose second entry is 0.95 rather than 1, and it has the
				' largest fourth entry, 0.49.
				[function].C1 = New Single() {0, 1, 0.34F, 0.08F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 214 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 215 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE215() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.35F, 0.27F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 215 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 216 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE216() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 0.95F, 0.4F, 0.49F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 216 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 217 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE217() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This color has a single nonzero entry, 0.28 in the second slot, so at any tint
				' only the second output departs from its C0 value.
				[function].C1 = New Single() {0, 0.28F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 217 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 218 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE218() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This is the first color in the run with a nonzero first slot (0.02). A Single
				' literal such as 0.02F is not an exact binary fraction, so the stored value is
				' the nearest Single rather than exactly 0.02.
				[function].C1 = New Single() {0.02F, 0.61F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 218 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 219 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE219() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This color pairs 0.01 in the first slot with 0.88 in the second, and leaves the
				' third and fourth at 0.
				[function].C1 = New Single() {0.01F, 0.88F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 219 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 220 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE220() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 220, 221 and 222 keep the second slot at 1 with a small third entry
				' (0.13, 0.15, 0.1), while the fourth entry rises 0.17, 0.3, 0.59.
				[function].C1 = New Single() {0, 1, 0.13F, 0.17F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 220 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 221 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE221() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.15F, 0.3F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 221 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 222 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE222() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' At a tint of 1 this color reproduces {0, 1, 0.1, 0.59} exactly for any C0 and N.
				' Lower tints depend on both: with C0 at zeros and N = 1, a 0.5 tint gives {0,
				' 0.5, 0.05, 0.295}.
				[function].C1 = New Single() {0, 1, 0.1F, 0.59F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 222 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 223 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE223() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 223 to 226 use only the first two slots. The first goes 0, 0.01, 0.01, 0
				' and the second goes 0.46, 0.63, 0.83, 0.99.
				[function].C1 = New Single() {0, 0.46F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 223 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 224 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE224() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.01F, 0.63F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 224 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 225 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE225() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.01F, 0.83F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 225 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 226 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE226() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This color uses 0.99 rather than 1 in the second slot, so even at full tint its
				' second output stops just short of the value reached by the entries that are
				' saturated at 1.
				[function].C1 = New Single() {0, 0.99F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 226 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 227 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE227() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 227, 228 and 229 add a fourth entry of 0.19, 0.41 and 0.6 to a second
				' slot of 1, with small third entries of 0.07, 0.04 and 0.15.
				[function].C1 = New Single() {0, 1, 0.07F, 0.19F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 227 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 228 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE228() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.04F, 0.41F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 228 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 229 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE229() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0, 1, 0.15F, 0.6F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 229 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 230 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE230() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 230 to 233 climb through the second slot 0.34, 0.52, 0.67, 1, while the
				' first slot moves 0, 0.01, 0.03, 0.11. The third and fourth slots stay at 0.
				[function].C1 = New Single() {0, 0.34F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 230 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 231 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE231() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.01F, 0.52F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 231 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 232 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE232() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.03F, 0.67F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 232 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 233 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE233() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' This is the first color here with 1 in the second slot and 0 in both the third
				' and fourth. That leaves the first slot, 0.11, as its only other output.
				[function].C1 = New Single() {0.11F, 1, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 233 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 234 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE234() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 234 and 235 keep the second slot at 1 and add a fourth entry of 0.26 and
				' 0.4. Their first entries are 0.06 and 0.05.
				[function].C1 = New Single() {0.06F, 1, 0, 0.26F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 234 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 235 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE235() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.05F, 1, 0, 0.4F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 235 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 236 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE236() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 236 to 240 climb with zeros in slots three and four. The first slot goes
				' 0.01, 0.03, 0.06, 0.11, 0.18 and the second goes 0.3, 0.49, 0.63, 0.79, 0.94.
				[function].C1 = New Single() {0.01F, 0.3F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 236 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 237 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE237() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.03F, 0.49F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 237 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 238 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE238() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.06F, 0.63F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 238 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 239 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE239() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' With C0 at zeros and N = 1, a 0.25 tint of this color gives {0.0275, 0.1975, 0,
				' 0}.
				[function].C1 = New Single() {0.11F, 0.79F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 239 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 240 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE240() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.18F, 0.94F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 240 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 241 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE241() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 241 and 242 both saturate the second slot. This one adds 0.27 in the
				' first slot and 0.02 in the fourth, while 242 has 0.1 first and 0.49 fourth.
				[function].C1 = New Single() {0.27F, 1, 0, 0.02F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 241 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 242 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE242() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.1F, 1, 0, 0.49F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 242 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2365 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2365() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' The four-digit names 2365 to 2425 sit between 242 and 243 in the order of these
				' getters. The colorant string, not the property's position, is what names the
				' color in output.
				[function].C1 = New Single() {0.02F, 0.27F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2365 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2375 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2375() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 2365 to 2405 climb with zero third and fourth slots. The first slot goes
				' 0.02, 0.1, 0.19, 0.27, 0.34 and the second goes 0.27, 0.57, 0.79, 0.95, 1.
				[function].C1 = New Single() {0.1F, 0.57F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2375 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2385 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2385() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.19F, 0.79F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2385 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2395 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2395() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.27F, 0.95F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2395 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2405 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2405() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.34F, 1, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2405 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2415 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2415() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 2415 and 2425 keep the second slot at 1 and add a fourth entry of 0.08
				' and 0.26, alongside first entries of 0.33 and 0.37.
				[function].C1 = New Single() {0.33F, 1, 0, 0.08F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2415 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 2425 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE2425() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' With C0 at zeros and N = 1, a 0.5 tint of this color gives {0.185, 0.5, 0,
				' 0.13}.
				[function].C1 = New Single() {0.37F, 1, 0, 0.26F}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 2425 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 243 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE243() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				' Colors 243 and 244 hold light values. Their first entries are 0.05 and 0.09,
				' their second entries are 0.29 and 0.38, and their third and fourth are 0.
				[function].C1 = New Single() {0.05F, 0.29F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				sp.Colorant = "PANTONE 243 C"
				sp.TintTransform = [function]
				Return New PDFPantoneColor(sp)

			End Get
		End Property

		''' <summary>
		''' Gets a Pantone 244 C color.
		''' </summary>
		Public Shared ReadOnly Property PANTONE244() As PDFPantoneColor
			Get
				Dim [function] As New PDFType2Function(True)
				[function].C1 = New Single() {0.09F, 0.38F, 0, 0}
				Dim sp As New PDFSeparationColorSpace()
				' The property name and this literal are kept separately, so renaming the property
				' leaves the output name unchanged, and editing the string changes the name a
				' device matches against.
				sp.Colorant = "PANTONE 244 C"
				sp.TintTransform = [function]
				' As in every getter, each read returns a new object. A caller that needs this
				' color repeatedly can hold on to one instance instead of rebuilding the function
				' and the space each time.
				Return New PDFPantoneColor(sp)

			End Get
		End Property

	End Class 'PDFPantoneColor 
End Namespace
