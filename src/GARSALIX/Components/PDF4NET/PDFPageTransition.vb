Imports System.Text

Namespace GARSALIX.Components.PDF4NET
''' <summary>
''' Class used for defining transitions for a page.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public NotInheritable Class PDFPageTransition
    Inherits PDFObject
    ''' <summary>
    ''' Defaults are a one-second transition, one second of page display, and no effect.
    ''' </summary>
    Private transDuration As Single = 1
    Private pageDur As Single = 1
    Private transEffect As PageTransitionEffect = PageTransitionEffect.NoEffect
    Private dimension As TransitionDimension = TransitionDimension.Horizontal
    Private motionDirection As TransitionMotionDirection = TransitionMotionDirection.Inward
    Private angleDirection As TransitionAngleDirection = TransitionAngleDirection.A0
#Region "Public Fields"
    ''' <summary>
    ''' Gets or sets the transition duration in seconds.
    ''' </summary>
    ''' <value>The transition duration in seconds.</value>
    ''' <remarks></remarks>
    Public Property TransitionDuration() As Single
        Get
            Return Me.transDuration
        End Get
        Set(ByVal Value As Single)
            Me.transDuration = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the time, in seconds, the page will be visible during presentations.
    ''' </summary>
    ''' <value>The page duration in seconds.</value>
    ''' <remarks></remarks>
    Public Property PageDuration() As Single
        Get
            Return Me.pageDur
        End Get
        Set(ByVal Value As Single)
            Me.pageDur = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the transition effect to be applied.
    ''' </summary>
    ''' <value>The transition effect.</value>
    ''' <remarks></remarks>
    Public Property Effect() As PageTransitionEffect
        Get
            Return Me.transEffect
        End Get
        Set(ByVal Value As PageTransitionEffect)
            Me.transEffect = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the dimension in which the specified transition effect occurs:
    ''' Horizontal or Vertical. It applies only to Split and Blinds transitions.
    ''' </summary>
    ''' <value>The transition dimension.</value>
    ''' <remarks></remarks>
    Public Property TransitionDimension() As TransitionDimension
        Get
            Return Me.dimension
        End Get
        Set(ByVal Value As TransitionDimension)
            Me.dimension = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the motion of the transition effect: Inward or Outward.
    ''' It applies only to Split and Box transitions.
    ''' </summary>
    ''' <value>The transition motion direction.</value>
    ''' <remarks></remarks>
    Public Property TransitionMotionDirection() As TransitionMotionDirection
        Get
            Return Me.motionDirection
        End Get
        Set(ByVal Value As TransitionMotionDirection)
            Me.motionDirection = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the direction of the transition effect.
    ''' It applies only to Wipe and Glitter transitions.
    ''' </summary>
    ''' <value>The transition angle direction.</value>
    ''' <remarks></remarks>
    Public Property TransitionAngleDirection() As TransitionAngleDirection
        Get
            Return Me.angleDirection
        End Get
        Set(ByVal Value As TransitionAngleDirection)
            Me.angleDirection = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Draws the transition.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function toString() As String
        ' The result is a set of page-dictionary entries: /Dur plus a nested /Trans dictionary. It
        ' is not a complete object, so callers insert it into the page dictionary.
        Dim strTransition As New StringBuilder("")
        Dim strRtn As String = ""
        ' If PageDuration is zero or negative, an empty string is returned. In that case neither
        ' /Dur nor the transition is written.
        If Me.PageDuration > 0 Then
            'Transition Dimension is applied only for
            'Blinds and for Split transitions
            If Me.Effect = PageTransitionEffect.Split OrElse Me.Effect = PageTransitionEffect.Blinds Then
                If Me.TransitionDimension = TransitionDimension.Horizontal Then
                    strRtn = "/Dm /H" & vbCr
                Else
                    strRtn = "/Dm /V" & vbCr
                End If
            End If

            'Motion direction is applied only for
            'Split and Box transitions
            If Me.Effect = PageTransitionEffect.Split OrElse Me.Effect = PageTransitionEffect.Box Then
                If Me.TransitionMotionDirection = TransitionMotionDirection.Inward Then
                    strRtn &= "/M /I" & vbCr
                Else
                    strRtn &= "/M /O" & vbCr
                End If
            End If

            'Angle direction is applied only for
            'Wipe and Glitter transitions
            If Me.Effect = PageTransitionEffect.Wipe OrElse Me.Effect = PageTransitionEffect.Glitter Then
                ' The enum name without its first character becomes the angle value. For example,
                ' A0 becomes "0".
                Dim str As String = Me.TransitionAngleDirection.ToString()
                str = str.Substring(1, str.Length - 1)
                strRtn &= "/Di " & str & vbCr
            End If
            ' Durations are written with four decimals. For example, 1 becomes 1.0000.
            strTransition.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Dur {0:0.0000}" & vbCr & "/Trans <<" & vbCr & "/Type /Trans" & vbCr & _
                                       "/D {1:0.0000}" & vbCr & "{2}", Me.PageDuration, Me.TransitionDuration, strRtn)

            ' NoEffect is written as the /R (replace) style.
            If Me.Effect = PageTransitionEffect.NoEffect Then
                strTransition.Append("/S /R" & vbCr & ">>" & vbCr)
            Else
                ' The effect's enum name is written directly as the style name, so enum member
                ' names must match PDF transition style names.
                strTransition.AppendFormat("/S /{0}" & vbCr & ">>" & vbCr, Me.Effect)
            End If
        End If
        Return strTransition.ToString()
    End Function

End Class
End Namespace
