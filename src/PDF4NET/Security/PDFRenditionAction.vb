' Writes a rendition action: an /OP operation code, an /AN reference to an annotation, and an /R
' reference to a PDFRendition object that this action creates and owns. Every lifecycle override
' (numbering, saving, cross-reference positions and first-page assignment) passes the call on to
' the rendition as well as the base class. Except for first-page assignment, the rendition is
' handled first. Save takes the /AN number from lastID once the rendition and base saves have run,
' while SaveObject takes it from the annotation field.
Imports PDF4NET.Annotations
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Actions

Namespace PDF4NET.Security

    Friend Class PDFRenditionAction
        Inherits PDFAction

#Region "Private vars"
        ' OP
        Protected m_operation As Integer
        ' R
        Protected m_rendition As PDFRendition

#End Region

        Public Sub New()
            ' A new action always has a rendition, although the property setter can replace it
            ' with Nothing.
            m_rendition = New PDFRendition
        End Sub

        Public Property Rendition() As PDFRendition
            Get
                Return m_rendition
            End Get
            Set(ByVal Value As PDFRendition)
                m_rendition = Value
            End Set
        End Property

        Public Property Operation() As Integer
            Get
                Return m_operation
            End Get
            Set(ByVal Value As Integer)
                m_operation = Value
            End Set
        End Property

        ''' <summary>
        ''' The rendition takes the next number before the action, so its number is known when /R is
        ''' written.
        ''' </summary>
        Friend Overrides Sub AssignID(ByRef lastID As Integer)
            If Not (Me.m_rendition Is Nothing) Then
                m_rendition.AssignID(lastID)
            End If

            MyBase.AssignID(lastID)
        End Sub

        ''' <summary>
        ''' The rendition is linked to this document and written first, so its object comes before
        ''' the action in the stream and can advance lastID.
        ''' </summary>
        Friend Overrides Sub Save(ByVal pdfStream As System.IO.Stream, ByRef lastID As Integer)
            If Not (Me.m_rendition Is Nothing) Then
                m_rendition.SetDocument(document)
                m_rendition.Save(pdfStream, lastID)
            End If

            MyBase.Save(pdfStream, lastID)

            Dim mySB As New System.Text.StringBuilder

            mySB.AppendFormat( _
                    "{0} 0 obj" & ControlChars.Lf & "<<" & _
                    ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Rendition" & _
                    ControlChars.Lf & "/OP {1}" & ControlChars.Lf & _
                    "/AN {2} 0 R" & ControlChars.Lf, _
                    Me.objectID, m_operation, lastID)
            ' /R is written only when a rendition is present.
            If Not (Me.m_rendition Is Nothing) Then
                mySB.AppendFormat("/R {0} 0 R" & ControlChars.Lf, m_rendition.ObjectNumber)
            End If

            mySB.Append(">>" & ControlChars.Lf & "endobj" & ControlChars.Lf)


            writeStringToStream(pdfStream, mySB.ToString)
        End Sub

        ''' <summary>
        ''' The rendition's cross-reference line is written before the action's, matching the order
        ''' the two objects were saved in.
        ''' </summary>
        Friend Overrides Sub SetPositionInFile(ByVal pdfStream As System.IO.Stream)
            If Not (Me.m_rendition Is Nothing) Then
                m_rendition.SetPositionInFile(pdfStream)
            End If

            MyBase.SetPositionInFile(pdfStream)
        End Sub
        ''' <summary>
        ''' Unlike the other overrides, this one calls the base class before the rendition.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If Not (Me.m_rendition Is Nothing) Then
                m_rendition.AssignObjectToFirstPage(firstPageID)
            End If

        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)

            If IsSaved(doc.GetSaveSessionID()) Then
                Exit Sub
            End If

            ' The rendition is written before the action dictionary, as in Save.
            Me.m_rendition.SaveObject(doc, pdfStream)

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New System.Text.StringBuilder

            sb.AppendFormat( _
                "{0} 0 obj" & ControlChars.Lf & "<<" & _
                ControlChars.Lf & "/Type /Action" & ControlChars.Lf & "/S /Rendition" & _
                ControlChars.Lf & "/OP {1}" & ControlChars.Lf & _
                "/AN {2} 0 R" & ControlChars.Lf, _
                Me.objectID, m_operation, annotation.ObjectNumber)


            If Not (Me.m_rendition Is Nothing) Then
                sb.AppendFormat("/R {0} 0 R" & ControlChars.Lf, m_rendition.ObjectNumber)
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

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' The rendition is numbered before the action, so its ObjectNumber is ready when
            ' SaveObject writes /R.
            Me.m_rendition.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub
    End Class

End Namespace
