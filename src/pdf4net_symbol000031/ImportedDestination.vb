' Holds an imported PDF destination and writes it as an indirect object whose dictionary has a
' single /D entry. DestinationArray builds that array from the page target, the magnification mode
' and the string coordinates, and both writers embed it. pdf4net_symbol00003 writes to a raw
' stream, and SaveObject writes once per save session and records the byte length in the
' cross-reference list.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Actions

Namespace pdf4net_symbol000031
Friend Class ImportedDestination
	Inherits PDFImportedObject

	Private m_magnification As MagnificationMode
	Private m_page As PDFPage
	Private m_name As String = ""
	''' <summary>
	''' -1 means no page index; DestinationArray then writes null unless a page reference is usable.
	''' </summary>
	Private m_pageIndex As Integer = -1
	''' <summary>
	''' Only tested for being non-empty; the number in the array comes from Page, not from this
	''' text.
	''' </summary>
	Private m_pageReference As String = ""
	''' <summary>
	''' Zoom and the four coordinates are written as text exactly as given, with no number
	''' formatting or checks.
	''' </summary>
	Private m_zoom As String = ""
	Private m_left As String = ""
	Private m_right As String = ""
	Private m_top As String = ""
	Private m_bottom As String = ""

	Public Property Magnification As MagnificationMode
		Get
			Return m_magnification
		End Get
		Set(ByVal value As MagnificationMode)
			m_magnification = value
		End Set
	End Property

	Public Property DestinationName As String
		Get
			Return m_name
		End Get
		Set(ByVal value As String)
			m_name = value
		End Set
	End Property

	Public Property PageIndex As Integer
		Get
			Return m_pageIndex
		End Get
		Set(ByVal value As Integer)
			m_pageIndex = value
		End Set
	End Property

	Public Property PageReference As String
		Get
			Return m_pageReference
		End Get
		Set(ByVal value As String)
			m_pageReference = value
		End Set
	End Property

	Public Property Page As PDFPage
		Get
			Return m_page
		End Get
		Set(ByVal value As PDFPage)
			m_page = value
		End Set
	End Property

	Public Property Zoom As String
		Get
			Return m_zoom
		End Get
		Set(ByVal value As String)
			m_zoom = value
		End Set
	End Property

	Public Property Left As String
		Get
			Return m_left
		End Get
		Set(ByVal value As String)
			m_left = value
		End Set
	End Property

	Public Property Right As String
		Get
			Return m_right
		End Get
		Set(ByVal value As String)
			m_right = value
		End Set
	End Property

	Public Property Top As String
		Get
			Return m_top
		End Get
		Set(ByVal value As String)
			m_top = value
		End Set
	End Property

	Public Property Bottom As String
		Get
			Return m_bottom
		End Get
		Set(ByVal value As String)
			m_bottom = value
		End Set
	End Property

	''' <summary>
	''' Builds page target, then /Mode, then operands. Example: PageIndex 2 with Fit gives "[2 /Fit
	''' ]"; XYZ with Left 10, Top 700, Zoom 0 gives "[2 /XYZ  10 700 0]", the double space coming
	''' from the space after the name.
	''' </summary>
	Friend Function DestinationArray() As String
		Dim sb As New StringBuilder
		sb.Append("[")
		' A page object wins only when both a reference string and a Page are set, and is written
		' as an indirect reference with generation 0.
		If m_pageReference <> "" AndAlso m_page IsNot Nothing Then
			sb.AppendFormat("{0} 0 R ", DirectCast(m_page, PDFBaseObject).ObjectNumber)
		ElseIf m_pageIndex <> -1 Then
			sb.AppendFormat("{0} ", m_pageIndex)
		Else
			sb.Append("null ")
		End If
		' The enum member's name becomes the PDF name, so MagnificationMode.XYZ is written as
		' /XYZ.
		sb.AppendFormat("/{0} ", m_magnification)
		' Operand order is fixed by these checks: left, then bottom right top for FitR, then top,
		' then zoom for XYZ. Coordinates are strings written as given, so an empty one leaves
		' its slot blank and the array loses an operand.
		If m_magnification = MagnificationMode.XYZ OrElse m_magnification = MagnificationMode.FitV OrElse m_magnification = MagnificationMode.FitR OrElse m_magnification = MagnificationMode.FitBV Then
			sb.AppendFormat(" {0}", m_left)
		End If
		If m_magnification = MagnificationMode.FitR Then
			sb.AppendFormat(" {0} {1} {2}", m_bottom, m_right, m_top)
		End If
		If m_magnification = MagnificationMode.XYZ OrElse m_magnification = MagnificationMode.FitH OrElse m_magnification = MagnificationMode.FitBH Then
			sb.AppendFormat(" {0}", m_top)
		End If
		If m_magnification = MagnificationMode.XYZ Then
			sb.AppendFormat(" {0}", m_zoom)
		End If
		sb.Append("]")
		Return sb.ToString()
	End Function

	Friend Overrides Sub pdf4net_symbol00003(ByVal stream As System.IO.Stream, ByRef objectCount As Integer)
		' Already written to this very stream, so a second write would duplicate the object.
		If isObjectSaved AndAlso lastSaveObjectStream Is stream Then Return
		MyBase.pdf4net_symbol00003(stream, objectCount)
		Dim sb As New System.Text.StringBuilder()
		sb.AppendFormat("{0} 0 obj" & ChrW(10) & "<</D {1}>>" & ChrW(10) & "endobj" & ChrW(10), Me.objectID, Me.DestinationArray())
		Me.writeStringToStream(stream, sb.ToString)
	End Sub

	Friend Overrides Sub pdf4net_symbol00004(ByVal stream As System.IO.Stream)
		MyBase.pdf4net_symbol00004(stream)
	End Sub

    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
        If Me.IsSaved(doc.GetSaveSessionID()) Then Return
        MyBase.SaveObject(doc, pdfStream)
        Dim sb As New System.Text.StringBuilder()
        sb.AppendFormat("{0} 0 obj" & ChrW(10) & "<</D {1}>>" & ChrW(10) & "endobj" & ChrW(10) _
        , Me.objectID, Me.DestinationArray())
		' Position is read around the write so the cross-reference list gets the object's byte
		' count, e.g. start 500 and end 560 record 60.
		Dim startPos As Long = pdfStream.Position
		Me.WriteObjectToStream(pdfStream, sb)
		Dim endPos As Long = pdfStream.Position
		doc.UpdateCrossRefList(Me.objectID, endPos - startPos)
	End Sub

End Class
End Namespace
