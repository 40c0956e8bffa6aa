Imports System.IO
Imports System.Text

Namespace GARSALIX.Components.PDF4NET.Annotations

	''' <summary>
	''' A view of the 3D artwork (/Type /3DView): its names, the camera and the projection,
	''' background, render mode, lighting, cross sections and nodes the view shows. The parts are
	''' written as their own objects before the view, which refers to them.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class PDF3DView
		Inherits PDF3DEntity

#Region " Members "

		Private _externalName As String = ""
		Private _internalName As String = ""
		''' <summary>
		''' Nothing, or the 12 numbers of the camera-to-world matrix; /MS /M is written with it.
		''' </summary>
		Private _cameraToWorldMatrix As Single()
		Private _centerOfOrbit As Single = 0
		Private _projection As PDF3DProjection
		Private _background As PDF3DBackground
		Private _renderMode As PDF3DRenderMode
		Private _lightingScheme As PDF3DLightingScheme
		Private _crossSections As New PDF3DCrossSectionCollection()
		Private _nodes As New PDF3DNodeCollection()

#End Region

		Public Sub New()
		End Sub

		Public Sub New(ByVal externalName As String)
			_externalName = externalName
		End Sub

#Region " Properties "

		''' <summary>
		''' Gets or sets the name shown to the user for the view (/XN).
		''' </summary>
		Public Property ExternalName() As String
			Get
				Return _externalName
			End Get
			Set(ByVal value As String)
				_externalName = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the name that scripts use for the view (/IN); empty leaves it out.
		''' </summary>
		Public Property InternalName() As String
			Get
				Return _internalName
			End Get
			Set(ByVal value As String)
				_internalName = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the camera-to-world matrix, 12 numbers (/C2W).
		''' </summary>
		Public Property CameraToWorldMatrix() As Single()
			Get
				Return _cameraToWorldMatrix
			End Get
			Set(ByVal value As Single())
				_cameraToWorldMatrix = value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the distance from the camera to the center of orbit (/CO).
		''' </summary>
		Public Property CenterOfOrbit() As Single
			Get
				Return _centerOfOrbit
			End Get
			Set(ByVal value As Single)
				_centerOfOrbit = value
			End Set
		End Property

		Public Property Projection() As PDF3DProjection
			Get
				Return _projection
			End Get
			Set(ByVal value As PDF3DProjection)
				_projection = value
			End Set
		End Property

		Public Property Background() As PDF3DBackground
			Get
				Return _background
			End Get
			Set(ByVal value As PDF3DBackground)
				_background = value
			End Set
		End Property

		Public Property RenderMode() As PDF3DRenderMode
			Get
				Return _renderMode
			End Get
			Set(ByVal value As PDF3DRenderMode)
				_renderMode = value
			End Set
		End Property

		Public Property LightingScheme() As PDF3DLightingScheme
			Get
				Return _lightingScheme
			End Get
			Set(ByVal value As PDF3DLightingScheme)
				_lightingScheme = value
			End Set
		End Property

		Public ReadOnly Property CrossSections() As PDF3DCrossSectionCollection
			Get
				Return _crossSections
			End Get
		End Property

		Public ReadOnly Property Nodes() As PDF3DNodeCollection
			Get
				Return _nodes
			End Get
		End Property

#End Region

#Region " Implementation "

		''' <summary>
		''' The parts that are set, in the order they are numbered and written.
		''' </summary>
		Private Function GetParts() As ArrayList
			Dim parts As New ArrayList()
			If _projection IsNot Nothing Then parts.Add(_projection)
			If _background IsNot Nothing Then parts.Add(_background)
			If _renderMode IsNot Nothing Then parts.Add(_renderMode)
			If _lightingScheme IsNot Nothing Then parts.Add(_lightingScheme)
			parts.AddRange(_crossSections)
			parts.AddRange(_nodes)
			Return parts
		End Function

		''' <summary>
		''' The view dictionary; the parts must be numbered already.
		''' </summary>
		Private Function GetDictionary(ByVal doc As PDFDocument) As String
			Dim sb As New StringBuilder()
			sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/Type /3DView" & vbLf, objectID)
			sb.AppendFormat("/XN {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, PdfCore.PdfUtils.EncodeText(_externalName)))
			If Not String.IsNullOrEmpty(_internalName) Then
				sb.AppendFormat("/IN {0}" & vbLf, PdfUtils.EncryptString(doc.SecurityManager, CInt(objectID), 0, PdfCore.PdfUtils.EncodeText(_internalName)))
			End If
			If _cameraToWorldMatrix IsNot Nothing Then
				sb.Append("/MS /M" & vbLf & "/C2W [")
				For i As Integer = 0 To _cameraToWorldMatrix.Length - 1
					sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} ", _cameraToWorldMatrix(i))
				Next
				sb.Append("]" & vbLf)
				sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/CO {0:0.####}" & vbLf, _centerOfOrbit)
			End If
			If _projection IsNot Nothing Then sb.AppendFormat("/P {0} 0 R" & vbLf, _projection.ObjectNumber)
			If _background IsNot Nothing Then sb.AppendFormat("/BG {0} 0 R" & vbLf, _background.ObjectNumber)
			If _renderMode IsNot Nothing Then sb.AppendFormat("/RM {0} 0 R" & vbLf, _renderMode.ObjectNumber)
			If _lightingScheme IsNot Nothing Then sb.AppendFormat("/LS {0} 0 R" & vbLf, _lightingScheme.ObjectNumber)
			AppendReferences(sb, "/SA", _crossSections)
			AppendReferences(sb, "/NA", _nodes)
			sb.Append(">>" & vbLf & "endobj" & vbLf)
			Return sb.ToString()
		End Function

		''' <summary>
		''' An array of references to the objects of items, "/SA [5 0 R 6 0 R ]"; nothing when it
		''' is empty.
		''' </summary>
		Private Shared Sub AppendReferences(ByVal sb As StringBuilder, ByVal key As String, ByVal items As CollectionBase)
			If items.Count = 0 Then Return
			sb.AppendFormat("{0} [", key)
			For Each item As PDFBaseObject In items
				sb.AppendFormat("{0} 0 R ", item.ObjectNumber)
			Next
			sb.Append("]" & vbLf)
		End Sub

		''' <summary>
		''' Writes the parts, then the view, taking object numbers from objID.
		''' </summary>
		Friend Overrides Sub writeStream(ByVal outputStream As Stream, ByRef objID As Integer)
			For Each part As PDF3DEntity In GetParts()
				part.Document = Document
				part.writeStream(outputStream, objID)
				part.Document = Nothing
			Next
			MyBase.writeStream(outputStream, objID)
			writeStringToStream(outputStream, GetDictionary(Document))
		End Sub

		Friend Overrides Sub AssignObjectsToPage(ByVal outputStream As Stream)
			For Each part As PDF3DEntity In GetParts()
				part.AssignObjectsToPage(outputStream)
			Next
			MyBase.AssignObjectsToPage(outputStream)
		End Sub

		Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
			MyBase.AssignObjectToFirstPage(firstPageID)
			For Each part As PDF3DEntity In GetParts()
				part.AssignObjectToFirstPage(firstPageID)
			Next
		End Sub

		''' <summary>
		''' The parts are numbered before the view, in the order they are written.
		''' </summary>
		Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
			For Each part As PDF3DEntity In GetParts()
				part.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
			Next
			MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
		End Sub

		Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
			If IsSaved(doc.GetSaveSessionID()) Then Return
			For Each part As PDF3DEntity In GetParts()
				part.SaveObject(doc, pdfStream)
			Next
			MyBase.SaveObject(doc, pdfStream)

			Dim start As Long = pdfStream.Position
			WriteObjectToStream(pdfStream, GetDictionary(doc))
			doc.UpdateCrossRefList(objectID, pdfStream.Position - start)
		End Sub

#End Region

	End Class

End Namespace
