Imports System.IO
Imports System.Text
Imports System.Globalization

Imports GARSALIX.Components.PDF4NET.Graphics

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' An ExtGState resource (ISO 32000-1, 8.4.5) of a page or form: transparency, blend mode
    ''' and overprint. Equal states share one resource.
    ''' </summary>
    Friend Class PDFGraphicState
        Inherits pdf4net_symbol00001.PDFExtGState

        Private m_transparency As PDFTransparency

        ''' <summary>
        ''' Fill and stroke opacity given as a PDFTransparency (0 transparent to 1 opaque); they
        ''' are written as /ca and /CA.
        ''' </summary>
        Friend Property Transparency() As PDFTransparency
            Get
                Return m_transparency
            End Get
            Set(ByVal value As PDFTransparency)
                m_transparency = value
            End Set
        End Property

        Friend Function IsEqualTo(ByVal other As PDFGraphicState) As Boolean
            Me.ApplyTransparency()
            other.ApplyTransparency()
            Return Me.IsEqual(other)
        End Function

        Friend ReadOnly Property ObjectBase() As Long
            Get
                Return Me.ObjectNumber
            End Get
        End Property

        Private Sub ApplyTransparency()
            If m_transparency IsNot Nothing Then
                Me.FillAlpha = m_transparency.FillOpacity
                Me.StrokeAlpha = m_transparency.StrokeOpacity
            End If
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            Me.ApplyTransparency()
            MyBase.SaveObject(doc, pdfStream)
        End Sub
    End Class

    ''' <summary>
    ''' The graphic that selects a graphic state: writes "/name gs". On a form it also names a
    ''' graphic state of the imported form content (GraphicsStateName, ObjectBase).
    ''' </summary>
    Friend Class GraphicStateObject
        Inherits pdf4net_symbol00009.PDFGraphicStateOperator

        Private m_name As String
        Private m_objectBase As Long

        Friend Sub New()
        End Sub

        Friend Sub New(ByVal graphicsStateName As String, ByVal objectBase As Long)
            m_name = graphicsStateName
            m_objectBase = objectBase
        End Sub

        ''' <summary>
        ''' The graphic state the operator selects.
        ''' </summary>
        Friend Property Value() As PDFGraphicState
            Get
                Return TryCast(Me.GraphicState, PDFGraphicState)
            End Get
            Set(ByVal value As PDFGraphicState)
                Me.GraphicState = value
            End Set
        End Property

        ''' <summary>
        ''' The resource key, slash included.
        ''' </summary>
        Friend ReadOnly Property GraphicsStateName() As String
            Get
                If m_name Is Nothing AndAlso Me.GraphicState IsNot Nothing Then Return "/" & Me.GraphicState.Name
                Return m_name
            End Get
        End Property

        Friend ReadOnly Property ObjectBase() As Long
            Get
                If m_name Is Nothing AndAlso Me.GraphicState IsNot Nothing Then Return Me.GraphicState.ObjectNumber
                Return m_objectBase
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Marks the start (q) or the end (Q) of a clipped group of graphics.
    ''' </summary>
    Friend Class ClipModeStart
        Inherits PDFGraphic

        Private m_start As Boolean

        Friend Sub New(ByVal start As Boolean)
            m_start = start
            Me.Pen = Nothing
            Me.Brush = Nothing
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            writeStringToStream(stream, If(m_start, "q" & vbLf, "Q" & vbLf))
            If Not m_start Then
                ' The state saved by q is back, so the canvas writes pen and brush again.
                ownerCanvas.StrokeColorspaceName = ""
                ownerCanvas.FillColorspaceName = ""
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Moves the origin of the coordinate system to (XAxisOrigin, YAxisOrigin) for the graphics
    ''' drawn after it.
    ''' </summary>
    Friend Class AbsoluteOrigin
        Inherits PDFGraphic

        Private m_x As Single
        Private m_y As Single

        Friend Sub New()
            Me.Pen = Nothing
            Me.Brush = Nothing
        End Sub

        Friend Property XAxisOrigin() As Single
            Get
                Return m_x
            End Get
            Set(ByVal value As Single)
                m_x = value
            End Set
        End Property

        Friend Property YAxisOrigin() As Single
            Get
                Return m_y
            End Get
            Set(ByVal value As Single)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Translates by the distance from the current origin to the new one.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            Dim dx As Single = ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(m_x - ownerCanvas.XOrigin)
            Dim dy As Single = ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(m_y - ownerCanvas.YOrigin)
            ownerCanvas.XOrigin = m_x
            ownerCanvas.YOrigin = m_y
            writeStringToStream(stream, String.Format(CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, dx, dy))
        End Sub
    End Class

    ''' <summary>
    ''' Moves the origin back to where it was before the origins set on the canvas.
    ''' </summary>
    Friend Class OriginStatePrimitive
        Inherits PDFGraphic

        Friend Sub New()
            Me.Pen = Nothing
            Me.Brush = Nothing
        End Sub

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef index As Integer)
            Dim dx As Single = -ownerCanvas.CurrentXAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitX(ownerCanvas.XOrigin)
            Dim dy As Single = -ownerCanvas.CurrentYAxisDirection * ownerCanvas.LogicalUnit.ToPDFUnitY(ownerCanvas.YOrigin)
            ownerCanvas.XOrigin = 0
            ownerCanvas.YOrigin = 0
            If dx <> 0 OrElse dy <> 0 Then
                writeStringToStream(stream, String.Format(CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, dx, dy))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The form XObject a canvas draws into.
    ''' </summary>
    Friend Class FormXObjectData

        Private m_form As Shapes.PDFFormXObject

        Friend Sub New(ByVal form As Shapes.PDFFormXObject)
            m_form = form
        End Sub

        Friend ReadOnly Property FormXObject() As Shapes.PDFFormXObject
            Get
                Return m_form
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The resources of content placed on a canvas as it was read: XObjects, fonts, patterns,
    ''' graphic states and colour spaces, each a name (slash included) and an object number.
    ''' </summary>
    Friend Class PDFCanvasXObjectContents

        Private m_xObjects As New ArrayList
        Private m_fonts As New ArrayList
        Private m_patterns As New ArrayList
        Private m_graphicsState As New ArrayList
        Private m_colorSpace As New ArrayList

        Friend ReadOnly Property XObjects() As ArrayList
            Get
                Return m_xObjects
            End Get
        End Property

        Friend ReadOnly Property Fonts() As ArrayList
            Get
                Return m_fonts
            End Get
        End Property

        Friend ReadOnly Property Patterns() As ArrayList
            Get
                Return m_patterns
            End Get
        End Property

        Friend ReadOnly Property GraphicsState() As ArrayList
            Get
                Return m_graphicsState
            End Get
        End Property

        Friend ReadOnly Property ColorSpace() As ArrayList
            Get
                Return m_colorSpace
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A named resource of read content: the name it has in the content and its object number.
    ''' </summary>
    Friend MustInherit Class CanvasResourceEntry

        Private m_name As String
        Private m_objectBase As Long

        Protected Sub New(ByVal name As String, ByVal objectBase As Long)
            m_name = name
            m_objectBase = objectBase
        End Sub

        Protected ReadOnly Property EntryName() As String
            Get
                Return m_name
            End Get
        End Property

        Friend ReadOnly Property ObjectBase() As Long
            Get
                Return m_objectBase
            End Get
        End Property
    End Class

    Friend Class XObjectObject
        Inherits CanvasResourceEntry

        Friend Sub New(ByVal xObjectName As String, ByVal objectBase As Long)
            MyBase.New(xObjectName, objectBase)
        End Sub

        Friend ReadOnly Property XObjectName() As String
            Get
                Return EntryName
            End Get
        End Property
    End Class

    Friend Class FontObject
        Inherits CanvasResourceEntry

        Friend Sub New(ByVal fontName As String, ByVal objectBase As Long)
            MyBase.New(fontName, objectBase)
        End Sub

        Friend ReadOnly Property FontName() As String
            Get
                Return EntryName
            End Get
        End Property
    End Class

    Friend Class PatternObject
        Inherits CanvasResourceEntry

        Friend Sub New(ByVal patternName As String, ByVal objectBase As Long)
            MyBase.New(patternName, objectBase)
        End Sub

        Friend ReadOnly Property PatternName() As String
            Get
                Return EntryName
            End Get
        End Property
    End Class

    Friend Class ColorSpaceObject
        Inherits CanvasResourceEntry

        Friend Sub New(ByVal colorSpaceName As String, ByVal objectBase As Long)
            MyBase.New(colorSpaceName, objectBase)
        End Sub

        Friend ReadOnly Property ColorSpaceName() As String
            Get
                Return EntryName
            End Get
        End Property
    End Class

End Namespace

Namespace GARSALIX.Components.PDF4NET
    ''' <summary>
    ''' Reads the numbers of PDF text such as "1 0 0 1 20.5 -3 cm" or "[0 0 612 792]".
    ''' </summary>
    Friend NotInheritable Class Numeric

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The numbers in the ASCII text, in order; anything that is not a number separates them.
        ''' </summary>
        Friend Shared Function ParseNumericArray(ByVal data As Byte()) As Single()
            Dim result As New List(Of Single)
            Dim token As New StringBuilder
            For i As Integer = 0 To data.Length
                Dim c As Char = If(i < data.Length, ChrW(data(i)), " "c)
                If Char.IsDigit(c) OrElse c = "."c OrElse ((c = "-"c OrElse c = "+"c) AndAlso token.Length = 0) Then
                    token.Append(c)
                Else
                    If token.Length > 0 Then
                        Dim value As Single
                        If Single.TryParse(token.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then result.Add(value)
                        token.Length = 0
                    End If
                    If c = "-"c OrElse c = "+"c Then token.Append(c)
                End If
            Next
            Return result.ToArray()
        End Function

    End Class
End Namespace
