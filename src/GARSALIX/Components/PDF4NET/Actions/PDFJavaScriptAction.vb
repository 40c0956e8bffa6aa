' Writes a JavaScript action whose /JS entry refers to a separate stream object holding the script
' as UTF-16 big-endian text with a byte-order mark. In the Save path, JSStreamObjSave writes that
' stream first under number lastID and records its offset, and SetPositionInFile later writes its
' cross-reference line before the action's own. In the SaveObject path, the helper object JSObj is
' given its number in AssignObjectID and is written before the action. In both paths, the
' overrides handle the script object before calling the base class.
Imports PDF4NET.IO
Imports System.IO
Imports PDFDataObject = pdf4net_symbol00003.RawContentStreamObject

Namespace GARSALIX.Components.PDF4NET.Actions

    ''' <summary>
    ''' Represents a PDFJavaScriptAction that handles PDF document JavaScript actions
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFJavaScriptAction
        Inherits PDFAction

#Region " Private vars "

        ''' <summary>
        ''' JSObjIndex and JSObjPosition serve the Save path. JSObj serves the SaveObject path.
        ''' </summary>
        Private isJSObjLoaded As Boolean
        Private JSObjIndex As Integer
        Private JSObjPosition As Integer
        ''' <summary>
        ''' The helper object is created with the action, so the AssignObjectID,
        ''' AssignObjectToFirstPage and SaveObject overrides can call it without a null check.
        ''' </summary>
        Private JSObj As PDFDataObject = New PDFDataObject

        ''' <summary>
        ''' Starts as an empty string, so an action with no script still writes a stream containing
        ''' only the byte-order mark.
        ''' </summary>
        Protected m_script As String = ""

#End Region

        ''' <summary>
        ''' Gets/Sets the JavaScript instruction, it can be used 
        ''' to show a dialog/information box, to terminate the page opening/closing 
        ''' or any type of operation on the page.
        ''' </summary>
        Public Property Script() As String
            Get
                Return m_script
            End Get
            Set(ByVal Value As String)
                m_script = Value
            End Set
        End Property

        ''' <summary>
        ''' The script stream has to be written before the base save: JSStreamObjSave reads lastID
        ''' and then advances it.
        ''' </summary>
        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            ' First save the script as a stream object and then 
            ' call the base class method.
            Me.JSStreamObjSave(pdfStream, lastID)

            MyBase.Save(pdfStream, lastID)
            Dim mySB As New System.Text.StringBuilder

            ' JSObjIndex holds the number that JSStreamObjSave gave the script stream earlier in
            ' this call.
            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /JavaScript" & _
                    ControlChars.Lf & "/JS {1} 0 R" & ControlChars.Lf, Me.objectID, JSObjIndex)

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
        ''' Writes the script stream's cross-reference line: a 10-digit zero-padded offset,
        ''' generation 00000 and "n". For example, offset 1234 becomes "0000001234 00000 n". It is
        ''' written before the base class writes the line for the action.
        ''' </summary>
        Friend Overrides Sub SetPositionInFile(ByVal pdfStream As System.IO.Stream)
            Dim xrefEntry As String = JSObjPosition.ToString("0000000000", System.Globalization.CultureInfo.InvariantCulture) & _
                                      " 00000 n " & ControlChars.Lf
            writeStringToStream(pdfStream, xrefEntry)
            MyBase.SetPositionInFile(pdfStream)
        End Sub

        ''' <summary>
        ''' The stream takes the current lastID as its number. The offset is read before SaveStream
        ''' writes, so JSObjPosition points at the start of the object.
        ''' </summary>
        Friend Sub JSStreamObjSave(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            ' this call saves the script to the stream as a secured stream object.
            JSObjIndex = lastID
            JSObjPosition = CInt(pdfStream.Position)

            ' The U+FEFF prefix encodes as the big-endian byte-order mark, which PDF uses to mark
            ' UTF-16 text strings.
            Dim textStream As New MemoryStream(System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & m_script))
            document.SaveStream(textStream, pdfStream, lastID)

            ' Moves past the number used by the script stream, so the next object gets a fresh
            ' one.
            lastID += 1
        End Sub

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            JSObj.AssignObjectToFirstPage(firstPageID)
            MyBase.AssignObjectToFirstPage(firstPageID)
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' The script object is numbered before the action, so JSObj.ObjectNumber is set by the
            ' time SaveObject writes the /JS reference.
            Me.JSObj.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Exit Sub
            End If

            ' The content is rebuilt from the current script on each save, so changes to Script
            ' made after construction are included.
            Me.JSObj.Content = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & m_script)
            Me.JSObj.SaveObject(doc, pdfStream)

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /JavaScript" & _
                    ControlChars.Lf & "/JS {1} 0 R" & ControlChars.Lf, Me.objectID, JSObj.ObjectNumber)

            sb.Append(GetNextKey())

            sb.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)

            Dim objPos As Long = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)

            Dim newPos As Long = pdfStream.Position
            doc.UpdateCrossRefList(objectID, newPos - objPos)
        End Sub
    End Class
End Namespace
