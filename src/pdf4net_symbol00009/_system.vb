' Defines how content switches graphics state. PDFExtGState holds stroke and fill alpha, a blend
' mode and overprint flags, and writes them as an /ExtGState dictionary object.
' PDFGraphicStateOperator writes the content-stream operator that selects such a state by its
' generated name. Unset values are held as -1 (alpha, overprint) or Normal (blend mode) and are
' left out of the dictionary. The two dictionary writers build identical text: one is guarded by a
' per-object saved flag, the other by the document's save-session ID, and only the latter records
' the written length for the cross-reference list.
Namespace pdf4net_symbol00009
Friend Class PDFGraphicStateOperator
    Inherits GARSALIX.Components.PDF4NET.Graphics.PDFGraphic

    ''' <summary>
    ''' Set through GraphicState before the operator is written; its FillAlpha and Name are read at
    ''' write time.
    ''' </summary>
    Private mGraphicState As pdf4net_symbol00001.PDFExtGState

    Public Property GraphicState() As pdf4net_symbol00001.PDFExtGState
        Get
            Return mGraphicState
        End Get
        Set(ByVal value As pdf4net_symbol00001.PDFExtGState)
            mGraphicState = value
        End Set
    End Property

    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As IO.Stream, ByRef graphicCount As Integer)
        ' Keeps the canvas' current transparency in step with the state being selected; when no
        ' fill alpha was set this copies the -1 sentinel.
        ownerCanvas.CurrentTransparency = mGraphicState.FillAlpha

        ' The PDF gs operator takes a name looked up among the resource ExtGState entries, so the
        ' state object must be written and listed under this same name.
        writeStringToStream(pdfStream, String.Format("/{0} gs" & Chr(10), mGraphicState.Name))
    End Sub

End Class

