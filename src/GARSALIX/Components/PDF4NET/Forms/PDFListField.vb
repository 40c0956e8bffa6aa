' Holds the items and selection shared by choice fields. The selection is either an index into the
' items (-1 for none) or, on editable fields, an unlisted typed value stored apart from the items.
' SelectedIndex, SelectedItem and SelectedValue all resolve to these two pieces of state, and the
' generic SetFieldValue/GetFieldValue pair goes through SelectedValue.
Option Strict Off
Option Explicit On


Namespace GARSALIX.Components.PDF4NET.Forms
    <System.Runtime.InteropServices.ComVisible(True)>
    Public MustInherit Class PDFListField
        Inherits PDFField

#Region "Fields"
        ''' <summary>
        ''' When True, SelectedValue returns _value instead of the selected item's value.
        ''' </summary>
        Protected isUnlistedValue As Boolean
        Protected edit As Boolean = False
        Protected _items As PDFListItemCollection
        ''' <summary>
        ''' Index into _items, or -1 for no selection.
        ''' </summary>
        Protected Friend _selectedIndex As Integer = -1
#End Region

#Region "Constructors"
        Friend Sub New(ByVal name As String)
            MyBase.New(name)
            _items = New PDFListItemCollection(Me)
        End Sub
#End Region

        ''' <summary>
        ''' A clone of a choice field takes the original's items, its selection and its unlisted
        ''' value. The clone has no document yet, so the items are not mirrored into XFA data a
        ''' second time.
        ''' </summary>
        Friend Overrides Sub TakeContentOf(ByVal original As PDFField)
            Dim list As PDFListField = TryCast(original, PDFListField)
            If list Is Nothing Then Return
            For i As Integer = 0 To list._items.Count - 1
                Me._items.Add(list._items(i))
            Next
            Me._selectedIndex = list._selectedIndex
            Me.isUnlistedValue = list.isUnlistedValue
            Me._value = list._value
            Me.edit = list.edit
        End Sub

#Region "Public properties"
        Public ReadOnly Property Items() As PDFListItemCollection
            Get
                Return Me._items
            End Get
        End Property

        Public Property SelectedIndex() As Integer
            Get
                Return Me._selectedIndex
            End Get
            Set(ByVal Value As Integer)
                ' The valid range is -1 through Items.Count - 1; e.g. with 3 items, 3 throws. A
                ' read-only field keeps its index without error. A valid change drops any unlisted
                ' value and synchronizes XFA data.
                If Value < -1 OrElse Value >= Me._items.Count Then
                    Throw New ArgumentOutOfRangeException("SelectedIndex", Value, "SelectedIndex can not be lower than -1 or greater than or equal to Items.Count")
                Else
                    If Not Me.readOnly Then
                        Me.isUnlistedValue = False
                        Me._selectedIndex = Value
                        Me.SynchronizeXFAField()
                    End If
                End If
            End Set
        End Property

        Public Property SelectedItem() As PDFListItem
            Get
                If Me._selectedIndex = -1 Then
                    Return Nothing
                Else
                    Return CType(Me._items(_selectedIndex), PDFListItem)
                End If
            End Get
            Set(ByVal Value As PDFListItem)
                ' Nothing is not rejected here. Whatever index IndexOf returns goes to
                ' SelectedIndex, which applies the range and read-only rules.
                Dim selIndex As Integer = Me._items.IndexOf(Value)
                If selIndex = -1 AndAlso Not Value Is Nothing Then
                    Throw New ArgumentOutOfRangeException("SelectedItem", "Field """ & name & """ does not contain the selected item.")
                End If
                Me.isUnlistedValue = False
                Me.SelectedIndex = selIndex

            End Set
        End Property

        Public Property SelectedValue() As String
            Get
                ' An unlisted value takes precedence over the index.
                If Me.isUnlistedValue Then
                    Return _value
                End If
                If Me._selectedIndex = -1 Then
                    Return Nothing
                Else
                    Return CType(Me._items.Item(_selectedIndex), PDFListItem).Value
                End If
            End Get
            Set(ByVal Value As String)
                If Not Me.readOnly Then
                    ' Nothing clears both the selection and the unlisted state.
                    If Value Is Nothing Then
                        Me.isUnlistedValue = False
                        Me._selectedIndex = -1
                        Return
                    End If
                    Dim found As Boolean = False

                    ' The first item whose Value matches is selected through SelectedIndex, which
                    ' also synchronizes XFA data; the other branches set the fields directly.
                    For i As Integer = 0 To Me._items.Count - 1
                        If CType(Me._items.Item(i), PDFListItem).Value = Value Then
                            Me.SelectedIndex = i
                            found = True
                            Exit For
                        End If
                    Next
                    ' With no match, a non-empty value is kept as unlisted only on an editable
                    ' field and throws otherwise. An empty string clears the index and, on an
                    ' editable field, is stored as an empty unlisted value.
                    If Not found Then
                        If Value <> String.Empty Then
                            If Me.edit Then
                                isUnlistedValue = True
                                Me._value = Value
                            Else
                                Throw New ArgumentOutOfRangeException("SelectedValue", "Field """ & name & """ does not contain the value """ & Value & """")
                            End If
                        Else
                            Me._selectedIndex = -1
                            If Me.edit Then
                                isUnlistedValue = True
                                Me._value = Value
                            End If
                        End If
                    End If
                End If
            End Set
        End Property
#End Region

#Region "Protected functions"
        Protected Friend Overrides Sub SetFieldValue(ByVal fieldValue As String)
            ' Generic field value writes follow the SelectedValue rules, including the exception
            ' for an unknown value on a non-editable field.
            Me.SelectedValue = fieldValue
        End Sub

        Protected Friend Overrides Function GetFieldValue() As String
            Return Me.SelectedValue
        End Function
#End Region

    End Class

End Namespace
