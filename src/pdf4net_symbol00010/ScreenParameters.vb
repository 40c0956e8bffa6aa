' Serializes a PDF dictionary of screen parameters with optional /W, /B, /O and /M entries and an
' optional /F reference to a separate floating-window object. Every save-related override also
' passes the call on to the floating window. As a result, the child is written, counted, given an
' ID and tied to the first page along with this object. The child always comes before this object
' in writing and in ID assignment, so the /F entry can use the child's object number.
' pdf4net_symbol00003 guards per stream, while SaveObject guards per save session and records the
' written length in the cross-reference list.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Fonts


Namespace pdf4net_symbol00010

    Friend Class ScreenParameters
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        Private windowTypeValue As Int32 = -1
        Private backgroundColorValue As String = ""
        ''' <summary>
        ''' -1 omits /O. Other values are written rounded to three decimals with a period as
        ''' separator; for example, 0.5 becomes 0.500.
        ''' </summary>
        Private opacityValue As Single = -1
        Private monitorValue As Int32 = -1
        ''' <summary>
        ''' This is optional. When it is Nothing, no /F entry is written and none of the forwarding
        ''' in the overrides below takes place.
        ''' </summary>
        Private floatingWindowValue As Global.pdf4net_symbol00002.pdf4net_symbol00004

        Public Property WindowType() As Int32
            Get
                Return windowTypeValue
            End Get
            Set(ByVal value As Int32)
                windowTypeValue = value
            End Set
        End Property

        Public Property BackgroundColor() As String
            Get
                Return backgroundColorValue
            End Get
            Set(ByVal value As String)
                backgroundColorValue = value
            End Set
        End Property

        Public Property Opacity() As Single
            Get
                Return opacityValue
            End Get
            Set(ByVal value As Single)
                opacityValue = value
            End Set
        End Property

        Public Property Monitor() As Int32
            Get
                Return monitorValue
            End Get
            Set(ByVal value As Int32)
                monitorValue = value
            End Set
        End Property

        Public Property FloatingWindow() As Global.pdf4net_symbol00002.pdf4net_symbol00004
            Get
                Return floatingWindowValue
            End Get
            Set(ByVal value As Global.pdf4net_symbol00002.pdf4net_symbol00004)
                floatingWindowValue = value
            End Set
        End Property


        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef offset As Int32)
            If isObjectSaved AndAlso stream Is lastSaveObjectStream Then
                Return
            End If
            ' The floating window goes out first. It is written between two SourceDocument
            ' calls, the first given this document and the second given Nothing.
            If floatingWindowValue IsNot Nothing Then
                floatingWindowValue.SourceDocument = document
                floatingWindowValue.pdf4net_symbol00003(stream, offset)
                floatingWindowValue.SourceDocument = Nothing
            End If
            MyBase.pdf4net_symbol00003(stream, offset)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If windowTypeValue <> -1 Then
                sb.AppendFormat("/W {0}" & vbLf, windowTypeValue)
            End If
            ' The background color text is written verbatim after /B, so it must already be valid
            ' PDF syntax.
            If backgroundColorValue <> "" Then
                sb.AppendFormat("/B {0}" & vbLf, backgroundColorValue)
            End If
            If opacityValue <> -1 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/O {0:0.000}" & vbLf, opacityValue)
            End If
            If monitorValue <> -1 Then
                sb.AppendFormat("/M {0}" & vbLf, monitorValue)
            End If
            If floatingWindowValue IsNot Nothing Then
                ' The child is referenced as an indirect object, "n 0 R", using its ObjectNumber.
                ' The child's own write has already run earlier in this method.
                sb.AppendFormat("/F {0} 0 R" & vbLf, floatingWindowValue.ObjectNumber)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

        Friend Overrides Sub pdf4net_symbol00004(ByVal stream As Stream)
            ' This forwards to the floating window first and then to the base, the same
            ' child-first order as the other overrides.
            If floatingWindowValue IsNot Nothing Then
                floatingWindowValue.pdf4net_symbol00004(stream)
            End If
            MyBase.pdf4net_symbol00004(stream)
        End Sub

        Friend Overrides Function pdf4net_symbol00005(ByVal sessionID As Guid) As Int32
            ' The base result is discarded. The returned count is 0 when there is no floating
            ' window or when it was already saved to a stream in this session. Otherwise it is 1
            ' for the window plus whatever the window's own count returns.
            MyBase.pdf4net_symbol00005(sessionID)
            Dim counter As Int32 = 0
            If floatingWindowValue IsNot Nothing Then
                If Not floatingWindowValue.isObjectSavedToStream(sessionID) Then
                    counter += 1
                    counter += floatingWindowValue.pdf4net_symbol00005(sessionID)
                End If
            End If
            ' This object is marked as counted on every call, whether or not a floating window was
            ' counted.
            isObjectCounted = True
            Return counter
        End Function

        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Int32)
            MyBase.AssignObjectToFirstPage(firstPageID)
            If floatingWindowValue IsNot Nothing Then
                floatingWindowValue.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub

        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Int32, ByRef pdfObjectID As Int64, ByVal assignMode As Int32)
            ' The same ByRef counter goes first to the child and then to the base, so the child is
            ' handled before this object.
            If floatingWindowValue IsNot Nothing Then
                floatingWindowValue.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            ' This runs only after this object's own session check has passed. If this object was
            ' already saved in the session, this call does not reach the child's SaveObject.
            If floatingWindowValue IsNot Nothing Then
                floatingWindowValue.SaveObject(doc, pdfStream)
            End If
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If windowTypeValue <> -1 Then
                sb.AppendFormat("/W {0}" & vbLf, windowTypeValue)
            End If
            If backgroundColorValue <> "" Then
                sb.AppendFormat("/B {0}" & vbLf, backgroundColorValue)
            End If
            If opacityValue <> -1 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/O {0:0.000}" & vbLf, opacityValue)
            End If
            If monitorValue <> -1 Then
                sb.AppendFormat("/M {0}" & vbLf, monitorValue)
            End If
            If floatingWindowValue IsNot Nothing Then
                sb.AppendFormat("/F {0} 0 R" & vbLf, floatingWindowValue.ObjectNumber)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' Only this object's bytes are measured, because the child's write finished before
            ' startOffset was read.
            Dim startOffset As Int64 = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Int64 = pdfStream.Position
            doc.UpdateCrossRefList(objectID, endOffset - startOffset)
        End Sub
    End Class

End Namespace
