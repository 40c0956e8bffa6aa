Imports System.Text

Imports PDFTokenType = pdf4net_symbol00006.PdfTokenType

Namespace GARSALIX.Components.PDF4NET.Forms

#Region " PDFHelper "

    ''' <summary>
    ''' The lexical helpers the FDF reader parses its file with: the syntactic parser of the PDF
    ''' reader, and the reads of strings, arrays, dictionaries and streams the FDF file needs.
    ''' </summary>
    Friend Class PDFHelper
        Inherits pdf4net_symbol000011.PDFSyntacticParser

        Protected Sub New()
        End Sub

        Friend Shared Function GetTypeOfToken(ByVal value As Byte()) As PDFTokenType
            Return GetTokenType(value)
        End Function

        Friend Shared Function GetTypeOfToken(ByVal buffer As Byte(), ByVal offset As Integer, ByVal depth As Integer) As PDFTokenType
            Return GetTokenType(buffer, offset, depth)
        End Function

        ''' <summary>
        ''' The bytes of a string value, without delimiters and escapes.
        ''' </summary>
        Friend Shared Function GetString(ByVal value As Byte()) As Byte()
            If value Is Nothing OrElse value.Length = 0 Then Return value
            ' A string the parser has read already starts with '#' in front of its bytes.
            If value(0) <> Asc("#"c) Then value = ReadString(value)
            Dim result(value.Length - 2) As Byte
            Array.Copy(value, 1, result, 0, result.Length)
            Return result
        End Function

        ''' <summary>
        ''' The elements of an array value.
        ''' </summary>
        Friend Shared Function SplitValues(ByVal value As Byte()) As ArrayList
            If value Is Nothing Then Return New ArrayList()
            Return ParseArray(value)
        End Function

        Friend Shared Function GetDictionary(ByVal value As Byte(), ByVal cache As Hashtable) As PDFDictionary
            Dim result As New PDFDictionary()
            If value Is Nothing OrElse GetTokenType(value) <> PDFTokenType.Dictionary Then Return result
            Dim entries As pdf4net_symbol000041.pdf4net_symbol00005 = ParseDictionary(value, cache)
            For Each key As String In entries.Keys
                result.Entries(key) = entries(key)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The data of a stream object read from the file, decoded by the filter its dictionary
        ''' names; length is the /Length of the stream.
        ''' </summary>
        Friend Shared Function Decode(ByVal streamObject As Byte(), ByVal length As Integer) As Byte()
            Dim data As Byte() = ReadStreamData(streamObject, length)
            Dim dictionary As PDFDictionary = GetDictionary(ReadObjectValue(streamObject), Nothing)
            Dim filter As Byte() = dictionary.GetValue("/Filter")
            If data Is Nothing OrElse filter Is Nothing OrElse GetTokenType(filter) <> PDFTokenType.Name Then Return data
            Return Util.PDFUtil.DecodeStream(data, Encoding.ASCII.GetString(filter).Trim())
        End Function
    End Class

#End Region

#Region " PDFDictionary "

    ''' <summary>
    ''' A dictionary of the FDF file: each key, with its slash, and the raw bytes of its value.
    ''' </summary>
    Friend Class PDFDictionary

        Private m_entries As New Hashtable()

        Friend ReadOnly Property Entries() As Hashtable
            Get
                Return m_entries
            End Get
        End Property

        ''' <summary>
        ''' The raw value of key, or Nothing when the dictionary does not hold it.
        ''' </summary>
        Friend Function GetValue(ByVal key As String) As Byte()
            Return CType(m_entries(key), Byte())
        End Function
    End Class

#End Region

