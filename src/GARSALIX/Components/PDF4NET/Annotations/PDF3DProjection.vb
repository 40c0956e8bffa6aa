' Writes the projection settings of a 3D view as one PDF dictionary object. The writer emits each
' key only for the settings it applies to. The clipping keys depend on the projection type and on
' whether clipping is automatic or explicit. The scaling value becomes /PS or /OS according to the
' type. FieldOfView is clamped in its setter, while the other values are stored as given. Two
' SaveObject overloads build the same dictionary text, so a change to any key has to be made in
' both. The document-based overload also skips objects already saved in the session and records
' the written byte count.
Imports System.Text
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET
Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Annotations
    ''' <summary>
    ''' Represents projection settings in 3D artwork
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDF3DProjection
        Inherits PDF3DEntity

        Private _Type As PDF3DProjectionType = PDF3DProjectionType.Perspective
        Private _clipStyle As PDF3DProjectionClipStyle = PDF3DProjectionClipStyle.AutomaticNearFar
        Private _OrthoScaleMode As PDF3DProjectionOrthoScaleMode = PDF3DProjectionOrthoScaleMode.Absolute
        ''' <summary>
        ''' -1 keeps /F out of the output by default, because /F is written only for values of zero
        ''' or more and only with explicit clipping.
        ''' </summary>
        Private _FarClipDistance As Single = -1
        ''' <summary>
        ''' Zero suppresses /N for a perspective projection, which needs a positive value, but is
        ''' written as /N 0 for an orthographic projection with explicit clipping.
        ''' </summary>
        Private _NearClipDistance As Single = 0
        Private _FieldOfView As Single = 90
        ''' <summary>
        ''' Defaults to zero, which the writers treat as unset, since /PS or /OS is emitted only for
        ''' a positive value.
        ''' </summary>
        Private _Scaling As Single

        ''' <summary>
        ''' Creates new instance of the reference
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates new instance of the reference
        ''' </summary>
        ''' <param name="type">Perspective/parallel? projection</param>
        Public Sub New(ByVal type As PDF3DProjectionType)
            Me.New()
            Me._Type = type
        End Sub
        ''' <summary>
        ''' Gets or sets projection type
        ''' </summary>
        Public Property Type() As PDF3DProjectionType
            Get
                Return _Type
            End Get
            Set(ByVal value As PDF3DProjectionType)
                _Type = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets how the near and far clipping distances will be computed automatically.
        ''' </summary>
        Public Property ClipStyle() As PDF3DProjectionClipStyle
            Get
                Return _clipStyle
            End Get
            Set(ByVal value As PDF3DProjectionClipStyle)
                _clipStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the maximum distance from the camera that a model is intended to be viewed
        ''' </summary>
        Public Property FarClipDistance() As Single
            Get
                Return _FarClipDistance
            End Get
            Set(ByVal value As Single)
                _FarClipDistance = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the distance from the camera to the near clipping plane for perspective projection
        ''' </summary>
        Public Property NearClipDistance() As Single
            Get
                Return _NearClipDistance
            End Get
            Set(ByVal value As Single)
                _NearClipDistance = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the smaller of the horizontal and vertical angles between the edges of the viewing frustum. Must be between 0 and 180 degrees.
        ''' </summary>
        Public Property FieldOfView() As Single
            Get
                Return _FieldOfView
            End Get
            Set(ByVal value As Single)
                _FieldOfView = value
                ' Out-of-range input is clamped rather than rejected, so 200 is stored as 180 and
                ' -5 as 0.
                If _FieldOfView > 180 Then _FieldOfView = 180
                If _FieldOfView < 0 Then _FieldOfView = 0
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the diameter of a sphere that approximately bounds all of the model, for ortho scaling
        ''' </summary>
        Public Property Scaling() As Single
            Get
                Return _Scaling
            End Get
            Set(ByVal value As Single)
                _Scaling = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets how the scaling will be calculated for orthographic projection
        ''' </summary>
        Public Property OrthoScaleMode() As PDF3DProjectionOrthoScaleMode
            Get
                Return _OrthoScaleMode
            End Get
            Set(ByVal value As PDF3DProjectionOrthoScaleMode)
                _OrthoScaleMode = value
            End Set
        End Property

        ''' <summary>
        ''' Writes object to output stream
        ''' </summary>
        ''' <param name="outStream">Stream to write object to</param>
        ''' <param name="objectNumber">Running object number</param>
        Friend Overrides Sub SaveObject(ByVal outStream As System.IO.Stream, ByRef objectNumber As Integer)
            ' The base class writes its own part first, before this object's dictionary text is
            ' built.
            MyBase.SaveObject(outStream, objectNumber)

            Dim sb As New StringBuilder()
            ' Only the first letter of the enum name is written, so Perspective becomes /P and
            ' Orthographic becomes /O.
            sb.AppendFormat("{0} 0 obj<</Type /{1} ", objectID, Me._Type.ToString().Substring(0, 1))
            ' Any clip style other than AutomaticNearFar is written as XNF.
            sb.AppendFormat("/CS /{0} ", If(_clipStyle = PDF3DProjectionClipStyle.AutomaticNearFar, "ANF", "XNF"))

            ' A far distance is written only for explicit clipping; with the default of -1 it is
            ' left out even then.
            If (_FarClipDistance >= 0 AndAlso _clipStyle = PDF3DProjectionClipStyle.ExplicitNearFar) Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/F {0:0.####} ", _FarClipDistance)
            End If

            If _Type = PDF3DProjectionType.Perspective AndAlso _NearClipDistance > 0 Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/N {0:0.####} ", _NearClipDistance)
            End If
            ' For orthographic views, /N depends on explicit clipping and accepts zero, unlike the
            ' perspective rule above, which ignores clip style but needs a positive value.
            If _Type = PDF3DProjectionType.Orthographic AndAlso _clipStyle = PDF3DProjectionClipStyle.ExplicitNearFar AndAlso _NearClipDistance >= 0 Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/N {0:0.####} ", _NearClipDistance)
            End If

            ' The field of view is written for every perspective projection, including the default
            ' of 90, and never for orthographic ones.
            If _Type = PDF3DProjectionType.Perspective Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/FOV {0:0.####} ", _FieldOfView)
            End If

            ' The same Scaling value feeds /PS or /OS depending on the projection type; for
            ' example, 12.345678 on an orthographic view gives "/OS 12.3457" through the invariant
            ' four-decimal format.
            If _Scaling > 0 Then
                If _Type = PDF3DProjectionType.Perspective Then
                    sb.AppendFormat(CultureInfo.InvariantCulture, "/PS {0:0.####} ", _Scaling)
                End If
                If _Type = PDF3DProjectionType.Orthographic Then
                    sb.AppendFormat(CultureInfo.InvariantCulture, "/OS {0:0.####} ", _Scaling)
                End If
            End If

            ' /OB is written only for a non-Absolute mode, whatever the projection type; for
            ' example, Width gives "/OB /W".
            If _OrthoScaleMode <> PDF3DProjectionOrthoScaleMode.Absolute Then
                ' The value "Absolute" remains only for a mode that none of the checks below
                ' matches.
                Dim str As String = "Absolute"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Width Then str = "W"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Height Then str = "H"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Min Then str = "Min"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Max Then str = "Max"
                sb.AppendFormat("/OB /{0} ", str)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            Me.writeStringToStream(outStream, sb.ToString())
        End Sub

        ''' <summary>
        ''' Builds the same dictionary as the stream overload, then records the written length in
        ''' the document's cross-reference list.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

            ' Objects already saved in the current save session are skipped, so shared projection
            ' objects are written once.
            If (IsSaved(doc.GetSaveSessionID())) Then Return
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj<</Type /{1} ", objectID, Me._Type.ToString().Substring(0, 1))
            sb.AppendFormat("/CS /{0} ", If(_clipStyle = PDF3DProjectionClipStyle.AutomaticNearFar, "ANF", "XNF"))

            If _FarClipDistance >= 0 AndAlso _clipStyle = PDF3DProjectionClipStyle.ExplicitNearFar Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/F {0:0.####} ", _FarClipDistance)
            End If

            If _Type = PDF3DProjectionType.Perspective AndAlso _NearClipDistance > 0 Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/N {0:0.####} ", _NearClipDistance)
            End If
            If _Type = PDF3DProjectionType.Orthographic AndAlso _clipStyle = PDF3DProjectionClipStyle.ExplicitNearFar AndAlso _NearClipDistance >= 0 Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/N {0:0.####} ", _NearClipDistance)
            End If

            If _Type = PDF3DProjectionType.Perspective Then
                sb.AppendFormat(CultureInfo.InvariantCulture, "/FOV {0:0.####} ", _FieldOfView)
            End If

            If _Scaling > 0 Then
                If _Type = PDF3DProjectionType.Perspective Then
                    sb.AppendFormat(CultureInfo.InvariantCulture, "/PS {0:0.####} ", _Scaling)
                End If
                If _Type = PDF3DProjectionType.Orthographic Then
                    sb.AppendFormat(CultureInfo.InvariantCulture, "/OS {0:0.####} ", _Scaling)
                End If
            End If

            If _OrthoScaleMode <> PDF3DProjectionOrthoScaleMode.Absolute Then
                Dim str As String = "Absolute"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Width Then str = "W"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Height Then str = "H"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Min Then str = "Min"
                If _OrthoScaleMode = PDF3DProjectionOrthoScaleMode.Max Then str = "Max"
                sb.AppendFormat("/OB /{0} ", str)
            End If

            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' The byte count written by WriteObjectToStream comes from the stream positions before
            ' and after the write, so pdfStream must report a position.
            Dim pos As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim newPos As Long = pdfStream.Position

            doc.UpdateCrossRefList(objectID, newPos - pos)
        End Sub
    End Class
End Namespace
