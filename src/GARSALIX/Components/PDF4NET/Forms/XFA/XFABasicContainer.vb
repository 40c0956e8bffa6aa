Imports System.Xml
Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Defines a base class for all elements of the content tree.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class XFABasicContainer
        Inherits XFAElement

#Region "Private Variables"
        Protected locale As String
        ''' <summary>
        ''' Empty defaults let the Length checks on the name work for elements whose node has no id
        ''' or name attribute.
        ''' </summary>
        Protected idValue As String = ""
        Protected nameValue As String = ""

#End Region

        Friend Sub New()
        End Sub

#Region "Public Properties"

        ''' <summary>
        ''' Gets next locale of the elements in this XFA form that are associated with Draw, Field, Area, or Subform.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Friend Property ElementLocale() As String
            Get
                Return locale
            End Get
            Set(ByVal Value As String)
                locale = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets locale for the current element.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function GetNextLocale() As String
            ' Reads the parent's ElementLocale directly, not its GetNextLocale, so the fallback
            ' reaches one level up only. The parent must be an XFABasicContainer, or the cast
            ' throws.
            Dim myLocale As String
            'use the parent's locale if this element does not define one
            If Not String.IsNullOrEmpty(locale) Then
                myLocale = locale
            Else
                myLocale = CType(parent, XFABasicContainer).ElementLocale
            End If
            Return myLocale
        End Function

        ''' <summary>
        ''' Gets a name and Id for identifying an element.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ID() As String
            Get
                Return idValue
            End Get
            Friend Set(ByVal Value As String)
                idValue = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return nameValue
            End Get
            Friend Set(ByVal Value As String)
                nameValue = Value
            End Set
        End Property
#End Region

#Region "Friend Methods"
        ''' <summary>
        ''' Writes nothing here; containers with data to export override it.
        ''' </summary>
        Protected Friend Overridable Sub SaveToDataset(ByVal xtw As XmlTextWriter, ByVal includeNamespace As Boolean)
        End Sub

#End Region

    End Class

End Namespace
