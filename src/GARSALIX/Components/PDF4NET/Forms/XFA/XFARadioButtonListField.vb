' Keeps one selection across a list of radio buttons, stored as an index into the owned
' XFARadioButtonFieldCollection, with -1 meaning nothing is selected. Every way of selecting ends
' in the SelectedIndex setter: by index, by button, by value, or through the inherited internal
' value. That setter unchecks the old button, checks the new one, and then refreshes the XML node
' and the linked AcroForm field. When a checked button is inserted into the collection, the
' collection itself sets SelectedItem, so the list picks up its first selection while it is being
' filled.
Imports System.Collections.Generic

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
    ''' <summary>
    ''' Represents an XFA radio button list field.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFARadioButtonListField
        Inherits XFAField

        ''' <summary>
        ''' The collection gets this list as its owner. That way each inserted button is tied to the
        ''' list, and a checked one becomes the selection.
        ''' </summary>
        Protected radioButtons As New XFARadioButtonFieldCollection(Me)
        Protected currentIndex As Integer = -1

        Friend Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Gets all radio buttons in this list.
        ''' </summary>
        Public ReadOnly Property Items() As XFARadioButtonFieldCollection
            Get
                Return radioButtons
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the index of the currently selected radio button in this list.
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return currentIndex
            End Get

            Set(ByVal value As Integer)
                ' Writes to a read-only or protected field are dropped without an error. So a
                ' checked button inserted into such a field does not become the selection either.
                If access = XFAContentAccess.ReadOnly OrElse access = XFAContentAccess.Protected Then
                    Return
                End If
                ' The valid range is -1 to Count - 1: with three buttons, 3 throws and -1 clears
                ' the selection.
                If value < -1 OrElse value >= radioButtons.Count Then
                    Throw New ArgumentOutOfRangeException("SelectedIndex", value, "The selected index is out of range.")
                End If
                ' The old button is unchecked before the index moves, so through this setter at
                ' most one button in the list ends up checked.
                If currentIndex <> -1 Then
                    Me.radioButtons(currentIndex).CheckedState = XFACheckButtonState.Unchecked
                End If
                currentIndex = value
                If currentIndex <> -1 Then
                    Me.radioButtons(currentIndex).CheckedState = XFACheckButtonState.Checked
                End If
                UpdateXmlNode()
                SynchronizeAcroFormField()
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the currently selected radio button in this list.
        ''' </summary>
        Public Property SelectedItem() As XFARadioButtonField
            Get
                If currentIndex <> -1 Then
                    Return Me.radioButtons(currentIndex)
                End If
                Return Nothing
            End Get

            Set(ByVal value As XFARadioButtonField)
                ' ArrayList.IndexOf gives -1 for a button that is not in this list. Assigning such
                ' a button, or Nothing, therefore clears the selection instead of throwing.
                Me.SelectedIndex = Me.radioButtons.IndexOf(value)
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the value of the currently selected radio button in this list.
        ''' </summary>
        Public Property SelectedValue() As String
            Get
                If currentIndex <> -1 Then
                    Return Me.radioButtons(currentIndex).Value
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)
                ' Nothing clears the selection.
                If value Is Nothing Then
                    Me.SelectedIndex = -1
                    Return
                End If
                Dim found As Boolean = False
                ' The first button with a matching value wins: with values "A", "B", "A",
                ' assigning "A" selects index 0.
                For i As Integer = 0 To Me.radioButtons.Count - 1
                    If Me.radioButtons(i).Value = value Then
                        Me.SelectedIndex = i
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    ' An unmatched empty string clears the selection just as Nothing does, while
                    ' any other unmatched value throws. For values "A" and "B", assigning "C"
                    ' throws.
                    If value <> String.Empty Then
                        Throw New ArgumentOutOfRangeException("SelectedValue", "Field """ + name + """ does not contain the value """ + value + """")
                    End If

                    Me.SelectedIndex = -1
                End If
            End Set
        End Property

        Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
            If access = XFAContentAccess.ReadOnly OrElse access = XFAContentAccess.Protected Then
                Return
            End If
            ' Only strings and Nothing are accepted, and they take the same path as SelectedValue,
            ' including its exception for unknown values.
            If TypeOf internalValue Is String OrElse internalValue Is Nothing Then
                Me.SelectedValue = CType(internalValue, String)
            Else
                Throw New ArgumentException("The field accepts only string values.", "Value")
            End If
        End Sub

        Protected Overrides Function GetInternalValue() As Object
            ' Nothing when no button is selected.
            Return SelectedValue
        End Function

        Protected Overrides Sub UpdateXmlNode()
        End Sub
    End Class
End Namespace