End Namespace
Namespace pdf4net_symbol00001
Friend Class PDFExtGState
    Inherits GARSALIX.Components.PDF4NET.PDFObject
    Private Const NamePrefix As String = "GS_"
    Private mName As String
    Private mBlendMode As GARSALIX.Components.PDF4NET.Graphics.Shapes.BlendMode
    ''' <summary>
    ''' Tri-state: -1 unset, 0 false, 1 true; the Boolean setter only stores 0 or 1, so once set it
    ''' cannot return to unset.
    ''' </summary>
    Private mStrokeOverprint As Integer
    Private mFillOverprint As Integer
    ''' <summary>
    ''' -1 marks the alpha as unset, so /CA or /ca is omitted; any other value, even outside 0 to 1,
    ''' is written as is.
    ''' </summary>
    Private mStrokeAlpha As Single = -1
    Private mFillAlpha As Single = -1
    Public Sub New()
        ' The name is built once here and never changes, since the content-stream operator refers
        ' to the state only by it.
        mName = NamePrefix & GARSALIX.Components.PDF4NET.PDFObject._NewCodeID()
        mStrokeOverprint = -1
        mFillOverprint = -1
        ' A state that sets no blend mode keeps the default one and writes no /BM.
        mBlendMode = GARSALIX.Components.PDF4NET.Graphics.Shapes.BlendMode.Normal
    End Sub
    Friend ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property
    Public Property StrokeAlpha() As Single
        Get
            Return mStrokeAlpha
        End Get
        Set(ByVal value As Single)
            mStrokeAlpha = value
        End Set
    End Property
    Public Property FillAlpha() As Single
        Get
            Return mFillAlpha
        End Get
        Set(ByVal value As Single)
            mFillAlpha = value
        End Set
    End Property
    Public Property BlendMode() As GARSALIX.Components.PDF4NET.Graphics.Shapes.BlendMode
        Get
            Return mBlendMode
        End Get
        Set(ByVal value As GARSALIX.Components.PDF4NET.Graphics.Shapes.BlendMode)
            mBlendMode = value
        End Set
    End Property
    Friend ReadOnly Property StrokeOverprintMode() As Integer
        Get
            Return mStrokeOverprint
        End Get
    End Property
    Public Property StrokeOverprint() As Boolean
        Get
            ' Reads False both when unset and when set to False, though only the latter writes /OP
            ' false.
            Return mStrokeOverprint = 1
        End Get
        Set(ByVal value As Boolean)
            mStrokeOverprint = If(value, 1, 0)
        End Set
    End Property
    Friend ReadOnly Property FillOverprintMode() As Integer
        Get
            Return mFillOverprint
        End Get
    End Property
    Public Property FillOverprint() As Boolean
        Get
            Return mFillOverprint = 1
        End Get
        Set(ByVal value As Boolean)
            mFillOverprint = If(value, 1, 0)
        End Set
    End Property

    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As IO.Stream, ByRef graphicCount As Integer)
        If isObjectSaved Then Return
        Call MyBase.pdf4net_symbol00003(pdfStream, graphicCount)
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" & Chr(10) & "<<" & Chr(10) & "/Type /ExtGState" & Chr(10), objectID)
        ' Invariant culture keeps the decimal point; 0.#### gives 0.5 for 0.5, 0.3333 for 1/3 and
        ' 1 for 1.
        If mStrokeAlpha <> -1 Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/CA {0:0.####}" & Chr(10), mStrokeAlpha)
        If mFillAlpha <> -1 Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/ca {0:0.####}" & Chr(10), mFillAlpha)
        ' The enum member's name becomes the PDF name, so a member Multiply gives /BM /Multiply.
        If mBlendMode <> GARSALIX.Components.PDF4NET.Graphics.Shapes.BlendMode.Normal Then sb.AppendFormat("/BM /{0}" & Chr(10), mBlendMode.ToString())
        If (mStrokeOverprint <> -1) Or (mFillOverprint <> -1) Then
            ' Written whenever either flag was set; with only FillOverprint = True the output is
            ' /OPM 1 and /op true, with no /OP entry.
            sb.Append("/OPM 1" & Chr(10))
            If mStrokeOverprint = 1 Then
                sb.Append("/OP true" & Chr(10))
            ElseIf mStrokeOverprint = 0 Then
                sb.Append("/OP false" & Chr(10))
            End If
            If mFillOverprint = 1 Then
                sb.Append("/op true" & Chr(10))
            ElseIf mFillOverprint = 0 Then
                sb.Append("/op false" & Chr(10))
            End If
        End If
        sb.Append(">>" & Chr(10) & "endobj" & Chr(10))

        writeStringToStream(pdfStream, sb.ToString())
    End Sub
    Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As IO.Stream)
        ' Skips an object already written in the current save session.
        If IsSaved(doc.GetSaveSessionID()) Then Return
        MyBase.SaveObject(doc, pdfStream)
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" & Chr(10) & "<<" & Chr(10) & "/Type /ExtGState" & Chr(10), objectID)
        If mStrokeAlpha <> -1 Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/CA {0:0.####}" & Chr(10), mStrokeAlpha)
        If mFillAlpha <> -1 Then sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/ca {0:0.####}" & Chr(10), mFillAlpha)
        If mBlendMode <> GARSALIX.Components.PDF4NET.Graphics.Shapes.BlendMode.Normal Then sb.AppendFormat("/BM /{0}" & Chr(10), mBlendMode.ToString())
        If (mStrokeOverprint <> -1) Or (mFillOverprint <> -1) Then
            sb.Append("/OPM 1" & Chr(10))
            If mStrokeOverprint = 1 Then
                sb.Append("/OP true" & Chr(10))
            ElseIf mStrokeOverprint = 0 Then
                sb.Append("/OP false" & Chr(10))
            End If
            If mFillOverprint = 1 Then
                sb.Append("/op true" & Chr(10))
            ElseIf mFillOverprint = 0 Then
                sb.Append("/op false" & Chr(10))
            End If
        End If
        sb.Append(">>" & Chr(10) & "endobj" & Chr(10))

        ' The byte span between the two positions is the object's length, passed with its ID to
        ' the document's cross-reference list.
        Dim startPosition As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, sb)
        Dim endPosition As Long = pdfStream.Position

        doc.UpdateCrossRefList(objectID, endPosition - startPosition)
    End Sub
    Friend Function IsEqual(ByVal other As PDFExtGState) As Boolean
        ' Name is left out, so two states with the same settings compare equal though their names
        ' differ; unset -1 values must match too.
        Return mStrokeAlpha = other.StrokeAlpha AndAlso mFillAlpha = other.FillAlpha AndAlso mBlendMode = other.BlendMode AndAlso mStrokeOverprint = other.StrokeOverprintMode AndAlso mFillOverprint = other.FillOverprintMode
    End Function
End Class
End Namespace