#Region " FDF dictionary and its parts "

    ''' <summary>
    ''' The /FDF dictionary of an FDF file: the source document (/F) and the fields (/Fields).
    ''' </summary>
    Friend Class FDFDictionarySubsection
        Friend Property Ff() As FDFFileSpecification
        Friend Property Fields() As FDFFieldCollection
        ''' <summary>
        ''' The notes of the FDF file to add to the pages (PDFAnnot), Nothing when it holds none.
        ''' </summary>
        Friend Property Annots() As ArrayList

        ''' <summary>
        ''' The terminal fields, each a copy named with its full name ("address.city") that
        ''' matches the field of that name in a form.
        ''' </summary>
        Friend Function GetFields() As FDFFieldCollection
            Dim result As New FDFFieldCollection()
            If Not Fields Is Nothing Then
                For i As Integer = 0 To Fields.Count - 1
                    AddTerminalFields(result, Fields(i).Name, Fields(i))
                Next
            End If
            Return result
        End Function

        Private Sub AddTerminalFields(ByVal target As FDFFieldCollection, ByVal fullName As String, ByVal field As FDFField)
            ' Kids without a name are widgets of the field, not fields of their own.
            Dim hasSubfields As Boolean = False
            If Not field.Kids Is Nothing Then
                For i As Integer = 0 To field.Kids.Count - 1
                    If field.Kids(i).Name.Length > 0 Then
                        hasSubfields = True
                        AddTerminalFields(target, fullName & "." & field.Kids(i).Name, field.Kids(i))
                    End If
                Next
            End If
            If hasSubfields Then Return
            target.add(field.Clone(fullName))
        End Sub
    End Class

    ''' <summary>
    ''' A file specification: a path (/F, /DOS, /Mac, /Unix) and the embedded files (/EF).
    ''' </summary>
    Friend Class FDFFileSpecification
        Friend Property FS() As String = ""
        Friend Property F() As String = ""
        Friend Property DOS() As String = ""
        Friend Property Mac() As String = ""
        Friend Property Unix() As String = ""
        Friend Property Ef() As FDFEf
    End Class

    ''' <summary>
    ''' The embedded files of a file specification, by platform.
    ''' </summary>
    Friend Class FDFEf
        Friend Property F() As FDFStream
        Friend Property DOS() As FDFStream
        Friend Property Mac() As FDFStream
        Friend Property Unix() As FDFStream
    End Class

    ''' <summary>
    ''' An embedded file stream: its subtype, decoded length (/DL), filter and decoded data.
    ''' </summary>
    Friend Class FDFStream
        Friend Property Subtype() As String = ""
        Friend Property DL() As Integer = -1
        Friend Property Filter() As String = ""
        Friend Property StreamDecode() As Byte()
    End Class

    ''' <summary>
    ''' A JavaScript held in a stream: its filter and decoded data.
    ''' </summary>
    Friend Class FDFJavaScriptStream
        Friend Property Filter() As String = ""
        Friend Property StreamDecode() As Byte()
    End Class

    ''' <summary>
    ''' An action dictionary: its type (/S) and the entries of the action types.
    ''' </summary>
    Friend Class FDFAction
        Friend Property S() As String = ""
        Friend Property JS() As String = ""
        Friend Property JavaScriptStream() As FDFJavaScriptStream
        Friend Property NextActions() As ArrayList
        Friend Property Destination() As FDFDestination
        Friend Property D() As String = ""
        Friend Property F() As String = ""
        Friend Property FileSpecification() As FDFFileSpecification
        Friend Property NewWindow() As String = ""
        Friend Property URI() As String = ""
        Friend Property IsMap() As String = ""
        Friend Property T() As String = ""
        Friend Property H() As String = ""
        Friend Property N() As String = ""
        Friend Property Flags() As Integer = -1
        Friend Property Fields() As ArrayList
        Friend Property OP() As Integer = -1
    End Class

    ''' <summary>
    ''' The additional actions (/AA) of a field or annotation, by trigger.
    ''' </summary>
    Friend Class FDFAdditional
        Friend Property E() As FDFAction
        Friend Property X() As FDFAction
        Friend Property D() As FDFAction
        Friend Property U() As FDFAction
        Friend Property Fo() As FDFAction
        Friend Property Bl() As FDFAction
        Friend Property K() As FDFAction
        Friend Property F() As FDFAction
        Friend Property V() As FDFAction
        Friend Property C() As FDFAction
    End Class

    ''' <summary>
    ''' An explicit destination: the page, its reference and the view (/XYZ, /Fit, ...).
    ''' </summary>
    Friend Class FDFDestination
        Friend Property Mode() As Actions.MagnificationMode
        Friend Property Left() As String = ""
        Friend Property Top() As String = ""
        Friend Property Right() As String = ""
        Friend Property Bottom() As String = ""
        Friend Property Zoom() As String = ""
        Friend Property PageNumber() As Integer = -1
        Friend Property PageReference() As String = ""
    End Class

    ''' <summary>
    ''' The border style (/BS) of an annotation.
    ''' </summary>
    Friend Class FDFBorderStyle
        Friend Property Width() As Single = -1
        Friend Property Style() As String = ""
        Friend Property DashPattern() As String = ""
    End Class

    ''' <summary>
    ''' An annotation of an FDF file, with the index of the page it belongs to (/Page).
    ''' </summary>
    Friend Class FDFAnnotation
        Friend Property Page() As Integer = -1
        Friend Property Subtype() As String = ""
        Friend Property Subj() As String = ""
        Friend Property Contents() As String = ""
        Friend Property Rect() As String = ""
        Friend Property NM() As String = ""
        Friend Property M() As String = ""
        Friend Property Flags() As Integer = -1
        Friend Property BorderStyle() As FDFBorderStyle
        Friend Property Border() As String = ""
        Friend Property Color() As String = ""
        Friend Property Opacity() As Single = -1
        Friend Property Title() As String = ""
        Friend Property Popup() As FDFAnnotation
        Friend Property Action() As FDFAction
        Friend Property AdditionalActions() As FDFAdditional
        Friend Property Open() As String = ""
        Friend Property Name() As String = ""
        Friend Property Destination() As FDFDestination
        Friend Property DestinationString() As String = ""
        Friend Property DestinationName() As String = ""
        Friend Property H() As String = ""
        Friend Property PA() As FDFAction
        Friend Property DA() As String = ""
        Friend Property Q() As Integer = -1
        Friend Property L() As String = ""
        Friend Property LE() As String = ""
        Friend Property IC() As String = ""
        Friend Property QuadPoints() As String = ""
        Friend Property InkList() As String = ""
        Friend Property FS() As String = ""
        Friend Property FileSpecification() As FDFFileSpecification
    End Class

    ''' <summary>
    ''' A note of an FDF file to be added to the page with index PageIndex of a form's document.
    ''' </summary>
    Friend Class PDFAnnot
        Inherits Annotations.PDFTextAnnotation

        Friend Property PageIndex() As Integer = -1
    End Class

#End Region

End Namespace
