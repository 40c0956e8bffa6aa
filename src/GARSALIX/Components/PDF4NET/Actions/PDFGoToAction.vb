' Writes a go-to action as a PDF action dictionary whose /D array names a target page and a view,
' with the view chosen by the magnification mode. Save and SaveObject build the same text for two
' save pipelines. Save takes a running lastID and works out the page's object number itself.
' SaveObject writes once per save session, uses object numbers that are already assigned, and
' reports the written length to the cross-reference list. Both read the Absolute* fields first and
' fall back to values derived from the page when those still hold 65000.
Imports PDF4NET.Core
Imports DestinationReference = pdf4net_symbol000031.ImportedDestination

Namespace GARSALIX.Components.PDF4NET.Actions

    ''' <summary>
    ''' Represents a GoTo Action.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFGoToAction
        Inherits PDFAction

#Region " Private variables "

        Private m_destinationReference As DestinationReference
        Protected m_page As PDFPage
        Protected m_top, m_left, m_bottom, m_right, m_zoom As Single
        Protected m_magnificationMode As MagnificationMode
        ''' <summary>
        ''' 65000 means "not set": the save methods treat any value of 64000 or more as unset and
        ''' derive the value from the page height or from Zoom instead.
        ''' </summary>
        Protected m_absoluteTop As Single = 65000
        Protected m_absoluteBottom As Single = 65000
        Protected m_absoluteZoom As Single = 65000
        ''' <summary>
        ''' At -1, Save computes the page's object number from document counts; at -2, Save uses the
        ''' page's own ObjectNumber. Save puts it back to -1 after each use.
        ''' </summary>
        Private pageIndex As Integer = -1

