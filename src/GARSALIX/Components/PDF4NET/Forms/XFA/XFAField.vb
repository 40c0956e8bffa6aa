Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Graphics.Fonts
Imports GARSALIX.Components.PDF4NET.PDFFile
Imports GARSALIX.Components.PDF4NET.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports XFAUtilities

Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Represents a Date/Time edit field.
    ''' </summary>
    <ComVisible(True)> _
    Public Class XFADateTimeEditField
        Inherits XFAField

#Region "Properties"

        ''' <summary>
        ''' Reads back the stored value. An unset field has internalValue Nothing, which this
        ''' property cannot return as a DateTime.
        ''' </summary>
        Public Property DateTimeValue() As DateTime
            Get
                If Me.internalValue Is Nothing Then
                    ' Nothing converted to DateTime is DateTime.MinValue, so an empty field reads
                    ' as 0001-01-01 00:00:00. A Time field holding midnight reads the same way, so
                    ' check the stored value, not this result, to detect an empty field.
                    Return Nothing
                End If
                Return CType(Me.internalValue, DateTime)
            End Get
            Set(ByVal value As DateTime)
                SetInternalValue(value)
            End Set
        End Property

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Writes to ReadOnly or Protected fields are dropped silently, with no exception. This
        ''' also applies to clearing the field with Nothing.
        ''' </summary>
        Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
            If Me.access = XFAContentAccess.ReadOnly OrElse _
               Me.access = XFAContentAccess.Protected Then
                Return
            End If

            ' Clearing stores Nothing, updates the XML node and the AcroForm field, and returns here.
            If (internalValue Is Nothing) Then
                Me.internalValue = internalValue
                Me.UpdateXmlNode()
                SynchronizeAcroFormField()
                Return
            End If
            If TypeOf (internalValue) Is DateTime Then
                Dim dateValue As DateTime = CType(internalValue, DateTime)
                ' Date fields keep only the calendar day, and the time part becomes 00:00:00.
                If Me.valueType = XFAContentType.Date Then
                    dateValue = dateValue.Date
                End If
                ' Time fields keep only the time of day, placed on the MinValue day: 15:30 on any
                ' day is stored as 0001-01-01 15:30:00. DateTime fields keep the value unchanged.
                If Me.valueType = XFAContentType.Time Then
                    dateValue = DateTime.MinValue.Add(dateValue.TimeOfDay)
                End If
                ' The value is normalized before the XML node and the AcroForm field are updated,
                ' so both get the truncated value.
                Me.internalValue = dateValue
                Me.UpdateXmlNode()
                SynchronizeAcroFormField()
            Else
                ' Text is not accepted here. It goes through SetCanonicalValue, which parses it.
                Throw New ArgumentException("The field accepts only datetime values.", "Value")
            End If
        End Sub

        ''' <summary>
        ''' Display text uses the culture named by Layout. An invalid culture name makes the
        ''' CultureInfo constructor throw, and the base formatting is used instead. Returns "" when
        ''' the field is unset.
        ''' </summary>
        Protected Friend Overrides Function GetFormattedValue() As String
            Try
                Dim ci As New CultureInfo(Me.GetNextLocale())
                If internalValue IsNot Nothing Then
                    If Me.valueType = XFAContentType.Date Then
                        Return DateTimeValue.ToString(ci.DateTimeFormat.ShortDatePattern)
                    End If
                    If Me.valueType = XFAContentType.DateTime Then
                        ' The sortable pattern is the same in every culture, so only Date and Time
                        ' output depend on Layout.
                        Return DateTimeValue.ToString(ci.DateTimeFormat.SortableDateTimePattern)
                    End If
                    If Me.valueType = XFAContentType.Time Then
                        Return DateTimeValue.ToString(ci.DateTimeFormat.ShortTimePattern)
                    End If
                End If
                Return ""
            Catch
                Return MyBase.GetFormattedValue()
            End Try
        End Function

        ''' <summary>
        ''' Fixed formats: Date "yyyy-MM-dd", DateTime "yyyy-MM-ddTHH:mm:ss", Time "HH:mm:ss". HH is
        ''' a 24-hour clock, so 3 PM is written as 15. Returns "" when the field is unset or the
        ''' type is none of the three.
        ''' </summary>
        Protected Friend Overrides Function GetCanonicalValue() As String
            If Me.internalValue IsNot Nothing Then
                If Me.valueType = XFAContentType.Date Then
                    Return DateTimeValue.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
                End If
                If Me.valueType = XFAContentType.DateTime Then
                    Return DateTimeValue.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
                End If
                If Me.valueType = XFAContentType.Time Then
                    Return DateTimeValue.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Only the parser for the current value type runs, so DataType must be set first. Any
        ''' parse failure clears the field to Nothing instead of throwing.
        ''' </summary>
        Protected Friend Overrides Sub SetCanonicalValue(ByVal canonicalValue As String)
            Try
                If Me.valueType = XFAContentType.Date Then
                    Me.Value = XFADomUtils.ParseCanonicalDate(canonicalValue)
                End If
                If Me.valueType = XFAContentType.Time Then
                    Me.Value = XFADomUtils.ParseCanonicalTime(canonicalValue)
                End If
                If Me.valueType = XFAContentType.DateTime Then
                    Me.Value = XFADomUtils.ParseCanonicalDateTime(canonicalValue)
                End If
            Catch
                Me.Value = Nothing
            End Try
        End Sub

#End Region

#Region "Initialization"

        ''' <summary>
        ''' New fields default to DateTime. The factory replaces this when the value node names a
        ''' type.
        ''' </summary>
        Friend Sub New()
            Me.contentValueType = XFAContentType.DateTime
        End Sub

#End Region

    End Class

End Namespace


Namespace GARSALIX.Components.PDF4NET.Forms.XFA

    ''' <summary>
    ''' Represents a typed collection of <see cref="XFAField">XFA field</see>s.
    ''' </summary>
    <ComVisible(True)> _
    Public Class XFAFieldCollection
        Implements System.Collections.IEnumerator, System.Collections.IEnumerable

