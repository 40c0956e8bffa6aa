Imports GARSALIX.Components.PDF4NET.Graphics.Text
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts

Namespace GARSALIX.Components.PDF4NET.Graphics.Shapes
    ''' <summary>
    ''' Represents various format options of the chars that matched the specifed text.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFTextFormatOptions

#Region "Internal fields."

        ''' <summary>
        ''' A plain settings holder. No setter checks its range, so negative spacing or indent and
        ''' any angle are stored as given.
        ''' </summary>
        Protected lineSpacingValue As Single = 0
        ''' <summary>
        ''' False unless set.
        ''' </summary>
        Protected breakLongWordsValue As Boolean
        ''' <summary>
        ''' Glyph clipping unless set.
        ''' </summary>
        Private clipTextValue As ClipText = ClipText.ClipGlyphs
        ''' <summary>
        ''' In degrees, matching the Orientation property. 0 means unrotated.
        ''' </summary>
        Private orientationValue As Single = 0 ' in degrees
        ''' <summary>
        ''' Top-left alignment unless set.
        ''' </summary>
        Private alignValue As TextAlign = TextAlign.TopLeft
        ''' <summary>
        ''' 0 unless set.
        ''' </summary>
        Private firstLineIndentValue As Single
        ''' <summary>
        ''' Blanks and tabs are removed unless this is set.
        ''' </summary>
        Private keepWhiteSpacesValue As Boolean = False

#End Region

#Region "Public properties"
        Public Property LineSpacing() As Single
            Get
                Return Me.lineSpacingValue
            End Get
            Set(ByVal Value As Single)
                Me.lineSpacingValue = Value
            End Set
        End Property

        Public Property BreakLongWords() As Boolean
            Get
                Return Me.breakLongWordsValue
            End Get
            Set(ByVal Value As Boolean)
                Me.breakLongWordsValue = Value
            End Set
        End Property

        Public Property ClipText() As ClipText
            Get
                Return Me.clipTextValue
            End Get
            Set(ByVal Value As ClipText)
                Me.clipTextValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the orientation of the text string (in degrees).
        ''' </summary>
        Public Property Orientation() As Single
            Get
                Return Me.orientationValue
            End Get
            Set(ByVal Value As Single)
                Me.orientationValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the alignment of the text in the pdfText.
        ''' </summary>
        Public Property Align() As TextAlign
            Get
                Return Me.alignValue
            End Get
            Set(ByVal Value As TextAlign)
                Me.alignValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the indent of the first line of a new paragraph.
        ''' </summary>
        Public Property FirstLineIndent() As Single
            Get
                Return Me.firstLineIndentValue
            End Get
            Set(ByVal Value As Single)
                Me.firstLineIndentValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Indicates if to parse a string keeping the white spaces ( blanks and tabs)
        ''' or to remove them.
        ''' </summary>
        Public Property KeepWhiteSpaces() As Boolean
            Get
                Return Me.keepWhiteSpacesValue
            End Get
            Set(ByVal Value As Boolean)
                Me.keepWhiteSpacesValue = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
