' Serializes an imported PDF object as a /Type /FWParams dictionary with up to seven optional
' entries. Each entry is held in a field whose default (-1 or an empty string) means the entry is
' left out. Two paths build the same text: pdf4net_symbol00003 writes once per target stream,
' while SaveObject writes once per document save session and then reports the object's byte length
' to the PDFDocument. No child objects are written.
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol00002
Friend Class pdf4net_symbol00004
    Inherits PDFImportedObject

    ''' <summary>
    ''' An entry is written only when its field differs from its default, so a number set to exactly
    ''' -1 drops its entry. A string set to Nothing compares equal to the empty string in VB and is
    ''' dropped too.
    ''' </summary>
    Private _d As String = ""
    Private _rt As Integer = -1
    Private _p As Integer = -1
    Private _o As Integer = -1
    Private _t As String = ""
    Private _uc As String = ""
    Private _r As Single = -1

    Public Property D() As String
        Get
            Return _d
        End Get
        Set(ByVal Value As String)
            _d = Value
        End Set
    End Property

    Public Property RT() As Integer
        Get
            Return _rt
        End Get
        Set(ByVal Value As Integer)
            _rt = Value
        End Set
    End Property

    Public Property P() As Integer
        Get
            Return _p
        End Get
        Set(ByVal Value As Integer)
            _p = Value
        End Set
    End Property

    Public Property O() As Integer
        Get
            Return _o
        End Get
        Set(ByVal Value As Integer)
            _o = Value
        End Set
    End Property

    Public Property T() As String
        Get
            Return _t
        End Get
        Set(ByVal Value As String)
            _t = Value
        End Set
    End Property

    Public Property UC() As String
        Get
            Return _uc
        End Get
        Set(ByVal Value As String)
            _uc = Value
        End Set
    End Property

    Public Property R() As Single
        Get
            Return _r
        End Get
        Set(ByVal Value As Single)
            _r = Value
        End Set
    End Property

    Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As System.IO.Stream, _
                            ByRef counter As Integer)
        ' Skips only when the object is already marked saved to this same stream; writing to
        ' another stream produces a full copy.
        If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then Exit Sub

        MyBase.pdf4net_symbol00003(pdfStream, counter)

        Dim sb As New System.Text.StringBuilder
        ' Example: objectID 12, RT 3 and R 1.5 with the rest unset yield 12 0 obj, <</Type
        ' /FWParams, /RT 3, /R 1.5, >>, endobj, each ended by a line feed.
        sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</Type /FWParams" & _
            ControlChars.Lf, Me.objectID)

        ' String values are inserted verbatim, with no delimiters or escaping added.
        If _d <> "" Then
            sb.AppendFormat("/D {0}" & ControlChars.Lf, _d)
        End If
        If _rt <> -1 Then
            sb.AppendFormat("/RT {0}" & ControlChars.Lf, _rt)
        End If
        If _p <> -1 Then
            sb.AppendFormat("/P {0}" & ControlChars.Lf, _p)
        End If

        If _o <> -1 Then
            sb.AppendFormat("/O {0}" & ControlChars.Lf, _o)
        End If

        If _t <> "" Then
            sb.AppendFormat("/T {0}" & ControlChars.Lf, _t)
        End If

        If _uc <> "" Then
            sb.AppendFormat("/UC {0}" & ControlChars.Lf, _uc)
        End If

        If _r <> -1 Then
            ' R uses the invariant culture, so 1.5 prints as 1.5 even where the thread culture
            ' would write 1,5.
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/R {0}" & ControlChars.Lf, _r)
        End If

        sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

        Me.writeStringToStream(pdfStream, sb.ToString)
    End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, _
         ByVal pdfStream As System.IO.Stream)
        ' Guarded by the document's save session ID rather than by the stream, so repeat calls
        ' within one session write nothing.
        If IsSaved(doc.GetSaveSessionID()) Then Exit Sub

        MyBase.SaveObject(doc, pdfStream)

        Dim sb As New System.Text.StringBuilder
        sb.AppendFormat("{0} 0 obj" & ControlChars.Lf & "<</Type /FWParams" & _
            ControlChars.Lf, Me.objectID)

        If _d <> "" Then
            sb.AppendFormat("/D {0}" & ControlChars.Lf, _d)
        End If
        If _rt <> -1 Then
            sb.AppendFormat("/RT {0}" & ControlChars.Lf, _rt)
        End If
        If _p <> -1 Then
            sb.AppendFormat("/P {0}" & ControlChars.Lf, _p)
        End If

        If _o <> -1 Then
            sb.AppendFormat("/O {0}" & ControlChars.Lf, _o)
        End If

        If _t <> "" Then
            sb.AppendFormat("/T {0}" & ControlChars.Lf, _t)
        End If

        If _uc <> "" Then
            sb.AppendFormat("/UC {0}" & ControlChars.Lf, _uc)
        End If

        If _r <> -1 Then
            sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/R {0}" & ControlChars.Lf, _r)
        End If

        sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

        ' The position difference around the write is the object's byte length, which
        ' UpdateCrossRefList receives with the object ID; pdfStream must support Position.
        Dim startPos As Long = pdfStream.Position

        Me.WriteObjectToStream(pdfStream, sb)

        Dim endPos As Long = pdfStream.Position

        doc.UpdateCrossRefList(Me.objectID, endPos - startPos)
    End Sub
End Class
End Namespace