#Region "Properties"

        ''' <summary>
        ''' Gets the number of elements actually contained in the <see cref="XFAFieldCollection" />.
        ''' </summary>
        ''' <returns>The number of elements actually contained in the <see cref="XFAFieldCollection" />.</returns>
        Public ReadOnly Property Count() As Integer
            Get
                Return list.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets the <see cref="XFAField">XFA Field</see> at the specified index.
        ''' </summary>
        ''' <param name="index">Zero-based index of the field to get.</param>
        ''' <returns>The XFAField element at the specified index.</returns>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is equal or greater than <see cref="Count" />.</exception>
        Default Public ReadOnly Property Item(ByVal index As Integer) As XFAField
            Get
                ' The explicit check makes the exception carry the index value and a
                ' field-specific message.
                If index < 0 OrElse index >= list.Count Then
                    Throw New ArgumentOutOfRangeException("index", index, "The field index is out of range.")
                End If
                Return CType(list(index), XFAField)
            End Get
        End Property

        ''' <summary>
        ''' Gets the <see cref="XFAField">XFA Field</see> with the specified name.
        ''' </summary>
        ''' <param name="name">Name of the XFAField element to get.</param>
        ''' <remarks>The name can optionally contain the array index (just like AcroForms fields).
        '''  For example the name myGroup.myField[3] indicates the 4th repetition of the field myField in myGroup.</remarks>
        Default Public ReadOnly Property Item(ByVal name As String) As XFAField
            Get
                ' A null name finds nothing. It does not throw.
                If name Is Nothing Then
                    Return Nothing
                End If

                Dim index As Integer = 0
                Dim index_current As Integer = 0

                ' Only the last bracket pair is read, and only when "[" comes before "]" with at
                ' least one character between them. "myGroup.myField[3]" searches for the name
                ' "myGroup.myField" at occurrence 3. "a[]" is searched as the literal name "a[]".
                Dim indexOfOpenBracket As Integer = name.LastIndexOf("["c)
                Dim indexOfClosedBracket As Integer = name.LastIndexOf("]"c)
                If (indexOfOpenBracket + 1 < indexOfClosedBracket) AndAlso indexOfOpenBracket >= 0 Then
                    Dim indexString As String = name.Substring(indexOfOpenBracket + 1, indexOfClosedBracket - indexOfOpenBracket - 1)
                    Try
                        ' A non-numeric or overflowing index returns Nothing. A leading sign is
                        ' allowed, so "[-1]" parses but never matches.
                        index = Integer.Parse(indexString, _
                                              NumberStyles.Integer, _
                                              CultureInfo.InvariantCulture)
                    Catch e As Exception
                        Return Nothing
                    End Try
                    name = name.Substring(0, indexOfOpenBracket)
                End If

                ' Linear scan in collection order. The index counts only fields whose Name matches
                ' exactly, so [0] is the first such field. A name without brackets returns the
                ' first match.
                For i As Integer = 0 To Count - 1
                    If Me(i).Name = name Then
                        If index = index_current Then
                            Return Me(i)
                        End If
                        index_current += 1
                    End If
                Next i

                Return Nothing
            End Get
        End Property

#End Region

#Region "Implementation of IEnumerable"

        ''' <summary>
        ''' The collection also implements IEnumerator through these members. GetEnumerator returns
        ''' a separate enumerator over a snapshot of the fields, so each For Each starts at the
        ''' first element and nested loops or an early Exit For do not affect one another.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                ' Before the first MoveNext the index is -1, and the ArrayList throws
                ' ArgumentOutOfRangeException.
                Return list(index)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            index += 1
            If index >= list.Count Then
                ' Resetting at the end lets the next For Each start from the first element.
                Reset()
                Return False
            End If
            Return True
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            index = -1
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToArray().GetEnumerator()
        End Function

        ''' <summary>
        ''' -1 means positioned before the first element.
        ''' </summary>
        Private index As Integer = -1

