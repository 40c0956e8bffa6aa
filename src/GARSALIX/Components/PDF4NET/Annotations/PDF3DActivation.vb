' Writes the activation dictionary of a 3D annotation. It tells a viewer when the artwork becomes
' active and inactive, what state it starts and ends in, and whether the toolbar and navigation UI
' show. The properties only store enum and Boolean choices, which writeStream and SaveObject each
' map to short PDF names, building identical dictionaries. writeStream first runs the base
' writeStream, which in PDF3DEntity calls SaveObject(Stream, Integer). SaveObject(PDFDocument,
' Stream) returns early for an object already written in the current save session and records the
' written byte length in the cross-reference list.
Imports System.Text
Imports System.IO

Namespace GARSALIX.Components.PDF4NET.Annotations

''' <summary>
''' Specifies the rules for the activation and deactivation appearance
''' on a page of the display and interaction with the 3D artwork
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDF3DActivation
	Inherits PDF3DEntity

#Region " Members "

	Private _activationMode As PDF3DActivationMode
	Private _activationState As PDF3DActivationState
	Private _deactivationMode As PDF3DDeactivationMode
	Private _deactivationState As PDF3DDeactivationState
	Private _showToolbar As Boolean
	Private _showUI As Boolean

#End Region

#Region " Constructors "

	Public Sub New()
		' With these defaults the dictionary reads /A /XA, /AIS /L, /D /PI, /DIS /U, /TB true and
		' /NP false. That is, the artwork activates on an explicit user action and deactivates
		' when the page is no longer visible.
		_activationMode = PDF3DActivationMode.ExplicitActivation
		_activationState = PDF3DActivationState.Live
		_deactivationMode = PDF3DDeactivationMode.PageInvisible
		_deactivationState = PDF3DDeactivationState.Uninstantiated
		_showToolbar = True
		_showUI = False
	End Sub

#End Region

#Region " Properties "

	''' <summary>
	''' Specifies the activation mode used
	''' </summary>
	Public Property ActivationMode() As PDF3DActivationMode
		Get
			Return _activationMode
		End Get
		Set(ByVal value As PDF3DActivationMode)
			_activationMode = value
		End Set
	End Property

	''' <summary>
	''' Specifies the type of activation done, live or instantiated
	''' </summary>
	Public Property ActivationState() As PDF3DActivationState
		Get
			Return _activationState
		End Get
		Set(ByVal value As PDF3DActivationState)
			_activationState = value
		End Set
	End Property

	''' <summary>
	''' Specifies the deactivation mode
	''' </summary>
	Public Property DeactivationMode() As PDF3DDeactivationMode
		Get
			Return _deactivationMode
		End Get
		Set(ByVal value As PDF3DDeactivationMode)
			_deactivationMode = value
		End Set
	End Property

	''' <summary>
	''' Specifies the state the artwork is left in after deactivation
	''' </summary>
	Public Property DeactivationState() As PDF3DDeactivationState
		Get
			Return _deactivationState
		End Get
		Set(ByVal value As PDF3DDeactivationState)
			_deactivationState = value
		End Set
	End Property

	''' <summary>
	''' Specifies if the annotation's toolbar should be visible to the user
	''' </summary>
	Public Property ShowToolbar() As Boolean
		Get
			Return _showToolbar
		End Get
		Set(ByVal value As Boolean)
			_showToolbar = value
		End Set
	End Property

	''' <summary>
	''' Specifies if the user is allowed to interact with the 3D artwork
	''' by means of the 3D navigation user interface
	''' </summary>
	Public Property ShowUI() As Boolean
		Get
			Return _showUI
		End Get
		Set(ByVal value As Boolean)
			_showUI = value
		End Set
	End Property

#End Region

