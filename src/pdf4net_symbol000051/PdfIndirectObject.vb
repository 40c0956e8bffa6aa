' Represents a numbered PDF object that owns a dictionary and optional stream bytes, and drives
' three walks over the object graph reachable from it. AssignObjectNumbers hands out consecutive
' numbers depth first. The pdf4net_symbol00001 override writes this object's "N 0 obj" body and
' then the bodies of every indirect object found in its dictionary. The pdf4net_symbol00002
' override writes one fixed-width xref line per object, using the file position recorded during
' writing. All three walks descend into nested direct dictionaries and into arrays. Numbering must
' therefore come before writing, and writing before the xref lines, or references and offsets come
' out stale.
Imports System.IO
Imports System.Globalization
Imports GARSALIX.Components.PDF4NET.Security

Namespace pdf4net_symbol000051

Friend Class PdfIndirectObject
Inherits Global.pdf4net_symbol00008.pdf4net_symbol000011
#Region "Members"
    ''' <summary>
    ''' The stream position at which "N 0 obj" began in the last write; the xref line prints it
    ''' later.
    ''' </summary>
    Private _filePosition As Long
    ''' <summary>
    ''' Set by the first pdf4net_symbol00003 call and never reset, so later calls do nothing.
    ''' </summary>
    Private _prepared As Boolean
    ''' <summary>
    ''' The xrefId of the last numbering pass that reached this object. It starts at 0, so a pass
    ''' that uses xrefId 0 treats never-numbered objects as already done.
    ''' </summary>
    Private _numberedXrefId As Integer
#End Region
#Region "Properties"
    Private _dictionary As Global.pdf4net_symbol00001.PdfDictionary

    Public Property Dictionary() As Global.pdf4net_symbol00001.PdfDictionary
        Get
            Return Me._dictionary
        End Get
        Set(ByVal value As Global.pdf4net_symbol00001.PdfDictionary)
            Me._dictionary = value
        End Set
    End Property
    Private _fileOffset As Long

    Public Property FileOffset() As Long
        Get
            Return Me._fileOffset
        End Get
        Set(ByVal value As Long)
            Me._fileOffset = value
        End Set
    End Property
    Private _sourceOffset As Long

    Public Property SourceOffset() As Long
        Get
            Return Me._sourceOffset
        End Get
        Set(ByVal value As Long)
            Me._sourceOffset = value
        End Set
    End Property
    Private _objectNumber As Long
    Public Property ObjectNumber() As Long
        Get
            Return Me._objectNumber
        End Get
        Set(ByVal value As Long)
            Me._objectNumber = value
        End Set
    End Property
    'this field contains the raw decoded stream data
    Private _streamData() As Byte
    ''' <summary>
    ''' When this is not Nothing, it is passed through EncryptBytes and written between "stream" and
    ''' "endstream". pdf4net_symbol00003 sets it to Nothing.
    ''' </summary>
    Public Property StreamData() As Byte()
        Get
            Return Me._streamData
        End Get
        Set(ByVal value As Byte())
            Me._streamData = value
        End Set
    End Property
    Private _entries As ArrayList
    Public Property Entries() As ArrayList
        Get
            Return Me._entries
        End Get
        Set(ByVal value As ArrayList)
            Me._entries = value
        End Set
    End Property
    Private _ratio As Single
    Public Property Ratio() As Single
        Get
            Return Me._ratio
        End Get
        Set(ByVal value As Single)
            Me._ratio = value
        End Set
    End Property
    Private _contentData() As Byte
    Public Property ContentData() As Byte()
        Get
            Return Me._contentData
        End Get
        Set(ByVal value As Byte())
            Me._contentData = value
        End Set
    End Property
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Starts with an empty dictionary, so writing and the walks always have a table to enumerate.
    ''' </summary>
    Public Sub New()
        Me._dictionary = New Global.pdf4net_symbol00001.PdfDictionary()
    End Sub
    Public Sub New(ByVal dictionary As Global.pdf4net_symbol00001.PdfDictionary)
        Me._dictionary = dictionary
    End Sub