#End Region

#Region "Implementation"

        ''' <summary>
        ''' Adds an object to the end of the <see cref="XFAFieldCollection"/>.
        ''' </summary>
        ''' <param name="field">An item to add to the collection.</param>
        Friend Sub Add(ByVal [field] As XFAField)
            ' Inserting at Count appends the field.
            Me.Insert(list.Count, [field])
        End Sub

        ''' <summary>
        ''' Inserts an object at the specified index.
        ''' </summary>
        ''' <param name="index">The zero-based index, at which the <paramref name="field" /> should be inserted.</param>
        ''' <param name="field">An object to insert.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is either less than 0 or greater than <see cref="Count" />.</exception>
        Friend Sub Insert(ByVal index As Integer, ByVal [field] As XFAField)
            list.Insert(index, [field])
        End Sub

        ''' <summary>
        ''' Removes an element at the specified index.
        ''' </summary>
        ''' <param name="index">The zero-based index of the element to remove.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is either less than 0 or equal or greater than <see cref="Count" />.</exception>
        Friend Sub RemoveAt(ByVal index As Integer)
            list.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Removes the specified element.
        ''' </summary>
        ''' <param name="field">The element to remove.</param>
        Friend Sub Remove(ByVal [field] As XFAField)
            ' Removes the first element equal to field. Does nothing if the field is absent.
            list.Remove([field])
        End Sub

        ''' <summary>
        ''' Removes all elements.
        ''' </summary>
        Friend Sub Clear()
            list.Clear()
        End Sub

        ''' <summary>
        ''' Returns the index of an element in the <see cref="XFAFieldCollection" />.
        ''' </summary>
        ''' <param name="field">The element to locate in the <see cref="XFAFieldCollection" />.</param>
        ''' <returns>The zero-based index of the element to locate. If the element is not found, the return value is -1.</returns>
        Friend Function IndexOf([field] As XFAField) As Integer
            Return list.IndexOf([field])
        End Function

#End Region

#Region "Initialization"

        ''' <summary>
        ''' The constructor and all mutators are Friend. Only this assembly builds or changes the
        ''' collection, and outside callers can only read it.
        ''' </summary>
        Friend Sub New()
            list = New ArrayList()
            index = -1
        End Sub

#End Region

        Private list As ArrayList

    End Class

End Namespace
