' Writes a remote go-to action: a /D array of a page number and a view in another file, a /F file
' specification for that file, and a /NewWindow flag. The array uses the same mode-to-operand
' layout as the local go-to action, but the numbers are written as given, with no page-height
' conversion and no absolute overrides. Save formats numbers with three fixed decimals and leaves
' out top when it is negative. SaveObject uses up to four decimals and always writes top. The file
' name is text-encoded and passed through the document's security manager under this object's
' number.
Imports PDF4NET.Security
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Actions

    ''' <summary>
    ''' Represents a GoToR Action.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFRemoteGoToAction
        Inherits PDFAction

#Region " Private variables "

        ''' <summary>
        ''' Written as given at the start of /D, with no change to the value.
        ''' </summary>
        Protected m_pageNumber As Integer
        Protected m_bottom, m_right, m_zoom As Single
        Protected m_magnificationMode As MagnificationMode
        Protected m_newWindow As Boolean
        Protected m_remoteFile As String = ""

        ' Not yet supported cases
        Protected m_top As Single = -1
        Protected m_left As Single = -1

#End Region


        ''' <summary>
        ''' Gets/Sets the page number 
        ''' </summary>
        Public Property PageNumber() As Integer
            Get
                Return m_pageNumber
            End Get
            Set(ByVal Value As Integer)
                m_pageNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets a string specifying the name of the destination file. 
        ''' </summary>
        Public Property RemoteFile() As String
            Get
                Return m_remoteFile
            End Get
            Set(ByVal Value As String)
                m_remoteFile = Value
            End Set
        End Property

        Public Property Top() As Single
            Get
                Return m_top
            End Get
            Set(ByVal Value As Single)
                m_top = Value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return m_left
            End Get
            Set(ByVal Value As Single)
                m_left = Value
            End Set
        End Property

        Public Property Bottom() As Single
            Get
                Return m_bottom
            End Get
            Set(ByVal Value As Single)
                m_bottom = Value
            End Set
        End Property

        Public Property Right() As Single
            Get
                Return m_right
            End Get
            Set(ByVal Value As Single)
                m_right = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets a value specifying the zoom factor. 
        ''' </summary>
        Public Property Zoom() As Single
            Get
                Return m_zoom
            End Get
            Set(ByVal Value As Single)
                m_zoom = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the magnification mode
        ''' </summary>
        Public Property MagnificationMode() As MagnificationMode
            Get
                Return m_magnificationMode
            End Get
            Set(ByVal Value As MagnificationMode)
                m_magnificationMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets a value indicating whether the destination document should be opened 
        ''' in a new window. If this value is not specified, the behavior depends on the viewer 
        ''' in use. 
        ''' </summary>
        Public Property NewWindow() As Boolean
            Get
                Return m_newWindow
            End Get
            Set(ByVal Value As Boolean)
                m_newWindow = Value
            End Set
        End Property


        ''' <summary>
        ''' The base save runs first. The dictionary is then built in the order /D, /Next, /F and
        ''' /NewWindow, and written in one call.
        ''' </summary>
        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            MyBase.Save(pdfStream, lastID)
            Dim mySB As New System.Text.StringBuilder

            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /GoToR" & _
                    ControlChars.Lf & "/D [{1} /{2}", Me.objectID, m_pageNumber, m_magnificationMode)


            If (m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitV Or _
                m_magnificationMode = MagnificationMode.FitR Or _
                m_magnificationMode = MagnificationMode.FitBV) Then
                ' The format "0.000" always writes three decimals, so 12.5 becomes "12.500", and
                ' the invariant culture keeps the dot.
                mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.000}", m_left)

            End If

            If (m_magnificationMode = MagnificationMode.FitR) Then
                ' The FitR operands follow left in the order bottom, right, top, and are taken
                ' directly from the properties.
                mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.000} {1:0.000} {2:0.000}", m_bottom, m_right, m_top)
            End If

            If m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitH Or _
                m_magnificationMode = MagnificationMode.FitBH Then
                ' Display the pages designated by page, with the vertical coordinate
                ' top positioned at the top edge of the window and the contents of the page
                ' magnified just enough to fit the entire width of the page within the window.

                ' Not yet supported cases.
                If m_top >= 0 Then
                    mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.000}", m_top)
                End If
            End If

            If (m_magnificationMode = MagnificationMode.XYZ) Then
                ' Zoom is a percentage: 150 is written as 1.500.
                mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.000}", m_zoom / 100)
            End If
            mySB.Append("]" & ControlChars.Lf)

            If actions.Count > 0 Then
                Dim actionsIDs As New System.Text.StringBuilder
                Dim i As Integer
                For i = 0 To actions.Count - 1
                    actionsIDs.AppendFormat("{0} 0 R ", CType(actions(i), PDFBaseObject).ObjectNumber)
                Next i
                mySB.AppendFormat("/Next [{0}]" & ControlChars.Lf, actionsIDs.ToString)
            End If

            ' Encrypted with this object's number and generation 0 before it is placed in the file
            ' specification.
            Dim strFile As String = PdfUtils.EncryptString(document.SecurityManager, Me.objectID, 0, PdfCore.PdfUtils.EncodeText(m_remoteFile))
            mySB.AppendFormat("/F <</Type /FileSpec /F {0}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                              "/NewWindow {1}" & ControlChars.Lf, strFile, IIf(m_newWindow, "true", "false"))


            mySB.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            writeStringToStream(pdfStream, mySB.ToString)

        End Sub

        ''' <summary>
        ''' Writes the action once per save session.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Exit Sub
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat( _
                "{0} 0 obj" & ControlChars.Lf & "<<" & _
                ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /GoToR" & _
                ControlChars.Lf & "/D [{1} /{2}", Me.objectID, m_pageNumber, m_magnificationMode)


            If (m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitV Or _
                m_magnificationMode = MagnificationMode.FitR Or _
                m_magnificationMode = MagnificationMode.FitBV) Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", m_left)

            End If

            If (m_magnificationMode = MagnificationMode.FitR) Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####} {1:0.####} {2:0.####}", m_bottom, m_right, m_top)
            End If

            If m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitH Or _
                m_magnificationMode = MagnificationMode.FitBH Then
                ' Display the pages designated by page, with the vertical coordinate
                ' top positioned at the top edge of the window and the contents of the page
                ' magnified just enough to fit the entire width of the page within the window.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", m_top)
            End If

            If (m_magnificationMode = MagnificationMode.XYZ) Then
                ' Zoom 150 is written as 1.5 here, because "0.####" drops trailing zeros.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", m_zoom / 100)
            End If
            sb.Append("]" & ControlChars.Lf)
            sb.Append(GetNextKey())

            ' Same encoding as in Save, using the doc argument's security manager and the object
            ' number converted with CInt.
            Dim strFile As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, PdfCore.PdfUtils.EncodeText(m_remoteFile))
            sb.AppendFormat("/F <</Type /FileSpec /F {0}" & ControlChars.Lf & ">>" & ControlChars.Lf & _
                              "/NewWindow {1}" & ControlChars.Lf, strFile, IIf(m_newWindow, "true", "false"))

            sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

            ' The positions before and after the write give the byte length stored for objectID in
            ' the cross-reference list.
            Dim objPos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)

            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, newPos - objPos)
        End Sub


    End Class
End Namespace