#End Region

    ''' <summary>
    ''' Recursively walks through all the objects in the document in order to assign
    ''' object numbers
    ''' </summary>
    Public Function AssignObjectNumbers(ByVal xrefId As Integer, ByVal nextNumber As Long) As Long
        ' A second visit within the same pass returns nextNumber unchanged, which ends cycles and
        ' keeps the number given on the first visit.
        If Me._numberedXrefId = xrefId Then
            'possible an iterator through a circular reference that started from the same dictionary
            Return nextNumber
        End If
        Me._numberedXrefId = xrefId
        ' Numbers are handed out depth first. Starting with nextNumber 1, this object takes 1, its
        ' first referenced child in enumeration order takes 2, and that child's own children come
        ' next. The call returns one past the last number used.
        Me._objectNumber = nextNumber
        nextNumber += 1
        nextNumber = Me.AssignObjectNumbers(Me._dictionary, xrefId, nextNumber)
        Return nextNumber
    End Function
    ''' <summary>
    ''' Direct indirect objects are numbered, nested dictionaries are searched in place, and array
    ''' elements are checked for indirect objects or dictionaries. Arrays inside arrays are not
    ''' searched.
    ''' </summary>
    Private Function AssignObjectNumbers(ByVal dictionary As Global.pdf4net_symbol00001.PdfDictionary, ByVal xrefId As Integer, ByVal nextNumber As Long) As Long
        For Each entry As DictionaryEntry In dictionary.Items
            Dim xref As PdfIndirectObject = TryCast(entry.Value, PdfIndirectObject)
            If xref IsNot Nothing Then
                nextNumber = xref.AssignObjectNumbers(xrefId, nextNumber)
            Else
                Dim dic As Global.pdf4net_symbol00001.PdfDictionary = TryCast(entry.Value, Global.pdf4net_symbol00001.PdfDictionary)
                If dic IsNot Nothing Then
                    nextNumber = Me.AssignObjectNumbers(dic, xrefId, nextNumber)
                Else
                    Dim arr As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(entry.Value, Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If arr IsNot Nothing Then
                        For index As Integer = 0 To arr.pdf4net_symbol00002.Count - 1
                            xref = TryCast(arr.pdf4net_symbol00002(index), PdfIndirectObject)
                            If xref IsNot Nothing Then
                                nextNumber = xref.AssignObjectNumbers(xrefId, nextNumber)
                            Else
                                dic = TryCast(arr.pdf4net_symbol00002(index), Global.pdf4net_symbol00001.PdfDictionary)
                                If dic IsNot Nothing Then
                                    nextNumber = Me.AssignObjectNumbers(dic, xrefId, nextNumber)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        Return nextNumber
    End Function

    ''' <summary>
    ''' Returns at once when the base check pdf4net_symbol00004 is True for this xrefId. Otherwise
    ''' it writes this object and then every indirect object reachable from its dictionary, one
    ''' after another in the stream.
    ''' </summary>
    Public Overloads Overrides Sub pdf4net_symbol00001(ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream, ByVal position As Long)
        If MyBase.pdf4net_symbol00004(xrefId) Then
            Return
        End If
        MyBase.pdf4net_symbol00001(xrefId, securityManager, stream, position)

        Dim streamData() As Byte = Nothing
        If Me._streamData IsNot Nothing Then
            ' Passes the bytes to EncryptBytes with the object number and 0. /Length is set from
            ' the resulting size before the dictionary is written, so the written length matches
            ' the bytes that follow.
            streamData = Global.GARSALIX.Components.PDF4NET.Util.PDFUtil.EncryptBytes(securityManager, CInt(Me._objectNumber), 0, Me._streamData)
            Me._dictionary.Items("/Length") = New Global.pdf4net_symbol00002.PdfNumber(streamData.Length)
        End If

        ' Captured before the header, so the xref line points at the first byte of "N 0 obj".
        Me._filePosition = stream.Position
        Me.pdf4net_symbol00004(stream, String.Format(CultureInfo.InvariantCulture, "{0} 0 obj" & ControlChars.Lf, Me._objectNumber))
        ' The object number is passed as position, and PdfString hands that value to EncryptBytes
        ' for its own bytes.
        Me._dictionary.pdf4net_symbol00001(xrefId, securityManager, stream, Me._objectNumber)
        'write stream
        If streamData IsNot Nothing Then
            Me.pdf4net_symbol00004(stream, ControlChars.Lf & "stream" & ControlChars.Lf)
            stream.Write(streamData, 0, streamData.Length)
            Me.pdf4net_symbol00004(stream, ControlChars.Lf & "endstream")
        End If
        Me.pdf4net_symbol00004(stream, ControlChars.Lf & "endobj" & ControlChars.Lf)

        'write indirect objects from this dictionary as well
        Me.WriteIndirectObjects(Me._dictionary, xrefId, securityManager, stream)
    End Sub
    ''' <summary>
    ''' Mirrors the numbering walk. Child bodies are written with position -1 after this object's
    ''' "endobj", because the dictionary itself wrote only "N 0 R" for them.
    ''' </summary>
    Private Sub WriteIndirectObjects(ByVal dictionary As Global.pdf4net_symbol00001.PdfDictionary, ByVal xrefId As Integer, ByVal securityManager As PDFSecurityManager, ByVal stream As Stream)
        For Each entry As DictionaryEntry In dictionary.Items
            Dim xref As PdfIndirectObject = TryCast(entry.Value, PdfIndirectObject)
            If xref IsNot Nothing Then
                xref.pdf4net_symbol00001(xrefId, securityManager, stream, -1L)
            Else
                'check if the value is a dictionary
                Dim dic As Global.pdf4net_symbol00001.PdfDictionary = TryCast(entry.Value, Global.pdf4net_symbol00001.PdfDictionary)
                If dic IsNot Nothing Then
                    Me.WriteIndirectObjects(dic, xrefId, securityManager, stream)
                Else
                    Dim arr As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(entry.Value, Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If arr IsNot Nothing Then
                        For index As Integer = 0 To arr.pdf4net_symbol00002.Count - 1
                            xref = TryCast(arr.pdf4net_symbol00002(index), PdfIndirectObject)
                            If xref IsNot Nothing Then
                                xref.pdf4net_symbol00001(xrefId, securityManager, stream, -1L)
                            Else
                                dic = TryCast(arr.pdf4net_symbol00002(index), Global.pdf4net_symbol00001.PdfDictionary)
                                If dic IsNot Nothing Then
                                    Me.WriteIndirectObjects(dic, xrefId, securityManager, stream)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' After the base check pdf4net_symbol00005, writes this object's xref line: the file position
    ''' padded to ten digits, then generation 00000 and "n". For example, position 1234 gives
    ''' "0000001234 00000 n ". It then uses WriteXrefEntries to add lines for reachable indirect
    ''' objects, found the same way as in the write walk.
    ''' </summary>
    Public Overloads Overrides Sub pdf4net_symbol00002(ByVal xrefId As Integer, ByVal stream As Stream)
        If MyBase.pdf4net_symbol00005(xrefId) Then
            Return
        End If
        MyBase.pdf4net_symbol00002(xrefId, stream)
        ' _filePosition comes from the last write, so writing must run first; otherwise the line
        ' shows 0 or an old offset.
        Me.pdf4net_symbol00004(stream, String.Format("{0:0000000000} 00000 n " & ControlChars.Lf, Me._filePosition))
        'also output xref summaries from the dictionary
        Me.WriteXrefEntries(Me._dictionary, xrefId, stream)
    End Sub
    Private Sub WriteXrefEntries(ByVal dictionary As Global.pdf4net_symbol00001.PdfDictionary, ByVal xrefId As Integer, ByVal stream As Stream)
        For Each entry As DictionaryEntry In dictionary.Items
            Dim xref As PdfIndirectObject = TryCast(entry.Value, PdfIndirectObject)
            If xref IsNot Nothing Then
                xref.pdf4net_symbol00002(xrefId, stream)
            Else
                'check if the value is a dictionary
                Dim dic As Global.pdf4net_symbol00001.PdfDictionary = TryCast(entry.Value, Global.pdf4net_symbol00001.PdfDictionary)
                If dic IsNot Nothing Then
                    Me.WriteXrefEntries(dic, xrefId, stream)
                Else
                    'iterate through the elements of an array looking for indirect objects
                    Dim arr As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(entry.Value, Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If arr IsNot Nothing Then
                        For index As Integer = 0 To arr.pdf4net_symbol00002.Count - 1
                            xref = TryCast(arr.pdf4net_symbol00002(index), PdfIndirectObject)
                            If xref IsNot Nothing Then
                                xref.pdf4net_symbol00002(xrefId, stream)
                            Else
                                dic = TryCast(arr.pdf4net_symbol00002(index), Global.pdf4net_symbol00001.PdfDictionary)
                                If dic IsNot Nothing Then
                                    Me.WriteXrefEntries(dic, xrefId, stream)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears the stream data once and forwards the call to the dictionary, which prepares its
    ''' values. The _prepared flag stops a cycle of references from recursing forever. After this,
    ''' the object writes no stream section and no longer sets /Length.
    ''' </summary>
    Public Overloads Overrides Sub pdf4net_symbol00003()
        If Me._prepared Then
            Return
        End If
        _prepared = True
        Me._streamData = Nothing
        Me._dictionary.pdf4net_symbol00003()
    End Sub
End Class
End Namespace
