Imports System
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Security

Namespace GARSALIX.Components.PDF4NET.Annotations

''' <summary>
''' This objects defines the animation style to be used for 3D animations
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDF3DAnimation
	Inherits PDF3DEntity

#Region " Members "

	''' <summary>
	''' The enum member name is written as the /Subtype name, so renaming a member changes the
	''' output.
	''' </summary>
	Private animationType As PDF3DAnimationType
	''' <summary>
	''' Not validated and 0 by default. It is written exactly as given.
	''' </summary>
	Private _playCount As Integer
	''' <summary>
	''' TimeMultiplier keeps this value above zero, and the constructor starts it at 1.
	''' </summary>
	Private timeScale As Single

#End Region

#Region " Constructors "

	Public Sub New()
		Me.animationType = PDF3DAnimationType.None
		timeScale = 1.0F
	End Sub

	Public Sub New(ByVal type As PDF3DAnimationType)
		Me.New()

		animationType = type
	End Sub

#End Region

#Region " Properties "

	''' <summary>
	''' Specifies the animation style to be used when displaying the artwork.
	''' </summary>
	Public Property Type() As PDF3DAnimationType
		Get
			Return animationType
		End Get
		Set(ByVal Value As PDF3DAnimationType)
			animationType = Value
		End Set
	End Property

	''' <summary>
	''' Specifies the number of times to play the animation
	''' </summary>
	Public Property PlayCount() As Integer
		Get
			Return _playCount
		End Get
		Set(ByVal Value As Integer)
			_playCount = Value
		End Set
	End Property

	''' <summary>
	''' Specifies a scale factor to be applied to the animation speed.
	''' </summary>
	Public Property TimeMultiplier() As Single
		Get
			Return timeScale
		End Get
		Set(ByVal value As Single)
			timeScale = value

			' Zero or negative values fall back to 1. For example, setting -2 stores 1.
			If (timeScale <= 0.0F) Then
				timeScale = 1.0F
			End If
		End Set
	End Property

#End Region

#Region " Implementation "

	Friend Overrides Sub writeStream(ByVal fs As Stream, ByRef objID As Integer)
		MyBase.writeStream(fs, objID)

		Dim sb As New StringBuilder
		' The format 0.#### keeps at most four decimals: 1.5 writes 1.5, 0.33333 writes 0.3333,
		' and 2 writes 2.
		sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj<</Type /3DAnimationStyle /Subtype /{1} /PC {2} /TM {3:0.####}>>" & vbLf & "endobj" & vbLf, objectID, animationType, _playCount, timeScale)

		writeStringToStream(fs, sb.ToString)
	End Sub

	Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
		If (IsSaved(doc.GetSaveSessionID())) Then Return

		MyBase.SaveObject(doc, pdfStream)

		Dim sb As New StringBuilder
		sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj<</Type /3DAnimationStyle /Subtype /{1} /PC {2} /TM {3:0.####}>>" & vbLf & "endobj" & vbLf, objectID, animationType, _playCount, timeScale)

		Dim objsStartPos, objsEndPos As Long
		objsStartPos = pdfStream.Position
		WriteObjectToStream(pdfStream, sb)
		objsEndPos = pdfStream.Position

		doc.UpdateCrossRefList(objectID, objsEndPos - objsStartPos)
	End Sub

#End Region

End Class

End Namespace
