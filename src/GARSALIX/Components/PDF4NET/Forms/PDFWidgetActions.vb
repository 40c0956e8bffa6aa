Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Forms

    ''' <summary>
    ''' Defines the collection of actions which may be invoked by
    ''' interaction with form fields.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class PDFWidgetActions
        Inherits PDFObject

#Region "Variables"

        ''' <summary>
        ''' The widget annotation that owns these actions; only the constructor sets it.
        ''' </summary>
        Private formField As PDFWidgetAnnotation

        ''' <summary>
        ''' Copied onto each set action just before that action is written in Load, so it should be
        ''' set before Load runs.
        ''' </summary>
        Private _document As PDFDocument

        Private _mouseEnter As Actions.PDFAction

        Private _mouseExit As Actions.PDFAction

        Private _mouseDown As Actions.PDFAction

        Private _mouseUp As Actions.PDFAction

        Private _focus As Actions.PDFAction

        Private _blur As Actions.PDFAction

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Creates instance of <see cref="PDFWidgetActions"/> class.
        ''' </summary>
        ''' <param name="widgetAnnotation">The widget annotation that owns these actions.</param>
        ''' <remarks></remarks>
        Friend Sub New(ByVal widgetAnnotation As PDFWidgetAnnotation)
            Me.formField = widgetAnnotation
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets or sets the current document.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Document() As PDFDocument
            Get
                Return _document
            End Get
            Set(ByVal Value As PDFDocument)
                _document = Value
            End Set
        End Property

        ''' <summary>
        ''' action performed when cursor enters the  field's active area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property MouseEnter() As Actions.PDFAction
            Get
                Return _mouseEnter
            End Get
            Set(ByVal Value As Actions.PDFAction)
                _mouseEnter = Value
            End Set
        End Property

        ''' <summary>
        ''' action performed when cursor exits the field's active area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property MouseExit() As Actions.PDFAction
            Get
                Return _mouseExit
            End Get
            Set(ByVal Value As Actions.PDFAction)
                _mouseExit = Value
            End Set
        End Property

        ''' <summary>
        ''' action performed when mouse button is pressed inside the field's active area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property MouseDown() As Actions.PDFAction
            Get
                Return _mouseDown
            End Get
            Set(ByVal Value As Actions.PDFAction)
                _mouseDown = Value
            End Set
        End Property

        ''' <summary>
        ''' action performed when mouse button is released inside the field's active area.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property MouseUp() As Actions.PDFAction
            Get
                Return _mouseUp
            End Get
            Set(ByVal Value As Actions.PDFAction)
                _mouseUp = Value
            End Set
        End Property

        ''' <summary>
        ''' action performed when field receives the input focus.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Focus() As Actions.PDFAction
            Get
                Return _focus
            End Get
            Set(ByVal Value As Actions.PDFAction)
                _focus = Value
            End Set
        End Property

        ''' <summary>
        ''' action performed when field loses the input focus.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Blur() As Actions.PDFAction
            Get
                Return _blur
            End Get
            Set(ByVal Value As Actions.PDFAction)
                _blur = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Determines whether the object is empty.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function IsEmpty() As Boolean
            ' True only when none of the six actions is set; any single action makes the object
            ' non-empty.
            Return _mouseEnter Is Nothing AndAlso _
                   _mouseExit Is Nothing AndAlso _
                   _mouseUp Is Nothing AndAlso _
                   _mouseDown Is Nothing AndAlso _
                   _focus Is Nothing AndAlso _
                   _blur Is Nothing
        End Function

        ''' <summary>
        ''' Writes the defined actions and then the dictionary of this object to the specified stream.
        ''' </summary>
        ''' <param name="pdfStream">The stream that receives the object data.</param>
        ''' <param name="startxref">The offset value passed on to the actions and the base object.</param>
        ''' <remarks></remarks>
        Friend Overrides Sub _SaveObjectInStream(ByVal pdfStream As Stream, ByRef startxref As Integer)
            ' Each set action is written as its own object before this dictionary and gets the
            ' document first so its Load has it. startxref is passed by reference through every
            ' call, so any change an action makes carries into the next action and the base.
            If _mouseEnter IsNot Nothing Then
                _mouseEnter.Document = _document
                _mouseEnter._SaveObjectInStream(pdfStream, startxref)
            End If
            If _mouseExit IsNot Nothing Then
                _mouseExit.Document = _document
                _mouseExit._SaveObjectInStream(pdfStream, startxref)
            End If
            If _mouseUp IsNot Nothing Then
                _mouseUp.Document = _document
                _mouseUp._SaveObjectInStream(pdfStream, startxref)
            End If
            If _mouseDown IsNot Nothing Then
                _mouseDown.Document = _document
                _mouseDown._SaveObjectInStream(pdfStream, startxref)
            End If
            If _focus IsNot Nothing Then
                _focus.Document = _document
                _focus._SaveObjectInStream(pdfStream, startxref)
            End If
            If _blur IsNot Nothing Then
                _blur.Document = _document
                _blur._SaveObjectInStream(pdfStream, startxref)
            End If
            Dim builder As StringBuilder = New StringBuilder()

            ' The base step runs after all actions and before the dictionary text is built and
            ' written.
            MyBase._SaveObjectInStream(pdfStream, startxref)

            ' Each action is referenced by its object number, e.g. an enter action numbered 12
            ' gives "/E 12 0 R". Keys follow the PDF additional-actions dictionary: E enter, X
            ' exit, U up, D down, Fo focus, Bl blur. Unset actions leave their key out, so with
            ' none set the dictionary is empty.
            builder.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)

            If _mouseEnter IsNot Nothing Then
                builder.AppendFormat("/E {0} 0 R ", _mouseEnter.ObjectNumber)
            End If
            If _mouseExit IsNot Nothing Then
                builder.AppendFormat("/X {0} 0 R ", _mouseExit.ObjectNumber)
            End If
            If _mouseUp IsNot Nothing Then
                builder.AppendFormat("/U {0} 0 R ", _mouseUp.ObjectNumber)
            End If
            If _mouseDown IsNot Nothing Then
                builder.AppendFormat("/D {0} 0 R ", _mouseDown.ObjectNumber)
            End If
            If _focus IsNot Nothing Then
                builder.AppendFormat("/Fo {0} 0 R ", _focus.ObjectNumber)
            End If
            If _blur IsNot Nothing Then
                builder.AppendFormat("/Bl {0} 0 R ", _blur.ObjectNumber)
            End If
            builder.Append(">>" & vbLf & "endobj" & vbLf)

            WriteStringToStream(pdfStream, builder.ToString())
        End Sub

        ''' <summary>
        ''' Passes the specified stream to the defined actions and then to the base object.
        ''' </summary>
        ''' <param name="pdfStream">The stream pointing to PDF file.</param>
        ''' <remarks></remarks>
        Friend Overrides Sub _SaveXReference(ByVal pdfStream As Stream)
            ' Actions are visited in the same order as in Load and SaveObject, then the base.
            If _mouseEnter IsNot Nothing Then
                _mouseEnter._SaveXReference(pdfStream)
            End If
            If _mouseExit IsNot Nothing Then
                _mouseExit._SaveXReference(pdfStream)
            End If
            If _mouseUp IsNot Nothing Then
                _mouseUp._SaveXReference(pdfStream)
            End If
            If _mouseDown IsNot Nothing Then
                _mouseDown._SaveXReference(pdfStream)
            End If
            If _focus IsNot Nothing Then
                _focus._SaveXReference(pdfStream)
            End If
            If _blur IsNot Nothing Then
                _blur._SaveXReference(pdfStream)
            End If

            MyBase._SaveXReference(pdfStream)
        End Sub

