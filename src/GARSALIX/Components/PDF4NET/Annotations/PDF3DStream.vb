' Writes an embedded 3D artwork stream whose dictionary points to its dependent objects. These are
' an optional JavaScript object built from OnInstantiate, one object per preset view and an
' optional animation. Every pass over the object tree follows the same rule. The script is
' included only when OnInstantiate is non-empty, every view is included, and the animation only
' when it is set. Assigning IDs, assigning pages and saving all follow that rule, so each
' referenced object is handled. Dependents are saved before the dictionary that names them, and
' the raw Content bytes follow as the stream data.
Imports GARSALIX.Components.PDF4NET
Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Annotations
    ''' <summary>
    ''' Represents 3D stream object containing 3D artwork streams
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> Public Class PDF3DStream
        Inherits PDF3DEntity

        ''' <summary>
        ''' Written as the stream data after passing through EncryptBytes. No other processing of
        ''' these bytes appears in this class.
        ''' </summary>
        Private _content As Byte()

        ''' <summary>
        ''' One holder object is reused across saves, and its Content is rebuilt from OnInstantiate
        ''' each time the stream is written.
        ''' </summary>
        Private _onInstantiateReference As New PDFInternalObjects.PDFDataStream()
        Private _onInstantiate As String
        Private _viewCollection As New PDF3DViewCollection()
        ''' <summary>
        ''' Not validated in the setter; the writers replace an out-of-range index with 0.
        ''' </summary>
        Private _defaultView As Integer
        Private _animation As PDF3DAnimation

        ''' <summary>
        ''' Gets or sets 3D artwork raw content
        ''' </summary>
        Public Property Content() As Byte()
            Get
                Return _content
            End Get
            Set(ByVal value As Byte())
                _content = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets JavaScript to be run when the 3D annotation is instantiated
        ''' </summary>
        Public Property OnInstantiate() As String
            Get
                Return _onInstantiate
            End Get
            Set(ByVal value As String)
                _onInstantiate = value
            End Set
        End Property

        ''' <summary>
        ''' Gets a collection of preset views of the 3D artwork
        ''' </summary>
        Public ReadOnly Property Views() As PDF3DViewCollection
            Get
                Return _viewCollection
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets default view index from Views collection 
        ''' </summary>
        Public Property DefaultView() As Integer
            Get
                Return _defaultView
            End Get
            Set(ByVal value As Integer)
                _defaultView = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets model animation
        ''' </summary>
        Public Property Animation() As PDF3DAnimation
            Get
                Return _animation
            End Get
            Set(ByVal value As PDF3DAnimation)
                _animation = value
            End Set
        End Property

        ''' <summary>
        ''' Writes object to output stream
        ''' </summary>
        ''' <param name="outputStream">Stream to write object to</param>
        ''' <param name="objID">Running object number</param>
        Friend Overrides Sub writeStream(ByVal outputStream As System.IO.Stream, ByRef objID As Integer)

            If Not String.IsNullOrEmpty(_onInstantiate) Then
                ' The text is stored as UTF-16 big-endian with a leading U+FEFF, which the
                ' encoding writes as the bytes FE FF, so the script string carries its byte-order
                ' mark.
                _onInstantiateReference.Content = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & _onInstantiate)
                ' The document is attached only for the duration of the child's write and detached
                ' afterwards, so the child holds no document reference between saves.
                _onInstantiateReference.document = document
                _onInstantiateReference.SaveObject(outputStream, objID)
                _onInstantiateReference.document = Nothing
            End If

            Dim i As Integer
            For i = 0 To _viewCollection.Count - 1
                _viewCollection(i).document = document
                _viewCollection(i).writeStream(outputStream, objID)
                _viewCollection(i).document = Nothing
            Next

            If Not _animation Is Nothing Then
                _animation.document = document
                _animation.writeStream(outputStream, objID)
                _animation.document = Nothing
            End If

            ' The base write comes after all dependents, so their objects precede this one in the
            ' output.
            MyBase.writeStream(outputStream, objID)

            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj<<" & vbLf & "/Type /3D" & vbLf & "/Subtype /U3D" & vbLf, objectID)

            If (Not String.IsNullOrEmpty(_onInstantiate)) Then
                ' ObjectNumber is read only after the dependent was written above, which is why
                ' the dependents are handled first.
                sb.AppendFormat("/OnInstantiate {0} 0 R" & vbLf, _onInstantiateReference.ObjectNumber)
            End If
            If Not _animation Is Nothing Then
                sb.AppendFormat("/AN {0} 0 R" & vbLf, _animation.ObjectNumber)
            End If

            If (_viewCollection.Count > 0) Then
                ' With 3 views, DefaultView 5 or -1 gives /DV 0, while DefaultView 2 gives /DV 2;
                ' with no views neither /DV nor /VA is written.
                If _defaultView < 0 OrElse _defaultView >= _viewCollection.Count Then
                    sb.Append("/DV 0" & vbLf)
                Else
                    sb.AppendFormat("/DV {0}" & vbLf, _defaultView)
                End If

                sb.Append("/VA [")

                ' /VA lists the views in collection order, so /DV indexes into this same order.
                For i = 0 To _viewCollection.Count - 1
                    sb.AppendFormat("{0} 0 R ", _viewCollection(i).ObjectNumber)
                Next

                sb.Append("]" & vbLf)
            End If

            ' The object ID is passed to EncryptBytes along with the security manager; /Length is
            ' taken from the returned array, not from Content.
            Dim encodedData As Byte() = Util.PDFUtil.EncryptBytes(_content, document.SecurityManager, CInt(objectID))
            ' FlateDecode is declared for whatever bytes EncryptBytes returns, so readers will
            ' inflate the stream data.
            sb.Append("/Filter /FlateDecode" & vbLf)
            ' A null result gives /Length 0 and an empty stream body, matching the skipped Write
            ' below.
            sb.AppendFormat("/Length {0}" & vbLf, If(encodedData IsNot Nothing, encodedData.Length, 0))
            sb.Append(">>" & vbLf & "stream" & vbLf)

            writeStringToStream(outputStream, sb.ToString())

            If encodedData IsNot Nothing Then
                outputStream.Write(encodedData, 0, encodedData.Length)
            End If
            writeStringToStream(outputStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
        End Sub

        ''' <summary>
        ''' Dependents are visited before the base, in the same order and under the same conditions
        ''' as in writeStream.
        ''' </summary>
        Friend Overrides Sub AssignObjectsToPage(ByVal outputStream As System.IO.Stream)

            If Not String.IsNullOrEmpty(_onInstantiate) Then

                _onInstantiateReference.AssignObjectsToPage(outputStream)
            End If

            Dim i As Integer
            For i = 0 To _viewCollection.Count - 1

                _viewCollection(i).AssignObjectsToPage(outputStream)
            Next

            If Not _animation Is Nothing Then

                _animation.AssignObjectsToPage(outputStream)
            End If

            MyBase.AssignObjectsToPage(outputStream)

        End Sub

        ''' <summary>
        ''' Assigns to page first created PDF object
        ''' </summary>
        ''' <param name="firstPageID">First page ID</param>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)

            ' Here the base is called first and the dependents afterwards, the reverse of the
            ' other traversal methods.
            MyBase.AssignObjectToFirstPage(firstPageID)

            If Not String.IsNullOrEmpty(_onInstantiate) Then

                _onInstantiateReference.AssignObjectToFirstPage(firstPageID)
            End If

            Dim i As Integer
            For i = 0 To _viewCollection.Count - 1

                _viewCollection(i).AssignObjectToFirstPage(firstPageID)
            Next

            If Not _animation Is Nothing Then

                _animation.AssignObjectToFirstPage(firstPageID)
            End If

        End Sub

        ''' <summary>
        ''' Assigns ID to object
        ''' </summary>
        ''' <param name="saveSessionID">Save session ID</param>
        ''' <param name="pdfObjectID">ID of object to assign</param>
        ''' <param name="assignMode">Object ID assign mode</param>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)

            ' pdfObjectID is passed by reference through each dependent in turn and then to the
            ' base, so the dependents are handled before this object itself.
            If Not String.IsNullOrEmpty(_onInstantiate) Then

                _onInstantiateReference.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            Dim i As Integer
            For i = 0 To _viewCollection.Count - 1

                _viewCollection(i).AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Next

            If Not _animation Is Nothing Then

                _animation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)

        End Sub

        ''' <summary>
        ''' Uses the same traversal and dictionary as writeStream, with the save-session check and
        ''' cross-reference bookkeeping of the document-based save.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

            ' A stream already saved in this session returns at once, and its dependents are
            ' skipped along with it.
            If (IsSaved(doc.GetSaveSessionID())) Then Return

            If Not String.IsNullOrEmpty(_onInstantiate) Then
                ' The script bytes are rebuilt on every save, so a changed OnInstantiate takes
                ' effect without any extra step.
                _onInstantiateReference.Content = System.Text.Encoding.BigEndianUnicode.GetBytes(ChrW(&HFEFF) & _onInstantiate)
                _onInstantiateReference.SaveObject(doc, pdfStream)
            End If

            Dim i As Integer
            For i = 0 To _viewCollection.Count - 1
                _viewCollection(i).SaveObject(doc, pdfStream)
            Next


            If Not _animation Is Nothing Then
                _animation.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder
            sb.AppendFormat("{0} 0 obj<<" & vbLf & "/Type /3D" & vbLf & "/Subtype /U3D" & vbLf, objectID)

            If Not String.IsNullOrEmpty(_onInstantiate) Then
                sb.AppendFormat("/OnInstantiate {0} 0 R" & vbLf, _onInstantiateReference.ObjectNumber)
            End If

            If Not _animation Is Nothing Then
                sb.AppendFormat("/AN {0} 0 R" & vbLf, _animation.ObjectNumber)
            End If

            If _viewCollection.Count > 0 Then
                If _defaultView < 0 OrElse _defaultView >= _viewCollection.Count Then
                    sb.Append("/DV 0" & vbLf)
                Else
                    sb.AppendFormat("/DV {0}" & vbLf, _defaultView)
                End If

                sb.Append("/VA [")

                For i = 0 To _viewCollection.Count - 1
                    sb.AppendFormat("{0} 0 R ", _viewCollection(i).ObjectNumber)
                Next

                sb.Append("]" & vbLf)
            End If

            Dim encodedData As Byte() = Util.PDFUtil.EncryptBytes(_content, doc.SecurityManager, CInt(objectID))
            sb.Append("/Filter /FlateDecode" & vbLf)
            sb.AppendFormat("/Length {0}" & vbLf, If(encodedData IsNot Nothing, encodedData.Length, 0))
            sb.Append(">>" & vbLf & "stream" & vbLf)

            ' The measured span covers the dictionary, the raw data and the closing keywords, so
            ' the length recorded below includes the stream body.
            Dim pos As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)

            If encodedData IsNot Nothing Then pdfStream.Write(encodedData, 0, encodedData.Length)
            Me.WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)
            Dim newPos As Long = pdfStream.Position

            doc.UpdateCrossRefList(objectID, newPos - pos)
        End Sub
    End Class
End Namespace
