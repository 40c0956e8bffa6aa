Option Strict On
Option Explicit On

Namespace GARSALIX.Components.PDF4NET
End Namespace

Namespace GARSALIX.Components.PDF4NET.Actions
End Namespace

Namespace GARSALIX.Components.PDF4NET.Annotations
End Namespace

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
End Namespace

Namespace GARSALIX.Components.PDF4NET.Functions
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Barcodes
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts
End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
End Namespace

Namespace GARSALIX.Components.PDF4NET.PDFFile
End Namespace
