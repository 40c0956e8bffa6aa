Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Graphics

    ''' <summary>
    ''' Represents a font that can be used to write text or text comments inside a PDF file.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFFont
        Inherits PDFObject


        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFFont" /> class.
        ''' </summary>
        ''' <remarks>It will intialize a Helvetica font with a 10 font size.</remarks>
        Public Sub New()
            ' Every CJKFont constructor implicitly calls this constructor first. So the overridden
            ' FontDefinition getter is read here, and in the chained constructor, before the CJK
            ' face and size are assigned. Those reads see the default CJK face and Helvetica at
            ' size 10.
            Me.New(FontFace.Helvetica, 10)

            Dim fontProperties As pdf4net_symbol00005.pdf4net_symbol000041

            ' After the chained call the definition is already set, so this branch builds the
            ' metrics again from that same definition.
            If Me.FontDefinition IsNot Nothing Then
                fontProperties = Me.FontDefinition.FontDescriptor
            Else
                definition = Me.CreateFontData(Me.FontIndex)
                fontProperties = definition.FontDescriptor
            End If

            Me.fontMetrics = New Fonts.PDFFontMetrics(fontProperties)
        End Sub

        ''' <overloads>Initializes a new instance of the <see cref="PDFFont" /> class.</overloads>
        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFFont" /> class with the given font face and size.
        ''' </summary>
        Public Sub New(ByVal fontFace As FontFace, ByVal size As Single)
            ' chosen PDF4NET font
            Me.size_Renamed = size
            Me.fontFace_Renamed = fontFace
            Me.italic_Renamed = False
            Me.bold_Renamed = False
            Me.underline_Renamed = False
            Me.strikethrough_Renamed = False
            Me.overline_Renamed = False

            Dim fontProperties As pdf4net_symbol00005.pdf4net_symbol000041

            ' For a plain PDFFont the field is still Nothing on first construction, so
            ' CreateFontData runs. A derived class that overrides FontDefinition supplies its own
            ' value.
            If Me.FontDefinition IsNot Nothing Then
                fontProperties = Me.FontDefinition.FontDescriptor
            Else
                ' This assigns the field, not the property, so a derived setter is not involved.
                definition = Me.CreateFontData(Me.FontIndex)
                fontProperties = definition.FontDescriptor
            End If

            ' Metrics are built from the descriptor the same way in every place: the constructors,
            ' Bold, Italic and RefreshMetrics.
            Me.fontMetrics = New Fonts.PDFFontMetrics(fontProperties)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFFont" /> class from a font name;
        ''' unknown names default to Helvetica.
        ''' </summary>
        Friend Sub New(ByVal fontName As String, ByVal size As Single)

            ' chosen PDF4NET font
            Dim face As FontFace = FontFace.Helvetica

            ' A Nothing name throws NullReferenceException here. Matching is by substring on the
            ' lowercased name.
            fontName = fontName.ToLower()
            ' The checks run in this order and the first match wins. For example,
            ' "Helvetica-BoldOblique" becomes Helvetica with bold and italic set, which is index
            ' 3. A name matching none of them falls back to Helvetica.
            If fontName.IndexOf("helvetica") <> -1 Then
                face = FontFace.Helvetica
            Else
                If fontName.IndexOf("times") <> -1 Then
                    face = FontFace.TimesRoman
                Else
                    If fontName.IndexOf("courier") <> -1 Then
                        face = FontFace.Courier
                    Else
                        If fontName.IndexOf("zapfdingbats") <> -1 Then
                            face = FontFace.ZapfDingbats
                        Else
                            If fontName.IndexOf("symbol") <> -1 Then
                                face = FontFace.Symbol
                            Else
                                face = FontFace.Helvetica
                            End If
                        End If
                    End If
                End If
            End If

            Me.size_Renamed = size
            Me.fontFace_Renamed = face

            ' "oblique" is accepted as well as "italic", so names such as "Courier-Oblique" also
            ' set italic.
            Me.italic_Renamed = (fontName.IndexOf("italic") <> -1 OrElse fontName.IndexOf("oblique") <> -1)
            Me.bold_Renamed = (fontName.IndexOf("bold") <> -1)
            Me.underline_Renamed = False
            Me.strikethrough_Renamed = False
            Me.overline_Renamed = False

            ' This must come after the face, bold and italic fields are set, because FontIndex
            ' reads all three.
            Me.definition = Me.CreateFontData(Me.FontIndex)
            Dim fontProperties As pdf4net_symbol00005.pdf4net_symbol000041 = Me.FontDefinition.FontDescriptor

            Me.fontMetrics = New Fonts.PDFFontMetrics(fontProperties)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="PDFFont" /> class.
        ''' </summary>
        ''' <param name="font">The font to be copied.</param>
        Public Sub New(ByVal font As PDFFont)
            ' The fields are assigned directly, so the Bold and Italic setters do not rebuild the
            ' definition once per flag.
            Me.size_Renamed = font.Size
            Me.fontFace_Renamed = font.FontFace
            Me.italic_Renamed = font.Italic
            Me.bold_Renamed = font.Bold
            Me.underline_Renamed = font.Underline
            Me.strikethrough_Renamed = font.Strikethrough
            Me.overline_Renamed = font.Overline

            ' This takes the source font's definition instead of calling CreateFontData, then
            ' rebuilds the metrics from it. A Nothing source throws at the first line of the
            ' constructor.
            Me.definition = font.FontDefinition
            Dim fontProperties As pdf4net_symbol00005.pdf4net_symbol000041 = Me.FontDefinition.FontDescriptor
            Me.fontMetrics = New Fonts.PDFFontMetrics(fontProperties)
        End Sub


        Friend Overridable Property FontDefinition() As pdf4net_symbol00004.pdf4net_symbol000021
            Get
                Return definition
            End Get
            Set(ByVal value As pdf4net_symbol00004.pdf4net_symbol000021)
                definition = value
            End Set
        End Property

        ''' <summary>
        ''' Constructors and setters write this field directly, bypassing the property.
        ''' </summary>
        Friend definition As pdf4net_symbol00004.pdf4net_symbol000021

        ''' <summary>
        ''' Gets the font metrics to be used for text measurement.
        ''' </summary>
        Public ReadOnly Property Metrics() As Fonts.PDFFontMetrics
            Get
                Return Me.fontMetrics
            End Get
        End Property

        Protected fontMetrics As Fonts.PDFFontMetrics


        ''' <summary>
        ''' Gets or sets the encoding applied to the font.
        ''' </summary>
        Friend Property EncodingName() As String
            Get
                Return Me.fontEncoding
            End Get
            Set(ByVal value As String)
                Me.fontEncoding = value
            End Set
        End Property

        ''' <summary>
        ''' The stored value keeps its leading slash, so it is already a PDF name token.
        ''' </summary>
        Protected fontEncoding As String = "/WinAnsiEncoding"

        ''' <summary>
        ''' Gets or sets the font face to be applied on the text.
        ''' </summary>
        Public Property FontFace() As FontFace
            Get
                Return fontFace_Renamed
            End Get
            Set(ByVal value As FontFace)
                fontFace_Renamed = value
            End Set

        End Property

        Protected fontFace_Renamed As FontFace

        ''' <summary>
        ''' Gets or sets the font size to be applied to the text.
        ''' </summary>
        Public Property Size() As Single
            Get
                Return size_Renamed
            End Get
            Set(ByVal value As Single)
                size_Renamed = value
            End Set
        End Property

        Protected size_Renamed As Single

        ''' <summary>
        ''' Gets the text angle orientation if set.
        ''' </summary>
        Friend Property TextOrientation() As Single
            Get
                Return Me.orientation
            End Get
            Set(ByVal value As Single)
                Me.orientation = value
            End Set
        End Property

        Protected orientation As Single

        ''' <summary>
        ''' Gets or sets a value indicating whether the font applied to the text is bold.
        ''' </summary>
        Public Overridable Property Bold() As Boolean
            Get
                Return bold_Renamed
            End Get
            Set(ByVal value As Boolean)
                ' The definition and metrics are rebuilt only when the value actually changes, so
                ' that widths measured afterwards use the bold variant.
                If (value <> bold_Renamed) Then
                    bold_Renamed = value
                    Me.definition = Me.CreateFontData(Me.FontIndex)
                    Dim fontProperties As pdf4net_symbol00005.pdf4net_symbol000041 = Me.definition.FontDescriptor
                    Me.fontMetrics = New Fonts.PDFFontMetrics(fontProperties)
                End If
            End Set
        End Property

        Protected bold_Renamed As Boolean

        ''' <summary>
        ''' Gets or sets a value indicating whether the font applied to the text is italic.
        ''' </summary>
        Public Overridable Property Italic() As Boolean
            Get
                Return italic_Renamed
            End Get
            Set(ByVal value As Boolean)
                ' The definition and metrics are rebuilt only when the value actually changes, so
                ' that widths measured afterwards use the italic variant.
                If (value <> italic_Renamed) Then
                    italic_Renamed = value
                    Me.definition = Me.CreateFontData(Me.FontIndex)
                    Dim fontProperties As pdf4net_symbol00005.pdf4net_symbol000041 = Me.definition.FontDescriptor
                    Me.fontMetrics = New Fonts.PDFFontMetrics(fontProperties)
                End If
            End Set
        End Property

        Protected italic_Renamed As Boolean

        ''' <summary>
        ''' Gets or sets a value indicating whether the text is underline.
        ''' </summary>
        Public Property Underline() As Boolean
            Get
                Return underline_Renamed
            End Get
            Set(ByVal value As Boolean)
                ' Underline, strikethrough and overline do not touch the definition or the
                ' metrics, so they never change measured widths.
                underline_Renamed = value
            End Set

        End Property

        Protected underline_Renamed As Boolean

        ''' <summary>
        ''' Gets or sets a value indicating whether the text is strikethough.
        ''' </summary>
        Public Property Strikethrough() As Boolean
            Get
                Return strikethrough_Renamed
            End Get
            Set(ByVal value As Boolean)
                strikethrough_Renamed = value
            End Set

        End Property

        Protected strikethrough_Renamed As Boolean

        ''' <summary>
        ''' Gets or sets a value indicating whether the text is overline.
        ''' </summary>
        Public Property Overline() As Boolean
            Get
                Return overline_Renamed
            End Get
            Set(ByVal value As Boolean)
                overline_Renamed = value
            End Set

        End Property

        Protected overline_Renamed As Boolean

        ''' <summary>
        ''' Gets the index of the standard font that matches the font face and style.
        ''' </summary>
        Friend ReadOnly Property FontIndex() As Integer
            Get
                ' Each standard face takes four consecutive slots: base, then +1 bold, +2 italic,
                ' +3 bold italic. For example, Courier bold italic gives 8 + 3 = 11. Symbol and
                ' ZapfDingbats ignore style and always give 12 and 13. Any other face leaves -1,
                ' which is passed on unchanged to CreateFontData.
                Dim res As Integer = -1
                If Me.FontFace = FontFace.Helvetica Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 3
                    ElseIf Me.Bold Then
                        res = 1
                    ElseIf Me.Italic Then
                        res = 2
                    Else
                        res = 0
                    End If
                End If


                If Me.FontFace = FontFace.TimesRoman Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 7
                    ElseIf Me.Bold Then
                        res = 5
                    ElseIf Me.Italic Then
                        res = 6
                    Else
                        res = 4
                    End If
                End If

                If Me.FontFace = FontFace.Courier Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 11
                    ElseIf Me.Bold Then
                        res = 9
                    ElseIf Me.Italic Then
                        res = 10
                    Else
                        res = 8
                    End If
                End If

                If Me.FontFace = FontFace.Symbol Then
                    res = 12
                End If

                If Me.FontFace = FontFace.ZapfDingbats Then
                    res = 13
                End If

                Return res
            End Get
        End Property

        ''' <summary>
        ''' Each call returns a new instance built from the values of rn(num), so every font holds
        ''' its own definition object. The full byte range, 0 to 255, is passed in the middle
        ''' arguments.
        ''' </summary>
        Private Function CreateFontData(ByVal num As Integer) As pdf4net_symbol00004.pdf4net_symbol000021
            Dim sd As pdf4net_symbol00004.pdf4net_symbol000021 = pdf4net_symbol00010.pdf4net_symbol000061.rn(num)
            Return New pdf4net_symbol00004.pdf4net_symbol000021(sd.FontType, sd.BaseFont, Byte.MinValue, Byte.MaxValue, "", sd.FontEncoding, sd.FontDescriptor, sd.FontID)
        End Function


        ''' <summary>
        ''' This rebuilds the definition and metrics from the current face and style. Setting
        ''' FontFace or Size does not do this on its own.
        ''' </summary>
        Friend Sub RefreshMetrics()
            Me.definition = Me.CreateFontData(Me.FontIndex)
            Dim sd As pdf4net_symbol00005.pdf4net_symbol000041 = Me.definition.FontDescriptor
            Me.fontMetrics = New Fonts.PDFFontMetrics(sd)
        End Sub

        ''' <summary>
        ''' Each PDF delimiter, plus the space and the percent sign, becomes "#" followed by its
        ''' two-digit hex code, so "My Font" becomes "My#20Font". No replacement produces a
        ''' character that a later one rewrites, so the order of the calls does not matter. All
        ''' other characters pass through unchanged.
        ''' </summary>
        Friend Function EscapeName(ByVal lin As String) As String

            Dim re As String = lin
            re = re.Replace("(", "#28")
            re = re.Replace(")", "#29")
            re = re.Replace("[", "#5B")
            re = re.Replace("]", "#5D")
            re = re.Replace("<", "#3C")
            re = re.Replace(">", "#3E")
            re = re.Replace("{", "#7B")
            re = re.Replace("}", "#7D")
            re = re.Replace("/", "#2F")
            re = re.Replace("%", "#25")
            re = re.Replace(" ", "#20")

            Return re
        End Function


        ''' <summary>
        ''' Gets the width of the specified text.
        ''' </summary>
        ''' <param name="text">The test for which to measure the width.</param>
        Public Overridable Function MeasureString(ByVal text As String) As Single
            Return pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00001(Me, text)
        End Function

        ''' <summary>
        ''' Returns the width of the specified char character for the current font.
        ''' </summary>
        Public Overridable Function GetCharWidth(ByVal charCode As Char) As Single
            Return pdf4net_symbol00010.pdf4net_symbol000061.pdf4net_symbol00001(Me, charCode)
        End Function

        ''' <summary>
        ''' Assigns the current object to the id of the first page and 
        ''' its direct dependencies.
        ''' </summary>
        ''' <param name="firstPageID">The id of the first page.</param>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)

            ' The definition can be Nothing, so it is only tagged with the first page when
            ' present.
            If Me.FontDefinition IsNot Nothing Then
                Me.FontDefinition.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        ''' <summary>
        ''' Serializes the object to the pdf stream.
        ''' </summary>
        ''' <param name="doc">The document to which belongs the object.</param>
        ''' <param name="pdfStream">The stream where the object must be serialized.</param>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

            ' When IsSaved is true, neither the base call nor the offset record happens, so this
            ' path never writes the object twice.
            If Me.IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim objectToStream As StringBuilder = New StringBuilder()

            ' An empty encoding name leaves /Encoding out of the dictionary. The two formats
            ' differ only in that entry.
            If Me.FontDefinition.FontEncoding = "" Then
                objectToStream.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Font" & vbLf & "/Subtype /{1}" & vbLf & "/BaseFont /{2}" & vbLf & "/Name /{3}" & vbLf & ">>" & vbLf & "endobj" & vbLf, objectID, "Type1", Me.FontDefinition.BaseFont, Me.FontDefinition.FontID)
            Else
                objectToStream.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /Font" & vbLf & "/Subtype /{1}" & vbLf & "/BaseFont /{2}" & vbLf & "/Encoding /{3}" & vbLf & "/Name /{4}" & vbLf & ">>" & vbLf & "endobj" & vbLf, objectID, "Type1", Me.FontDefinition.BaseFont, Me.FontDefinition.FontEncoding, Me.FontDefinition.FontID)
            End If

            ' The start position is taken after MyBase.SaveObject, so anything the base writes is
            ' not counted in the recorded length.
            Dim calculatedOffset As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, objectToStream)

            Dim endOffset As Long = pdfStream.Position

            ' The recorded value is the byte count of this dictionary alone. For example,
            ' positions 1000 and 1120 record 120 against objectID.
            doc.UpdateCrossRefList(objectID, endOffset - calculatedOffset)
        End Sub
    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts

    ''' <summary>
    ''' Represents a Chinese, Japanese and Korean font that can be used to write text or text comments inside a PDF file.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class CJKFont
        Inherits PDFFont

        ''' <overloads>Initializes a new instance of the <see cref="CJKFont" /> class.</overloads>
        ''' <summary>
        ''' Initializes a new instance of the <see cref="CJKFont" /> class.
        ''' </summary>
        Public Sub New(ByVal cjkFontFace As CJKFontFace, ByVal size As Single)

            ' The face is assigned before FontDefinition is read, because the getter hands this
            ' instance to dwt. Bold and italic remain false, as left by the base constructor.
            Me.cjkFace = cjkFontFace
            Me.size_Renamed = size

            ' This is a fresh read of the overridden getter. The base constructor's metrics, built
            ' with the default face, are replaced here.
            Dim fontProperties As pdf4net_symbol00004.pdf4net_symbol000021 = Me.FontDefinition

            Me.fontMetrics = New PDFFontMetrics(fontProperties.FontDescriptor)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="CJKFont" /> class.
        ''' </summary>
        ''' <param name="font">The font to be copied.</param>
        Public Sub New(ByVal font As CJKFont)

            ' The style flags are copied through the fields. The definition is not copied; the
            ' getter derives it from this instance once the face and flags are set.
            Me.size_Renamed = font.Size
            Me.cjkFace = font.CJKFontFace
            Me.italic_Renamed = font.Italic
            Me.bold_Renamed = font.Bold
            Me.underline_Renamed = font.Underline
            Me.strikethrough_Renamed = font.Strikethrough
            Me.overline_Renamed = font.Overline

            Dim fontProperties As pdf4net_symbol00004.pdf4net_symbol000021 = Me.FontDefinition

            Me.fontMetrics = New PDFFontMetrics(fontProperties.FontDescriptor)
        End Sub

        Public Property CJKFontFace() As CJKFontFace
            Get
                Return cjkFace
            End Get
            Set(ByVal value As CJKFontFace)
                cjkFace = value
            End Set

        End Property

        Private cjkFace As CJKFontFace

        ''' <summary>
        ''' Gets or sets a value indicating whether the font applied to the text is bold.
        ''' </summary>
        Public Overrides Property Bold() As Boolean
            Get
                ' Unlike the base class, changing bold here does not rebuild the definition or the
                ' metrics.
                Return bold_Renamed
            End Get
            Set(ByVal value As Boolean)
                bold_Renamed = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a value indicating whether the font applied to the text is italic.
        ''' </summary>
        Public Overrides Property Italic() As Boolean
            Get
                ' Unlike the base class, changing italic here does not rebuild the definition or
                ' the metrics.
                Return italic_Renamed
            End Get
            Set(ByVal value As Boolean)
                italic_Renamed = value
            End Set
        End Property

        ''' <summary>
        ''' For a CJKFont this holds whatever the implicit base constructor left, which is
        ''' Helvetica, because neither CJK constructor assigns it.
        ''' </summary>
        Private Property BaseFontFace() As FontFace
            Get
                Return Me.fontFace_Renamed
            End Get
            Set(ByVal value As FontFace)
                Me.fontFace_Renamed = value
            End Set
        End Property


        ''' <summary>
        ''' This is Shadows rather than Overrides. Code typed as PDFFont, including the base
        ''' constructors, the Bold and Italic setters and RefreshMetrics, still gets the
        ''' standard-font index. Only references typed as CJKFont reach this version.
        ''' </summary>
        Friend Shadows ReadOnly Property FontIndex() As Integer
            Get
                ' Indexes use the same four-slot layout as the standard fonts: the face base plus
                ' 1 for bold, 2 for italic and 3 for both. For example,
                ' HanyangSystemsShinMyeongJoMedium in bold italic gives 12 + 3 = 15. A face not
                ' listed here returns -1.
                Dim res As Integer = -1
                If Me.CJKFontFace = CJKFontFace.HeiseiKakuGothicW5 Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 3
                    ElseIf Me.Bold Then
                        res = 1
                    ElseIf Me.Italic Then
                        res = 2
                    Else
                        res = 0
                    End If
                End If

                If Me.CJKFontFace = CJKFontFace.HeiseiMinchoW3 Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 7
                    ElseIf Me.Bold Then
                        res = 5
                    ElseIf Me.Italic Then
                        res = 6
                    Else
                        res = 4
                    End If
                End If


                If Me.CJKFontFace = CJKFontFace.HanyangSystemsGothicMedium Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 11
                    ElseIf Me.Bold Then
                        res = 9
                    ElseIf Me.Italic Then
                        res = 10
                    Else
                        res = 8
                    End If
                End If

                If Me.CJKFontFace = CJKFontFace.HanyangSystemsShinMyeongJoMedium Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 15
                    ElseIf Me.Bold Then
                        res = 13
                    ElseIf Me.Italic Then
                        res = 14
                    Else
                        res = 12
                    End If
                End If

                If Me.CJKFontFace = CJKFontFace.MonotypeHeiMedium Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 19
                    ElseIf Me.Bold Then
                        res = 17
                    ElseIf Me.Italic Then
                        res = 18
                    Else
                        res = 16
                    End If
                End If

                If Me.CJKFontFace = CJKFontFace.MonotypeSungLight Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 23
                    ElseIf Me.Bold Then
                        res = 21
                    ElseIf Me.Italic Then
                        res = 22
                    Else
                        res = 20
                    End If
                End If

                If Me.CJKFontFace = CJKFontFace.SinoTypeSongLight Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 27
                    ElseIf Me.Bold Then
                        res = 25
                    ElseIf Me.Italic Then
                        res = 26
                    Else
                        res = 24
                    End If
                End If

                If Me.CJKFontFace = CJKFontFace.KozMinProVIRegular Then
                    If Me.Bold AndAlso Me.Italic Then
                        res = 31
                    ElseIf Me.Bold Then
                        res = 29
                    ElseIf Me.Italic Then
                        res = 30
                    Else
                        res = 28
                    End If
                End If

                Return res
            End Get
        End Property


        ''' <summary>
        ''' The definition is computed from this instance through dwt on every read, not stored.
        ''' Assignments through this property have no effect, and writes to the definition field do
        ''' not change what this getter returns.
        ''' </summary>
        Friend Overrides Property FontDefinition() As pdf4net_symbol00004.pdf4net_symbol000021
            Get
                Return pdf4net_symbol00010.pdf4net_symbol000061.dwt(Me)
            End Get
            Set(ByVal value As pdf4net_symbol00004.pdf4net_symbol000021)

            End Set
        End Property



        ''' <summary>
        ''' Any code below 256, negative codes included, gets 500, and everything else gets 1000.
        ''' For example, two Latin letters and one ideograph sum to 500 + 500 + 1000 = 2000.
        ''' </summary>
        Friend Function GetCJKCharWidth(ByVal c As Integer) As Single
            If c < 256 Then
                Return 500
            End If

            Return 1000
        End Function


    End Class

End Namespace