#End Region

        ''' <summary>
        ''' The action dictionary an imported go-to action was made from.
        ''' </summary>
        Friend Property ActionDictionary() As GARSALIX.Components.PDF4NET.PDFFile.PDFRestoredAction

        Friend Property DestinationReference() As DestinationReference
            Get
                Return m_destinationReference
            End Get
            Set(ByVal Value As DestinationReference)
                m_destinationReference = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the destination Page
        ''' </summary>
        Public Property Page() As PDFPage
            Get
                Return m_page
            End Get
            Set(ByVal Value As PDFPage)
                m_page = Value
            End Set
        End Property

        Friend Property AbsoluteTop() As Single
            Get
                Return m_absoluteTop
            End Get
            Set(ByVal Value As Single)
                m_absoluteTop = Value
            End Set
        End Property

        Friend Property AbsoluteBottom() As Single
            Get
                Return m_absoluteBottom
            End Get
            Set(ByVal Value As Single)
                m_absoluteBottom = Value
            End Set
        End Property

        Friend Property AbsoluteZoom() As Single
            Get
                Return m_absoluteZoom
            End Get
            Set(ByVal Value As Single)
                m_absoluteZoom = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the top coordinate 
        ''' </summary>
        Public Property Top() As Single
            Get
                Return m_top
            End Get
            Set(ByVal Value As Single)
                m_top = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the left coordinate 
        ''' </summary>
        Public Property Left() As Single
            Get
                Return m_left
            End Get
            Set(ByVal Value As Single)
                m_left = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the bottom coordinate 
        ''' </summary>
        Public Property Bottom() As Single
            Get
                Return m_bottom
            End Get
            Set(ByVal Value As Single)
                m_bottom = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the right coordinate 
        ''' </summary>
        Public Property Right() As Single
            Get
                Return m_right
            End Get
            Set(ByVal Value As Single)
                m_right = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the zoom factor. 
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

        Friend Property NPageIndex() As Integer
            Get
                Return pageIndex
            End Get
            Set(ByVal Value As Integer)
                pageIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' The base save runs first, then the whole dictionary is built in a StringBuilder and
        ''' written in one call. The page reference is computed here from lastID and document counts
        ''' rather than read from an assigned number.
        ''' </summary>
        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            MyBase.Save(pdfStream, lastID)
            Dim mySB As New System.Text.StringBuilder

            If Not m_page Is Nothing Then
                ' -2 is set from outside this class to ask for the page's existing ObjectNumber
                ' instead of the computed one.
                If NPageIndex = -2 Then
                    NPageIndex = CInt(m_page.ObjectNumber)
                Else
                    ' Adds the number of queued actions after this one and two numbers per page
                    ' before the target. For example, with lastID 10, three queued actions, this
                    ' one at index 0 and the page at index 1: 10 + (3 - 0 - 1) + 2 * 1 = 14.
                    NPageIndex = lastID + _
                             (document.ActionsToBeProcessed.Count - _
                              document.ActionsToBeProcessed.IndexOf(Me) - 1) + 2 * _
                              document.Pages.IndexOf(m_page)
                End If
            End If

            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /GoTo" & ControlChars.Lf, _
                    Me.objectID)

            If Not m_page Is Nothing Then
                ' The enum value is formatted as its name and becomes a PDF name, such as /XYZ.
                ' Without a page, the array starts with null instead of an indirect reference.
                mySB.AppendFormat("/D [{0} 0 R /{1}", NPageIndex, m_magnificationMode)
            Else
                mySB.AppendFormat("/D [null /{0}", m_magnificationMode)
            End If

            ' The reset means a later Save computes the number again unless -2 is set before it.
            NPageIndex = -1

            ' Left is written for XYZ, FitV, FitR and FitBV. The format "0.####" keeps up to four
            ' decimals, and the invariant culture always uses a dot, so 12.5 is written as "12.5".
            If (m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitV Or _
                m_magnificationMode = MagnificationMode.FitR Or _
                m_magnificationMode = MagnificationMode.FitBV) Then
                mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", m_left)

            End If

            ' FitR ends up as left, bottom, right, top, with left already written by the step
            ' above.
            If (m_magnificationMode = MagnificationMode.FitR) Then
                If Not m_page Is Nothing Then
                    Dim valB As Single = m_absoluteBottom
                    ' Bottom is measured from the page top and turned into PDF's bottom-up
                    ' coordinate. For example, a height of 792 with Bottom 50 gives 742.
                    If valB >= 64000 Then
                        valB = m_page.Height - m_bottom
                    End If
                    Dim valT As Single = m_absoluteTop
                    If valT >= 64000 Then
                        valT = m_page.Height - m_top
                    End If

                    mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####} {1:0.####} {2:0.####}", valB, m_right, valT)
                Else
                    ' With no page there is no height to convert, so bottom and top are written as
                    ' 0 around right.
                    mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " 0 {0:0.####} 0", m_right)
                End If
            End If

            If m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitH Or _
                m_magnificationMode = MagnificationMode.FitBH Then
                ' Display the pages designated by page, with the vertical coordinate
                ' top positioned at the top edge of the window and the contents of the page
                ' magnified just enough to fit the entire width of the page within the window.

                If Not m_page Is Nothing Then
                    ' Top is used for XYZ, FitH and FitBH. AbsoluteTop is written unchanged;
                    ' otherwise the height is subtracted, so 792 - 100 gives 692.
                    Dim val As Single = m_absoluteTop
                    If val >= 64000 Then
                        val = m_page.Height - m_top
                    End If
                    mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", val)
                Else
                    ' Without a page, -32768 is written in place of top.
                    mySB.Append(" -32768")
                End If
            End If

            If (m_magnificationMode = MagnificationMode.XYZ) Then
                Dim val As Single = m_absoluteZoom
                ' Zoom is taken as a percentage and divided by 100, so 150 becomes 1.5.
                ' AbsoluteZoom is written as it is.
                If val >= 64000 Then
                    val = m_zoom / 100
                End If
                mySB.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", val)
            End If
            mySB.Append("]" & ControlChars.Lf)


            ' /Next lists each chained action as "n 0 R" in list order, with a trailing space
            ' before the closing bracket.
            If actions.Count > 0 Then
                Dim actionsIDs As New System.Text.StringBuilder
                Dim i As Integer
                For i = 0 To actions.Count - 1
                    actionsIDs.AppendFormat("{0} 0 R ", CType(actions(i), PDFBaseObject).ObjectNumber)
                Next i
                mySB.AppendFormat("/Next [{0}]" & ControlChars.Lf, actionsIDs.ToString)
            End If

            mySB.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            writeStringToStream(pdfStream, mySB.ToString)

        End Sub

        ''' <summary>
        ''' Skips the work when the object was already written in this save session, so a shared
        ''' action appears only once per file.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Exit Sub
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder
            Dim destPageRef As String
            ' In this path the page's ObjectNumber is expected to be assigned already, so it is
            ' used directly.
            If Not m_page Is Nothing Then
                destPageRef = m_page.ObjectNumber.ToString() & " 0 R"
            Else
                destPageRef = "null"
            End If
            sb.AppendFormat( _
                "{0} 0 obj" & ControlChars.Lf & "<<" & _
                ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /GoTo" & _
                ControlChars.Lf & "/D [{1} /{2}", Me.objectID, destPageRef, m_magnificationMode)

            If (m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitV Or _
                m_magnificationMode = MagnificationMode.FitR Or _
                m_magnificationMode = MagnificationMode.FitBV) Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", m_left)

            End If

            ' Same FitR rules as in Save: bottom and top come from the page height unless the
            ' absolute values are set, and 0 is used for both when there is no page.
            If (m_magnificationMode = MagnificationMode.FitR) Then
                If Not m_page Is Nothing Then
                    Dim valB As Single = m_absoluteBottom
                    If valB >= 64000 Then
                        valB = m_page.Height - m_bottom
                    End If
                    Dim valT As Single = m_absoluteTop
                    If valT >= 64000 Then
                        valT = m_page.Height - m_top
                    End If
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####} {1:0.####} {2:0.####}", valB, m_right, valT)
                Else
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " 0 {0:0.####} 0 ", m_right)
                End If
            End If

            If m_magnificationMode = MagnificationMode.XYZ Or _
                m_magnificationMode = MagnificationMode.FitH Or _
                m_magnificationMode = MagnificationMode.FitBH Then
                ' Display the pages designated by page, with the vertical coordinate
                ' top positioned at the top edge of the window and the contents of the page
                ' magnified just enough to fit the entire width of the page within the window.
                If Not m_page Is Nothing Then
                    Dim val As Single = m_absoluteTop
                    If val >= 64000 Then
                        val = m_page.Height - m_top
                    End If
                    sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", val)
                Else
                    sb.Append(" -32768")
                End If
            End If

            If m_magnificationMode = MagnificationMode.XYZ Then
                Dim val As Single = m_absoluteZoom
                ' Same percentage rule as in Save: Zoom 150 becomes 1.5 unless AbsoluteZoom holds
                ' a real value.
                If val >= 64000 Then
                    val = m_zoom / 100
                End If
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, " {0:0.####}", val)
            End If
            sb.Append("]" & ControlChars.Lf)
            ' In this path GetNextKey supplies the /Next entry, in place of the loop used in Save.
            sb.Append(GetNextKey())
            sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

            ' The difference between the stream positions before and after the write is the
            ' object's byte length, which is passed to the cross-reference list with objectID.
            Dim objPos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)

            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, newPos - objPos)
        End Sub

    End Class
End Namespace
