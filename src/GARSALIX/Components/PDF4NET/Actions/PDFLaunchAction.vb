' Writes a launch action that names a file to open and whether to open it in a new window. When
' there are no parameters, the file goes into a /F file specification. When there are parameters,
' the file and parameters go into a /Win dictionary. The file name and parameters are
' ASCII-encoded and passed through the document's security manager using this object's number.
' Save builds /Next itself for the pipeline driven by lastID, while SaveObject writes once per
' session, uses GetNextKey, and records the object's length for the cross-reference list.
Imports PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET.Actions

    ''' <summary>
    ''' Represents a Launch Action.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFLaunchAction
        Inherits PDFAction

#Region " Private variables "

        Protected m_newWindow As Boolean
        ''' <summary>
        ''' Both strings start empty rather than Nothing, so the Length check and ASCII conversion
        ''' in the save methods work on a new action.
        ''' </summary>
        Protected m_file As String = ""
        Protected m_parameters As String = ""

#End Region


        ''' <summary>
        ''' Gets/Sets the name of the file. 
        ''' </summary>
        Public Property File() As String
            Get
                Return m_file
            End Get
            Set(ByVal Value As String)
                m_file = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the command line parameter 
        ''' </summary>
        Public Property Parameters() As String
            Get
                Return m_parameters
            End Get
            Set(ByVal Value As String)
                m_parameters = Value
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
        ''' The base save runs first. The dictionary is then built with /Next placed before the file
        ''' entries and written in one call.
        ''' </summary>
        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            MyBase.Save(pdfStream, lastID)
            Dim mySB As New System.Text.StringBuilder

            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Launch" & _
                    ControlChars.Lf, Me.objectID)


            If actions.Count > 0 Then
                Dim actionsIDs As New System.Text.StringBuilder
                Dim i As Integer
                For i = 0 To actions.Count - 1
                    actionsIDs.AppendFormat("{0} 0 R ", CType(actions(i), PDFBaseObject).ObjectNumber)
                Next i
                mySB.AppendFormat("/Next [{0}]" & ControlChars.Lf, actionsIDs.ToString)
            End If

            ' The file name is encrypted with this object's number and generation 0 whether or not
            ' parameters are present.
            Dim strFile As String = PdfUtils.EncryptString(document.SecurityManager, Me.objectID, 0, Util.PDFUtil.StringToAsciiBytes(m_file))
            ' An empty Parameters string selects the plain /F file specification. Any other value
            ' switches to /Win, which holds both /F and /P, and no /F entry is written.
            If m_parameters.Length = 0 Then
                mySB.AppendFormat("/F <</Type /FileSpec" & ControlChars.Lf & "/F {0}" & ControlChars.Lf & ">>" & ControlChars.Lf, strFile)

            Else
                Dim strParam As String = PdfUtils.EncryptString(document.SecurityManager, Me.objectID, 0, Util.PDFUtil.StringToAsciiBytes(m_parameters))

                mySB.AppendFormat("/Win <</F {0}" & ControlChars.Lf & "/P {1}>>" & ControlChars.Lf, strFile, strParam)

            End If

            ' /NewWindow is always written, so false is stated explicitly rather than left to the
            ' viewer.
            mySB.AppendFormat("/NewWindow {0}" & ControlChars.Lf, IIf(m_newWindow, "true", "false"))


            mySB.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)
            writeStringToStream(pdfStream, mySB.ToString)

        End Sub

        ''' <summary>
        ''' Returns at once when the object was already written in this save session.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Exit Sub
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat( _
                "{0} 0 obj" & ControlChars.Lf & "<<" & _
                ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Launch" & _
                ControlChars.Lf, Me.objectID)

            sb.Append(GetNextKey())

            ' Same encoding as in Save, but with the doc argument's security manager and the
            ' object number converted with CInt.
            Dim strFile As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, Util.PDFUtil.StringToAsciiBytes(m_file))
            If m_parameters.Length = 0 Then
                sb.AppendFormat("/F <</Type /FileSpec" & ControlChars.Lf & "/F {0}" & ControlChars.Lf & ">>" & ControlChars.Lf, strFile)
            Else
                Dim strParam As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, Util.PDFUtil.StringToAsciiBytes(m_parameters))
                sb.AppendFormat("/Win <</F {0}" & ControlChars.Lf & "/P {1}>>" & ControlChars.Lf, strFile, strParam)
            End If

            sb.AppendFormat("/NewWindow {0}" & ControlChars.Lf, IIf(m_newWindow, "true", "false"))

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
