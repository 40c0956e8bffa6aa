Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Graphics
Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Annotations
    ''' <summary>
    ''' Represents the style in which the artwork will be rendered at runtime,
    ''' along with any special rendering attributes and lighting information
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDF3DRenderMode
        Inherits PDF3DEntity

        Private _AuxiliaryColor As PDFColor = Nothing
        Private _FaceColor As PDFColor = Nothing
        Private _Style As PDF3DRenderStyle = PDF3DRenderStyle.Solid
        ''' <summary>
        ''' Held on a 0..100 scale and divided by 100 when written. The default of 50 is written as
        ''' /O 0.5.
        ''' </summary>
        Private _Opacity As Single = 50
        Private _CreaseValue As Single = 45


        ''' <summary>
        ''' Creates new instance
        ''' </summary>
        ''' <param name="style">Render style</param>
        Public Sub New(ByVal style As PDF3DRenderStyle)
            Me.New()
            Me._Style = style
        End Sub

        ''' <summary>
        ''' Creates new instance
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Gets or sets auxiliary color for the specified render mode.For 
        ''' Solid this will be the lighting color. For wireframe this will 
        ''' be the line color. For points this will be the color of the points. Etc.
        ''' </summary>
        Public Property AuxiliaryColor() As PDFColor
            Get
                Return Me._AuxiliaryColor
            End Get
            Set(ByVal value As PDFColor)
                Me._AuxiliaryColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets face color for the specified render mode. This color will by-pass any lighting calculations.
        ''' </summary>
        Public Property FaceColor() As PDFColor
            Get
                Return Me._FaceColor
            End Get
            Set(ByVal value As PDFColor)
                Me._FaceColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets render style
        ''' </summary>
        Public Property Style() As PDF3DRenderStyle
            Get
                Return Me._Style
            End Get
            Set(ByVal value As PDF3DRenderStyle)
                Me._Style = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets opacity
        ''' </summary>
        Public Property Opacity() As Single
            Get
                Return Me._Opacity
            End Get
            Set(ByVal value As Single)
                Me._Opacity = value
                ' Clamped to 0..100, so 150 is stored as 100 and -10 as 0.
                If _Opacity < 0 Then _Opacity = 0
                If _Opacity > 100 Then _Opacity = 100
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets value, along with the face winding order, 
        ''' used for reorienting the face normals. Only greater than 
        ''' zero values will be used. The suggested default value is 45 degrees (0.25 * pi radians).
        ''' </summary>
        Public Property CreaseValue() As Single
            Get
                Return Me._CreaseValue
            End Get
            Set(ByVal value As Single)
                Me._CreaseValue = value
                ' Clamped to 0..360 degrees.
                If _CreaseValue < 0 Then _CreaseValue = 0
                If _CreaseValue > 360 Then _CreaseValue = 360
            End Set
        End Property

        ''' <summary>
        ''' Writes object to output stream
        ''' </summary>
        ''' <param name="outStream">Stream to write object to</param>
        ''' <param name="objectNumber">Running object number</param>
        Friend Overrides Sub SaveObject(ByVal outStream As System.IO.Stream, ByRef objectNumber As Integer)
            MyBase.SaveObject(outStream, objectNumber)

            Dim sb As New StringBuilder()
            ' The enum member name is written as the /Subtype name, so renaming a member changes
            ' the output. /O uses three decimals, so an opacity of 37.5 gives 0.375. No space is
            ' needed before /AC because "/" starts a new name.
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj<</Type /3DRenderMode /Subtype /{1} /O {2:0.###} /CV {3:0.####}", objectID, _Style, _Opacity / 100, _CreaseValue)


            ' Each channel is mapped from 0..255 to 0..1. For example, R = 128 gives 0.502 and R =
            ' 255 gives 1.
            If (_AuxiliaryColor IsNot Nothing) Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/AC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}] ", _AuxiliaryColor.R / 255.0F, _AuxiliaryColor.G / 255.0F, _AuxiliaryColor.B / 255.0F)
            End If

            ' With no face color set, /FC is left out.
            If (_FaceColor IsNot Nothing) Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/FC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}] ", _FaceColor.R / 255.0F, _FaceColor.G / 255.0F, _FaceColor.B / 255.0F)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            Me.writeStringToStream(outStream, sb.ToString())
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

            ' Skips writing when this object was already saved in the current save session.
            If (IsSaved(doc.GetSaveSessionID())) Then Return
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder()
            sb.AppendFormat(CultureInfo.InvariantCulture, "{0} 0 obj<</Type /3DRenderMode /Subtype /{1} /O {2:0.###} /CV {3:0.####}", objectID, _Style, _Opacity / 100, _CreaseValue)


            If (_AuxiliaryColor IsNot Nothing) Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/AC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}] ", _AuxiliaryColor.R / 255.0F, _AuxiliaryColor.G / 255.0F, _AuxiliaryColor.B / 255.0F)
            End If

            If (_FaceColor IsNot Nothing) Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/FC [/DeviceRGB {0:0.####} {1:0.####} {2:0.####}] ", _FaceColor.R / 255.0F, _FaceColor.G / 255.0F, _FaceColor.B / 255.0F)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The length handed to the document spans from the header through endobj.
            Dim pos As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim newPos As Long = pdfStream.Position

            doc.UpdateCrossRefList(objectID, newPos - pos)
        End Sub
    End Class
End Namespace
