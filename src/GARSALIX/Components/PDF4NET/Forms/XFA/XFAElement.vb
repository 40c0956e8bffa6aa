' Holds the state that every XFA tree element carries: links to its parent, its owning form and
' its source XML node, its indices among its siblings, and its position, size and margins. The
' Friend properties set these fields while the tree is built from XML.
' GetAbsoluteEffectiveRectangle later walks the parent chain to turn the element's parent-relative
' position into an absolute rectangle. Clear drops the references so that a torn-down tree keeps
' no links back to the form or the XML.
Imports System.Xml

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Defines a base class for all XFA elements.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public MustInherit Class XFAElement

#Region "Private Variables"
        ''' <summary>
        ''' Nothing for the root, and GetAbsoluteEffectiveRectangle stops its walk there.
        ''' </summary>
        Protected Friend parent As XFAElement
        Protected form As XFAForm
        Protected Friend xmlNode As XmlNode
        Protected relativeIndex As Integer

        ''' <summary>
        ''' Starts at -1 while relativeIndex starts at 0, so an element whose data index was never
        ''' set stays distinguishable from index 0.
        ''' </summary>
        Protected dataRelativeIndex As Integer = -1

        ''' <summary>
        ''' Position is relative to the parent: GetAbsoluteEffectiveRectangle adds each ancestor's
        ''' position and left or top margin onto it.
        ''' </summary>
        Protected Friend x As Single
        Protected Friend y As Single
        Protected Friend width As Single
        Protected Friend height As Single
        ' Margin impose various signed offsets on the four edges of the BasingElement.
        Protected topMargin As Single
        Protected bottomMargin As Single
        Protected leftMargin As Single
        Protected rightMargin As Single

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' Updates the bindings between the template and data portions of this instance and its descendants.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Overridable Sub UpdateTemplateDefinition()
        End Sub

        ''' <summary>
        ''' Only the references are dropped, and the numeric layout values stay. Overrides such as
        ''' the extended container's Clear call this last, after clearing their children.
        ''' </summary>
        Protected Friend Overridable Sub Clear()
            xmlNode = Nothing
            form = Nothing
            parent = Nothing
        End Sub

#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Gets the parent element in the form.  
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Friend Property ParentElement() As XFAElement
            Get
                Return parent
            End Get
            Set(ByVal Value As XFAElement)
                parent = Value
            End Set
        End Property

        Friend Property OwnerForm() As XFAForm
            Get
                Return form
            End Get
            Set(ByVal Value As XFAForm)
                form = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the XML node container object of this object.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Friend Property Node() As XmlNode
            Get
                Return xmlNode
            End Get
            Set(ByVal Value As XmlNode)
                xmlNode = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the relative index of this object among children of the parent object.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Friend Property IndexInParent() As Integer
            Get
                Return relativeIndex
            End Get
            Set(ByVal Value As Integer)
                relativeIndex = Value
            End Set
        End Property

        Friend Property DataIndexInParent() As Integer
            Get
                Return dataRelativeIndex
            End Get
            Set(ByVal Value As Integer)
                dataRelativeIndex = Value
            End Set
        End Property

        Friend Property XPosition() As Single
            Get
                Return x
            End Get
            Set(ByVal Value As Single)
                x = Value
            End Set
        End Property

        Friend Property YPosition() As Single
            Get
                Return y
            End Get
            Set(ByVal Value As Single)
                y = Value
            End Set
        End Property

        Friend Property ElementWidth() As Single
            Get
                Return width
            End Get
            Set(ByVal Value As Single)
                width = Value
            End Set
        End Property

        Friend Property ElementHeight() As Single
            Get
                Return height
            End Get
            Set(ByVal Value As Single)
                height = Value
            End Set
        End Property

        Friend Property MarginTop() As Single
            Get
                Return topMargin
            End Get
            Set(ByVal Value As Single)
                topMargin = Value
            End Set
        End Property

        Friend Property MarginBottom() As Single
            Get
                Return bottomMargin
            End Get
            Set(ByVal Value As Single)
                bottomMargin = Value
            End Set
        End Property

        Friend Property MarginLeft() As Single
            Get
                Return leftMargin
            End Get
            Set(ByVal Value As Single)
                leftMargin = Value
            End Set
        End Property

        Friend Property MarginRight() As Single
            Get
                Return rightMargin
            End Get
            Set(ByVal Value As Single)
                rightMargin = Value
            End Set
        End Property
#End Region
#Region "Internal Methods"

        ''' <summary>
        ''' Gets the absolute bounding rectangle for this object.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function GetAbsoluteEffectiveRectangle() As RectangleF

            ' Starts from the element's own x and y and adds, for each ancestor up to the root,
            ' that ancestor's position plus its left or top margin. The element's own margins are
            ' not added to its position but are taken off its size. Example: x=1 under a parent at
            ' x=2 with MarginLeft 0.5, whose parent is the root at x=3 with no margin, gives absX
            ' = 1 + 2.5 + 3 = 6.5, and a width of 4 with left and right margins of 0.5 gives 3.
            Dim absX As Single = x, absY As Single = y
            Dim element As XFAElement = parent
            While Not element Is Nothing
                absX = absX + element.XPosition + element.MarginLeft
                absY = absY + element.YPosition + element.MarginTop
                element = element.ParentElement
            End While
            ' Width and height come out negative when the margins exceed the size, and nothing
            ' here clamps them.
            Return New RectangleF(absX, absY, width - leftMargin - rightMargin, height - topMargin - bottomMargin)
        End Function
#End Region

    End Class

End Namespace
