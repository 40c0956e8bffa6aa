' Writes a hide action as a PDF dictionary: /H gives the hide flag, and /T, when a field name is
' set, gives the target field name as an encrypted string. Save serves the pipeline driven by
' lastID and lists chained actions itself. SaveObject writes once per save session, uses
' GetNextKey for /Next, and records the object's length in the cross-reference list.
Imports PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET.Actions

    ''' <summary>
    ''' Represents a Hide action
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFHideAction
        Inherits PDFAction

#Region " Private vars "

        Protected m_hide As Boolean
        Protected m_fieldName As String

#End Region
        ''' <summary>
        ''' With the default of True, /H is written as true unless Hide is cleared.
        ''' </summary>
        Public Sub New()
            ' Set the hide to true since 
            ' this action is useful if it is used for hiding.
            m_hide = True
        End Sub

        ''' <summary>
        ''' Gets/Sets a value indicating if object(s) will be hidden
        ''' </summary>
        Public Property Hide() As Boolean
            Get
                Return m_hide
            End Get
            Set(ByVal Value As Boolean)
                m_hide = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets the field of widget annotation to be hidden.
        ''' </summary>
        Public Property FieldName() As String
            Get
                Return m_fieldName
            End Get
            Set(ByVal Value As String)
                m_fieldName = Value
            End Set
        End Property



        ''' <summary>
        ''' Runs the base save first, then writes the whole dictionary with a single stream write.
        ''' </summary>
        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            MyBase.Save(pdfStream, lastID)
            Dim mySB As New System.Text.StringBuilder

            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Hide" & _
                    ControlChars.Lf & "/H {1}" & ControlChars.Lf, Me.objectID, IIf(m_hide, "true", "false"))

            ' When FieldName is Nothing, /T is left out. Otherwise the name is trimmed, turned
            ' into ASCII bytes and passed through the document's security manager with this
            ' object's number and generation 0.
            If Not (Me.m_fieldName Is Nothing) Then
                Dim strFieldName As String = PdfUtils.EncryptString(document.SecurityManager, Me.objectID, 0, Util.PDFUtil.StringToAsciiBytes(m_fieldName.Trim))
                mySB.AppendFormat("/T {0}" & ControlChars.Lf, strFieldName)

            End If


            ' Each chained action becomes "n 0 R" inside the /Next array, in list order.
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
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Hide" & _
                    ControlChars.Lf & "/H {1}" & ControlChars.Lf, Me.objectID, IIf(m_hide, "true", "false"))

            If Not (Me.m_fieldName Is Nothing) Then
                ' Same /T rules as in Save, but the security manager comes from the doc argument
                ' and the object number is converted with CInt.
                Dim strFieldName As String = PdfUtils.EncryptString(doc.SecurityManager, CInt(Me.objectID), 0, Util.PDFUtil.StringToAsciiBytes(m_fieldName.Trim))
                sb.AppendFormat("/T {0}" & ControlChars.Lf, strFieldName)
            End If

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
