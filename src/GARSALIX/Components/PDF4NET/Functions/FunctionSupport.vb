Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace GARSALIX.Components.PDF4NET.Functions

    ''' <summary>
    ''' Helpers of the function writers and readers: array equality, stream data encoding and
    ''' decoding.
    ''' </summary>
    Friend NotInheritable Class Utils
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Whether both arrays are Nothing, or hold equal elements in the same order.
        ''' </summary>
        Friend Overloads Shared Function Equals(ByVal a As Array, ByVal b As Array) As Boolean
            Return Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.ArraysEqual(a, b)
        End Function

        ''' <summary>
        ''' The data of a function stream as written: Flate-compressed, then encrypted for the
        ''' object when a security manager is given.
        ''' </summary>
        Friend Shared Function GetStreamBytes(ByVal data As Byte(), ByVal securityManager As Security.PDFSecurityManager, ByVal objectNumber As Integer) As Byte()
            If data Is Nothing Then Return New Byte() {}
            Return Util.PDFUtil.EncryptBytes(data, securityManager, objectNumber)
        End Function

        ''' <summary>
        ''' The decoded data of a stream read from a file: /FlateDecode is inflated, data without a
        ''' filter is returned as it is.
        ''' </summary>
        Friend Shared Function GetStreamBytes(ByVal data As Byte(), ByVal filter As String) As Byte()
            If data Is Nothing Then Return New Byte() {}
            If filter Is Nothing OrElse filter.Length = 0 Then Return data
            If filter.Contains("FlateDecode") Then
                Using input As New System.IO.MemoryStream(data)
                    ' The two bytes of the zlib header come before the deflate data.
                    If data.Length > 2 AndAlso (data(0) And &HF) = 8 Then input.Position = 2
                    Using inflater As New System.IO.Compression.DeflateStream(input, System.IO.Compression.CompressionMode.Decompress)
                        Using output As New System.IO.MemoryStream()
                            inflater.CopyTo(output)
                            Return output.ToArray()
                        End Using
                    End Using
                End Using
            End If
            Return data
        End Function
    End Class

    ''' <summary>
    ''' A PDF dictionary read from a file: key (with its slash) to value (PDFNumber, PDFArray,
    ''' name string, ...).
    ''' </summary>
    Friend Class PDFDictionary
        Inherits PDFItem

        Private ReadOnly m_entries As Hashtable

        Friend Sub New()
            m_entries = New Hashtable()
        End Sub

        Friend Sub New(ByVal entries As Hashtable)
            m_entries = If(entries, New Hashtable())
        End Sub

        Default Friend ReadOnly Property Item(ByVal key As String) As Object
            Get
                Return m_entries(key)
            End Get
        End Property

        Friend ReadOnly Property Entries() As Hashtable
            Get
                Return m_entries
            End Get
        End Property

        Friend Function GetIntValue(ByVal key As String, ByVal defaultValue As Integer) As Integer
            Return m_entries.GetIntValue(key, defaultValue)
        End Function

        Friend Function GetStringValue(ByVal key As String, ByVal defaultValue As String) As String
            Return m_entries.GetStringValue(key, defaultValue)
        End Function

        Friend Overrides ReadOnly Property ObjString() As String
            Get
                Dim sb As New System.Text.StringBuilder("<<")
                For Each e As DictionaryEntry In m_entries
                    sb.Append(CStr(e.Key)).Append(" ").Append(FunctionDictionary.ValueString(e.Value)).Append(" ")
                Next
                sb.Append(">>")
                Return sb.ToString()
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal entries As Hashtable) As PDFDictionary
            Return New PDFDictionary(entries)
        End Operator
    End Class

    ''' <summary>
    ''' Reading and setting the entries of a function dictionary held as a Hashtable.
    ''' </summary>
    Friend Module FunctionDictionary

        <Extension()> _
        Friend Function GetIntValue(ByVal dictionary As Hashtable, ByVal key As String, ByVal defaultValue As Integer) As Integer
            Dim value As Object = dictionary(key)
            If value Is Nothing Then Return defaultValue
            If TypeOf value Is PDFNumber Then Return CInt(CType(value, PDFNumber).Value)
            Dim result As Double
            If Double.TryParse(value.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, result) Then Return CInt(result)
            Return defaultValue
        End Function

        <Extension()> _
        Friend Function GetStringValue(ByVal dictionary As Hashtable, ByVal key As String, ByVal defaultValue As String) As String
            Dim value As Object = dictionary(key)
            If value Is Nothing Then Return defaultValue
            Return value.ToString()
        End Function

        <Extension()> _
        Friend Sub SetValue(ByVal dictionary As Hashtable, ByVal key As String, ByVal value As Object)
            dictionary(key) = value
        End Sub

        <Extension()> _
        Friend Sub SetInt(ByVal dictionary As Hashtable, ByVal key As String, ByVal value As Integer)
            dictionary(key) = New PDFNumber(value)
        End Sub

        <Extension()> _
        Friend Sub SetReal(ByVal dictionary As Hashtable, ByVal key As String, ByVal value As Single)
            dictionary(key) = New PDFNumber(value)
        End Sub

        ''' <summary>
        ''' A value as written in PDF: numbers, number arrays, and objects by their text.
        ''' </summary>
        Friend Function ValueString(ByVal value As Object) As String
            If value Is Nothing Then Return "null"
            If TypeOf value Is Single() OrElse TypeOf value Is Integer() OrElse TypeOf value Is Double() Then
                Dim sb As New System.Text.StringBuilder("[")
                For Each v As Object In CType(value, Array)
                    sb.Append(String.Format(CultureInfo.InvariantCulture, "{0:0.####} ", v))
                Next
                sb.Append("]")
                Return sb.ToString()
            End If
            Return value.ToString()
        End Function
    End Module

    ''' <summary>
    ''' The operand stack of a PostScript calculator function (type 4).
    ''' </summary>
    Friend Class FunctionStack
        Private ReadOnly m_values As New System.Collections.Generic.List(Of Single)()
        Private ReadOnly m_limit As Integer

        Friend Sub New(ByVal limit As Integer, ByVal checked As Boolean)
            m_limit = If(checked, limit, Integer.MaxValue)
        End Sub

        Friend Sub Push(ByVal value As Single)
            If m_values.Count >= m_limit Then Throw New PDFException("Type 4 function stack overflow.")
            m_values.Add(value)
        End Sub

        Friend Function PopNumber() As Single
            If m_values.Count = 0 Then Throw New PDFException("Type 4 function stack underflow.")
            Dim v As Single = m_values(m_values.Count - 1)
            m_values.RemoveAt(m_values.Count - 1)
            Return v
        End Function

        Friend ReadOnly Property Count() As Integer
            Get
                Return m_values.Count
            End Get
        End Property

        Friend Function Size() As Integer
            Return m_values.Count
        End Function

        ''' <summary>
        ''' The top of the stack, left on it.
        ''' </summary>
        Friend Function PeekOperand() As Single
            If m_values.Count = 0 Then Throw New PDFException("Type 4 function stack underflow.")
            Return m_values(m_values.Count - 1)
        End Function

        ''' <summary>
        ''' The operand at index from the bottom of the stack (0).
        ''' </summary>
        Friend Function GetOperand(ByVal index As Integer) As Single
            Return m_values(index)
        End Function

        ''' <summary>
        ''' The PostScript roll: the top n operands turn by j places (up for positive j).
        ''' </summary>
        Friend Sub Roll(ByVal n As Integer, ByVal j As Integer)
            If n <= 0 OrElse n > m_values.Count Then Return
            j = ((j Mod n) + n) Mod n
            If j = 0 Then Return
            Dim start As Integer = m_values.Count - n
            Dim part As Single() = m_values.GetRange(start, n).ToArray()
            For k As Integer = 0 To n - 1
                m_values(start + (k + j) Mod n) = part(k)
            Next
        End Sub
    End Class

End Namespace
