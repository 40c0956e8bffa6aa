' Holds a PDF dictionary as a Hashtable that maps key strings to PDF objects, and renders it as
' "<<", one key/value line per entry, then ">>". It can render to text through ToString or to a
' stream through the pdf4net_symbol00001 override. Values that are PdfIndirectObject instances are
' written as "N 0 R" references, and every other value writes itself, so nested dictionaries,
' strings and numbers recurse into their own writers. The typed GetValue overloads read entries
' with a fallback default. The Set methods either reuse an existing value object of the right type
' in place or create a new one. pdf4net_symbol00003 is passed down to every value before writing.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol00001
Friend Class PdfDictionary
Inherits Global.pdf4net_symbol00005.pdf4net_symbol00008
#Region "Members"
    ''' <summary>
    ''' Keys are the full entry names as written, including any leading slash (PdfIndirectObject
    ''' uses "/Length"). A Hashtable keeps no insertion order, so entries come out in its
    ''' enumeration order.
    ''' </summary>
    Private _items As Hashtable
#End Region

#Region "Properties"
    'hashtable to store pairs of (name, object)
    Public Property Items() As System.Collections.Hashtable
        Get
            Return _items
        End Get
        Set(ByVal value As System.Collections.Hashtable)
            _items = value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        _items = New Hashtable()
    End Sub
    ''' <summary>
    ''' Uses the given table as is, so later changes through either reference affect both.
    ''' </summary>
    Public Sub New(ByVal items As Hashtable)
        _items = items
    End Sub
#End Region
#Region "object override methods"
    ''' <summary>
    ''' Each entry becomes "key value" followed by a line feed. An indirect object with ObjectNumber
    ''' 5 under "/Font" becomes "/Font 5 0 R", and the generation is always written as 0.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        sb.Append("<<")
        'write (name,value) pairs
        For Each entry As DictionaryEntry In _items
            Dim xref As Global.pdf4net_symbol000051.PdfIndirectObject = TryCast(entry.Value, Global.pdf4net_symbol000051.PdfIndirectObject)
            If xref IsNot Nothing Then
                'write indirect object as a reference
                sb.AppendFormat("{0} {1} 0 R" & ControlChars.Lf, CStr(entry.Key), xref.ObjectNumber)
            Else
                ' Every value that is not a reference must cast to pdf4net_symbol00008, or
                ' DirectCast throws InvalidCastException.
                sb.AppendFormat("{0} {1}" & ControlChars.Lf, CStr(entry.Key), DirectCast(entry.Value, Global.pdf4net_symbol00005.pdf4net_symbol00008).ToString())
            End If
        Next
        sb.Append(">>")
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Writes the same layout as ToString, but each value writes itself through its own override,
    ''' so a PdfString escapes its bytes and passes them through EncryptBytes. The position is
    ''' handed unchanged to every child, and PdfIndirectObject passes its object number in here.
    ''' </summary>
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        '<<
        Me.pdf4net_symbol00004(stream, "<<")
        For Each entry As DictionaryEntry In Me._items
            'if the object is an indirect object then write an indirect reference instead
            Dim xref As Global.pdf4net_symbol000051.PdfIndirectObject = TryCast(entry.Value, Global.pdf4net_symbol000051.PdfIndirectObject)
            If xref IsNot Nothing Then
                ' A referenced object's body is not written here; the owning PdfIndirectObject
                ' writes it after its own "endobj".
                Me.pdf4net_symbol00004(stream, String.Format("{0} {1} 0 R" & ControlChars.Lf, CStr(entry.Key), xref.ObjectNumber))
            Else
                ' A single space separates key and value, and the line feed written after the
                ' value ends the entry.
                Me.pdf4net_symbol00004(stream, String.Format("{0} ", CStr(entry.Key)))
                DirectCast(entry.Value, Global.pdf4net_symbol00005.pdf4net_symbol00008).pdf4net_symbol00001(xrefId, securityManager, stream, position)
                Me.pdf4net_symbol00004(stream, ControlChars.Lf)
            End If
        Next
        '>>
        Me.pdf4net_symbol00004(stream, ">>")
    End Sub
    ''' <summary>
    ''' Runs before writing and calls pdf4net_symbol00003 on each value, which lets an indirect
    ''' object clear its stream data once and reach its own dictionary. Every value must cast to
    ''' pdf4net_symbol000011, or the cast throws.
    ''' </summary>
    Public Overloads Overrides Sub pdf4net_symbol00003()
        'also prepare child arrays and dictionaries
        For Each entry As DictionaryEntry In Me._items
            DirectCast(entry.Value, Global.pdf4net_symbol00008.pdf4net_symbol000011).pdf4net_symbol00003()
        Next
    End Sub
#End Region

#Region "helper functions"
    ''' <summary>
    ''' Each GetValue overload returns the default when the key is missing or when it holds a value
    ''' of another type, because the Hashtable returns Nothing for a missing key. A Nothing key
    ''' makes the Hashtable throw.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal defvalue As Double) As Double
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number IsNot Nothing Then
            Return number.NumberValue
        End If
        Return defvalue
    End Function
    Public Function GetValue(ByVal key As String, ByVal defvalue As Single) As Single
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number IsNot Nothing Then
            Return CType(number.NumberValue, Single)
        End If
        Return defvalue
    End Function
    ''' <summary>
    ''' Fix truncates toward zero before the conversion, so 2.9 gives 2 and -2.9 gives -2.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal defvalue As Integer) As Integer
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number IsNot Nothing Then
            Return CType(Fix(number.NumberValue), Integer)
        End If
        Return defvalue
    End Function
    Public Function GetValue(ByVal key As String, ByVal defvalue As Long) As Long
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number IsNot Nothing Then
            Return CType(Fix(number.NumberValue), Long)
        End If
        Return defvalue
    End Function
    ''' <summary>
    ''' Any value that casts to pdf4net_symbol000011 is turned into text through its own ToString,
    ''' whatever its kind.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal defvalue As String) As String
        Dim value As Global.pdf4net_symbol00008.pdf4net_symbol000011 = TryCast(Me._items(key), Global.pdf4net_symbol00008.pdf4net_symbol000011)
        If value IsNot Nothing Then
            Return value.ToString()
        End If
        Return defvalue
    End Function
    ''' <summary>
    ''' Only BinaryValue is read. An entry last set through SetString has its BinaryValue cleared,
    ''' so this returns Nothing rather than the default.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal defvalue() As Byte) As Byte()
        Dim bin As Global.pdf4net_symbol00010.PdfString = TryCast(Me._items(key), Global.pdf4net_symbol00010.PdfString)
        If bin IsNot Nothing Then
            Return bin.BinaryValue
        End If
        Return defvalue
    End Function
    Public Function GetValue(ByVal key As String, ByVal defvalue As Boolean) As Boolean
        Dim value As Global.pdf4net_symbol00010.pdf4net_symbol00002 = TryCast(Me._items(key), Global.pdf4net_symbol00010.pdf4net_symbol00002)
        If value IsNot Nothing Then
            Return value.ans
        End If
        Return defvalue
    End Function
    ''' <summary>
    ''' Follows one level of indirection: a PdfIndirectObject entry yields its Dictionary, so
    ''' callers get the target's entries instead of the reference.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal defvalue As PdfDictionary) As PdfDictionary
        Dim result As PdfDictionary = TryCast(Me._items(key), PdfDictionary)
        If result IsNot Nothing Then Return result
        'this object may be an indirect reference
        Dim xref As Global.pdf4net_symbol000051.PdfIndirectObject = TryCast(Me._items(key), Global.pdf4net_symbol000051.PdfIndirectObject)
        If xref IsNot Nothing Then
            Return xref.Dictionary
        End If
        Return defvalue
    End Function

    ''' <summary>
    ''' Each numeric setter updates an existing PdfNumber in place, so any other holder of that same
    ''' instance sees the change. A value of another type under the key is replaced by a new
    ''' PdfNumber.
    ''' </summary>
    Public Sub SetDouble(ByVal key As String, ByVal value As Double)
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number Is Nothing Then
            number = New Global.pdf4net_symbol00002.PdfNumber
            Me._items(key) = number
        End If
        number.NumberValue = value
    End Sub
    Public Sub SetSingle(ByVal key As String, ByVal value As Single)
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number Is Nothing Then
            number = New Global.pdf4net_symbol00002.PdfNumber
            Me._items(key) = number
        End If
        number.NumberValue = value
    End Sub
    Public Sub SetInteger(ByVal key As String, ByVal value As Integer)
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number Is Nothing Then
            number = New Global.pdf4net_symbol00002.PdfNumber
            Me._items(key) = number
        End If
        number.NumberValue = value
    End Sub
    Public Sub SetLong(ByVal key As String, ByVal value As Long)
        Dim number As Global.pdf4net_symbol00002.PdfNumber = TryCast(Me._items(key), Global.pdf4net_symbol00002.PdfNumber)
        If number Is Nothing Then
            number = New Global.pdf4net_symbol00002.PdfNumber
            Me._items(key) = number
        End If
        number.NumberValue = value
    End Sub
    ''' <summary>
    ''' SetName and SetNameEntry behave the same way: they reuse or create a PdfName and store the
    ''' text exactly as given.
    ''' </summary>
    Public Sub SetName(ByVal key As String, ByVal value As String)
        Dim name As Global.pdf4net_symbol000041.PdfName = TryCast(Me._items(key), Global.pdf4net_symbol000041.PdfName)
        If name Is Nothing Then
            name = New Global.pdf4net_symbol000041.PdfName
            Me._items(key) = name
        End If
        name.NameValue = value
    End Sub
    Public Sub SetNameEntry(ByVal key As String, ByVal value As String)
        Dim name As Global.pdf4net_symbol000041.PdfName = TryCast(Me._items(key), Global.pdf4net_symbol000041.PdfName)
        If name Is Nothing Then
            name = New Global.pdf4net_symbol000041.PdfName
            Me._items(key) = name
        End If
        name.NameValue = value
    End Sub
    ''' <summary>
    ''' PdfUtils.FormatPdfDate turns the date into text, which is then stored through SetString.
    ''' </summary>
    Public Sub SetDate(ByVal key As String, ByVal value As Date)
        Me.SetString(key, Global.PdfCore.PdfUtils.FormatPdfDate(value))
    End Sub
    ''' <summary>
    ''' A Nothing value is stored as an empty string. BinaryValue is cleared because PdfString
    ''' writes its bytes instead of its text whenever bytes are present, so stale bytes would
    ''' otherwise override the new text.
    ''' </summary>
    Public Sub SetString(ByVal key As String, ByVal value As String)
        If value Is Nothing Then
            value = ""
        End If
        Dim bin As Global.pdf4net_symbol00010.PdfString = TryCast(Me._items(key), Global.pdf4net_symbol00010.PdfString)
        If bin Is Nothing Then
            bin = New Global.pdf4net_symbol00010.PdfString
            Me._items(key) = bin
        End If
        bin.StringValue = value
        bin.BinaryValue = Nothing
    End Sub
    ''' <summary>
    ''' Sets only the bytes; the old StringValue stays but is ignored on output, because non-Nothing
    ''' bytes take priority.
    ''' </summary>
    Public Sub SetBytes(ByVal key As String, ByVal value() As Byte)
        Dim bin As Global.pdf4net_symbol00010.PdfString = TryCast(Me._items(key), Global.pdf4net_symbol00010.PdfString)
        If bin Is Nothing Then
            bin = New Global.pdf4net_symbol00010.PdfString
            Me._items(key) = bin
        End If
        bin.BinaryValue = value
    End Sub
    Public Sub SetBoolean(ByVal key As String, ByVal value As Boolean)
        Dim booleanValue As Global.pdf4net_symbol00010.pdf4net_symbol00002 = TryCast(Me._items(key), Global.pdf4net_symbol00010.pdf4net_symbol00002)
        If booleanValue Is Nothing Then
            booleanValue = New Global.pdf4net_symbol00010.pdf4net_symbol00002
            Me._items(key) = booleanValue
        End If
        booleanValue.ans = value
    End Sub
    ''' <summary>
    ''' SetDictionary and SetIndirectObject store the instance directly; a dictionary is written
    ''' inline, while an indirect object is written as an "N 0 R" reference.
    ''' </summary>
    Public Sub SetDictionary(ByVal key As String, ByVal value As PdfDictionary)
        Me._items(key) = value
    End Sub
    Public Sub SetIndirectObject(ByVal key As String, ByVal value As Global.pdf4net_symbol000051.PdfIndirectObject)
        Me._items(key) = value
    End Sub
    ''' <summary>
    ''' Reuses the array object under the key but gives it a fresh list, so old elements are
    ''' dropped; for example, {1.5, 2} becomes two PdfNumber elements. value must not be Nothing,
    ''' since its Length is read.
    ''' </summary>
    Public Sub SetArray(ByVal key As String, ByVal value() As Single)
        Dim a As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(Me._items(key), Global.pdf4net_symbol000051.pdf4net_symbol00005)
        If a Is Nothing Then
            a = New Global.pdf4net_symbol000051.pdf4net_symbol00005
            Me._items(key) = a
        End If
        a.pdf4net_symbol00002 = New List(Of Global.pdf4net_symbol00008.pdf4net_symbol000011)
        For i As Integer = 0 To value.Length - 1
            Dim number As New Global.pdf4net_symbol00002.PdfNumber(value(i))
            a.pdf4net_symbol00002.Add(number)
        Next
    End Sub
    Public Sub SetArray(ByVal key As String, ByVal value() As Double)
        Dim a As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(Me._items(key), Global.pdf4net_symbol000051.pdf4net_symbol00005)
        If a Is Nothing Then
            a = New Global.pdf4net_symbol000051.pdf4net_symbol00005
            Me._items(key) = a
        End If
        a.pdf4net_symbol00002 = New List(Of Global.pdf4net_symbol00008.pdf4net_symbol000011)
        For i As Integer = 0 To value.Length - 1
            Dim number As New Global.pdf4net_symbol00002.PdfNumber(value(i))
            a.pdf4net_symbol00002.Add(number)
        Next
    End Sub
#End Region

End Class
End Namespace
