' Writes a named action, whose /N entry is the NamedAction enum value written as a PDF name. Save
' is the pipeline driven by lastID and builds /Next from the chained actions. SaveObject writes
' once per save session, takes /Next from GetNextKey, and records the object's byte length in the
' cross-reference list.
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Actions

    ''' <summary>
    ''' Represents a Named Action. 
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFNamedAction
        Inherits PDFAction

#Region " Private vars "

        Protected m_namedAction As NamedAction

#End Region


        ''' <summary>
        ''' Gets/Sets the name of the action to be performed.
        ''' </summary>
        Public Property NamedAction() As NamedAction
            Get
                Return m_namedAction
            End Get
            Set(ByVal Value As NamedAction)
                m_namedAction = Value
            End Set
        End Property

        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            MyBase.Save(pdfStream, lastID)
            Dim mySB As New System.Text.StringBuilder

            ' AppendFormat turns the enum value into its name, so a member called NextPage is
            ' written as /N /NextPage.
            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Named" & _
                    ControlChars.Lf & "/N /{1}" & ControlChars.Lf, _
                    Me.objectID, m_namedAction)


            ' Each chained action is listed as "n 0 R" in list order inside the /Next array.
            If actions.Count > 0 Then
                Dim actionsIDs As New StringBuilder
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
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Named" & _
                    ControlChars.Lf & "/N /{1}" & ControlChars.Lf, _
                    Me.objectID, m_namedAction)

            sb.Append(GetNextKey())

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