#End Region

#Region "Friend Methods"

        ''' <summary>
        ''' Assigns the object to the first page.
        ''' </summary>
        ''' <param name="firstPageID">The ID of the first page.</param>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            ' Every set action receives the first page ID before the base object does.
            If _mouseEnter IsNot Nothing Then
                _mouseEnter.AssignObjectToFirstPage(firstPageID)
            End If
            If _mouseExit IsNot Nothing Then
                _mouseExit.AssignObjectToFirstPage(firstPageID)
            End If
            If _mouseUp IsNot Nothing Then
                _mouseUp.AssignObjectToFirstPage(firstPageID)
            End If
            If _mouseDown IsNot Nothing Then
                _mouseDown.AssignObjectToFirstPage(firstPageID)
            End If
            If _focus IsNot Nothing Then
                _focus.AssignObjectToFirstPage(firstPageID)
            End If
            If _blur IsNot Nothing Then
                _blur.AssignObjectToFirstPage(firstPageID)
            End If

            MyBase.AssignObjectToFirstPage(firstPageID)
        End Sub

        ''' <summary>
        ''' Assigns objects IDs before saving.
        ''' </summary>
        ''' <param name="saveSessionID">The identifier of the current saving session.</param>
        ''' <param name="pdfObjectID">Current object identifier.</param>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, _
                                                      ByVal assignMode As Integer)
            ' pdfObjectID is passed by reference through each action in turn and then to the base,
            ' so numbers are handed out in this order. The actions need their numbers before
            ' SaveObject writes references to them.
            If _mouseEnter IsNot Nothing Then
                _mouseEnter.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _mouseExit IsNot Nothing Then
                _mouseExit.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _mouseUp IsNot Nothing Then
                _mouseUp.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _mouseDown IsNot Nothing Then
                _mouseDown.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _focus IsNot Nothing Then
                _focus.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If _blur IsNot Nothing Then
                _blur.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Saves the object to the specified PDF document and outputs
        ''' the object data into specified stream.
        ''' </summary>
        ''' <param name="doc">PDF document where the object should be saved.</param>
        ''' <param name="pdfStream">The stream to output object data.</param>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' Stops a second write of this object, and of its actions, within the same save
            ' session.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            ' Actions are saved first so every object this dictionary refers to is written too.
            If _mouseEnter IsNot Nothing Then
                _mouseEnter.SaveObject(doc, pdfStream)
            End If
            If _mouseExit IsNot Nothing Then
                _mouseExit.SaveObject(doc, pdfStream)
            End If
            If _mouseUp IsNot Nothing Then
                _mouseUp.SaveObject(doc, pdfStream)
            End If
            If _mouseDown IsNot Nothing Then
                _mouseDown.SaveObject(doc, pdfStream)
            End If
            If _focus IsNot Nothing Then
                _focus.SaveObject(doc, pdfStream)
            End If
            If _blur IsNot Nothing Then
                _blur.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim builder As StringBuilder = New StringBuilder()

            ' Same dictionary text as in Load; the two must be kept in step.
            builder.AppendFormat("{0} 0 obj" & vbLf & "<<", objectID)

            If _mouseEnter IsNot Nothing Then
                builder.AppendFormat("/E {0} 0 R ", _mouseEnter.ObjectNumber)
            End If
            If _mouseExit IsNot Nothing Then
                builder.AppendFormat("/X {0} 0 R ", _mouseExit.ObjectNumber)
            End If
            If _mouseUp IsNot Nothing Then
                builder.AppendFormat("/U {0} 0 R ", _mouseUp.ObjectNumber)
            End If
            If _mouseDown IsNot Nothing Then
                builder.AppendFormat("/D {0} 0 R ", _mouseDown.ObjectNumber)
            End If
            If _focus IsNot Nothing Then
                builder.AppendFormat("/Fo {0} 0 R ", _focus.ObjectNumber)
            End If
            If _blur IsNot Nothing Then
                builder.AppendFormat("/Bl {0} 0 R ", _blur.ObjectNumber)
            End If
            builder.Append(">>" & vbLf & "endobj" & vbLf)

            ' The recorded size covers only the bytes written for this object, e.g. a start of
            ' 1000 and an end of 1062 give 62.
            Dim startPos As Long = pdfStream.Position

            WriteObjectToStream(pdfStream, builder)

            Dim endPos As Long = pdfStream.Position

            doc.UpdateCrossRefList(objectID, endPos - startPos)
        End Sub

#End Region

    End Class

End Namespace