#Region " Implementation "

	Friend Overrides Sub writeStream(ByVal fs As Stream, ByRef objID As Integer)
		MyBase.writeStream(fs, objID)

		Dim sb As New StringBuilder
		' objectID is read only after the base writeStream has run, and the object header shares
		' its line with the opening of the dictionary.
		sb.AppendFormat("{0} 0 obj<<" & vbLf, objectID)
		' PageVisible maps to PV, PageOpen to PO and ExplicitActivation to XA. A mode outside
		' these three writes no /A key.
		If _activationMode = PDF3DActivationMode.PageVisible Then
			sb.Append("/A /PV" & vbLf)
		End If
		If _activationMode = PDF3DActivationMode.PageOpen Then
			sb.Append("/A /PO" & vbLf)
		End If
		If _activationMode = PDF3DActivationMode.ExplicitActivation Then
			sb.Append("/A /XA" & vbLf)
		End If

		' Only Instantiated gives /I. Every other state, Live included, falls to the Else branch
		' and writes /L, so /AIS is always present.
		If _activationState = PDF3DActivationState.Instantiated Then
			sb.Append("/AIS /I" & vbLf)
		Else
			sb.Append("/AIS /L" & vbLf)
		End If

		' PageClosed maps to PC, PageInvisible to PI and ExplicitDeactivation to XD. Any other
		' value leaves /D out.
		If _deactivationMode = PDF3DDeactivationMode.PageClosed Then
			sb.Append("/D /PC" & vbLf)
		End If
		If _deactivationMode = PDF3DDeactivationMode.PageInvisible Then
			sb.Append("/D /PI" & vbLf)
		End If
		If _deactivationMode = PDF3DDeactivationMode.ExplicitDeactivation Then
			sb.Append("/D /XD" & vbLf)
		End If

		If _deactivationState = PDF3DDeactivationState.Uninstantiated Then
			sb.Append("/DIS /U" & vbLf)
		End If
		If _deactivationState = PDF3DDeactivationState.Instantiated Then
			sb.Append("/DIS /I" & vbLf)
		End If
		If _deactivationState = PDF3DDeactivationState.Live Then
			sb.Append("/DIS /L" & vbLf)
		End If

		' IIf returns Object, and AppendFormat prints the chosen string, giving the lowercase PDF
		' booleans true and false.
		sb.AppendFormat("/TB {0}" & vbLf, IIf(_showToolbar, "true", "false"))
		sb.AppendFormat("/NP {0}" & vbLf, IIf(_showUI, "true", "false"))

		sb.Append(">>" & vbLf & "endobj" & vbLf)
		writeStringToStream(fs, sb.ToString)
	End Sub

	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
		' An object already written in this save session returns here, so it and its
		' cross-reference entry are produced once.
		If (IsSaved(doc.GetSaveSessionID())) Then Return

		MyBase.SaveObject(doc, pdfStream)

		Dim sb As New StringBuilder
		sb.AppendFormat("{0} 0 obj<<" & vbLf, objectID)
		' These mappings repeat those in writeStream, so a change to one must be made in the other
		' or the two save paths write different dictionaries.
		If _activationMode = PDF3DActivationMode.PageVisible Then
			sb.Append("/A /PV" & vbLf)
		End If
		If _activationMode = PDF3DActivationMode.PageOpen Then
			sb.Append("/A /PO" & vbLf)
		End If
		If _activationMode = PDF3DActivationMode.ExplicitActivation Then
			sb.Append("/A /XA" & vbLf)
		End If

		If _activationState = PDF3DActivationState.Instantiated Then
			sb.Append("/AIS /I" & vbLf)
		Else
			sb.Append("/AIS /L" & vbLf)
		End If

		If _deactivationMode = PDF3DDeactivationMode.PageClosed Then
			sb.Append("/D /PC" & vbLf)
		End If
		If _deactivationMode = PDF3DDeactivationMode.PageInvisible Then
			sb.Append("/D /PI" & vbLf)
		End If
		If _deactivationMode = PDF3DDeactivationMode.ExplicitDeactivation Then
			sb.Append("/D /XD" & vbLf)
		End If

		If _deactivationState = PDF3DDeactivationState.Uninstantiated Then
			sb.Append("/DIS /U" & vbLf)
		End If
		If _deactivationState = PDF3DDeactivationState.Instantiated Then
			sb.Append("/DIS /I" & vbLf)
		End If
		If _deactivationState = PDF3DDeactivationState.Live Then
			sb.Append("/DIS /L" & vbLf)
		End If

		sb.AppendFormat("/TB {0}" & vbLf, IIf(_showToolbar, "true", "false"))
		sb.AppendFormat("/NP {0}" & vbLf, IIf(_showUI, "true", "false"))

		sb.Append(">>" & vbLf & "endobj" & vbLf)

		Dim objsStartPos, objsEndPos As Long
		objsStartPos = pdfStream.Position
		WriteObjectToStream(pdfStream, sb)
		objsEndPos = pdfStream.Position

		' The entry gets the object's byte length, taken from the stream positions around the
		' write.
		doc.UpdateCrossRefList(objectID, objsEndPos - objsStartPos)
	End Sub

#End Region

End Class

End Namespace
