' Holds the raw imported bytes of a PDF object stream and extracts the bytes of each object packed
' inside it. The caller sets Data, ObjectCount and FirstOffset, then calls ParseOffsets, which
' reads the header of number pairs that sits in front of the packed objects. Only after that can
' GetObjectData return a contained object by its zero-based position. ImportedObjectReference is a
' separate holder for a key, a value text and a target imported object, and it has no
' serialization of its own.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Fonts


Namespace pdf4net_symbol00005
    Friend Class ImportedObjectReference
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        Private keyValue As String = ""
        Private valueText As String = ""
        ''' <summary>
        ''' Unlike Key and Value, the target has no default and stays Nothing until it is set.
        ''' </summary>
        Private targetObject As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

        Public Property Key() As String
            Get
                Return keyValue
            End Get
            Set(ByVal value As String)
                keyValue = value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return valueText
            End Get
            Set(ByVal value As String)
                valueText = value
            End Set
        End Property

        Public Property Target() As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
            Get
                Return targetObject
            End Get
            Set(ByVal value As GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject)
                targetObject = value
            End Set
        End Property
    End Class

    Friend Class ObjectStream
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        Private dataValue() As Byte = Nothing 'imported stream data
        Private objectCountValue As Int32 = -1
        Private firstOffsetValue As Int32 = -1
        Private headerValue As String = ""
        ''' <summary>
        ''' ParseOffsets fills this array with 2 × ObjectCount entries. The offsets in the odd slots
        ''' are relative to FirstOffset, and the array stays Nothing until ParseOffsets runs.
        ''' </summary>
        Private objectOffsets() As Int32 ' used only for object streams; indexing pairs of objIDs and relative offsets

        Public Property Data() As Byte()
            Get
                Return dataValue
            End Get
            Set(ByVal value As Byte())
                dataValue = value
            End Set
        End Property

        Public Property ObjectCount() As Int32
            Get
                Return objectCountValue
            End Get
            Set(ByVal value As Int32)
                objectCountValue = value
            End Set
        End Property

        Public Property FirstOffset() As Int32
            Get
                Return firstOffsetValue
            End Get
            Set(ByVal value As Int32)
                firstOffsetValue = value
            End Set
        End Property

        Public Property Header() As String
            Get
                Return headerValue
            End Get
            Set(ByVal value As String)
                headerValue = value
            End Set
        End Property

        Public Sub ParseOffsets()
            ' The pairs are read only from the header text before FirstOffset. So FirstOffset must
            ' lie inside the data, and ObjectCount may not exceed it. A Nothing array or a value
            ' still at its -1 default fails here.
            If dataValue Is Nothing OrElse firstOffsetValue < 0 OrElse firstOffsetValue > dataValue.Length _
                OrElse objectCountValue < 0 OrElse objectCountValue > firstOffsetValue Then
                Throw New InvalidDataException("Invalid object stream header.")
            End If
            ' With ObjectCount 0 this creates an empty array and the loop below does not run, so
            ' every later GetObjectData call is out of range.
            ReDim objectOffsets(objectCountValue * 2 - 1)
            ' Only the header bytes, from 0 to FirstOffset - 1, are decoded and split into tokens.
            ' Int32.Parse throws on any token that is not an integer.
            Dim tokenList As String = System.Text.Encoding.ASCII.GetString(dataValue, 0, firstOffsetValue)
            Dim tokenizer As Global.pdf4net_symbol000021.StringTokenizer = New Global.pdf4net_symbol000021.StringTokenizer(tokenList)
            Dim idx As Int32
            For idx = 0 To objectCountValue - 1
                objectOffsets(2 * idx) = Int32.Parse(tokenizer.NextToken())
                objectOffsets(2 * idx + 1) = Int32.Parse(tokenizer.NextToken())
                ' Each relative offset must fall within the object area, so offset + FirstOffset
                ' never goes past the end of the data. The offsets are not checked here for
                ' ascending order.
                If objectOffsets(2 * idx + 1) < 0 OrElse objectOffsets(2 * idx + 1) > dataValue.Length - firstOffsetValue Then
                    Throw New InvalidDataException("Invalid object offset in object stream.")
                End If
            Next
        End Sub

        Public Function GetObjectData(ByVal objIdx As Int32) As Byte()
            ' objIdx is zero based. It identifies a contained object within this object stream
            Dim objData() As Byte = Nothing
            ' ParseOffsets must have run before this call; otherwise objectOffsets is Nothing and
            ' indexing it fails.
            If objIdx < 0 OrElse objIdx >= objectCountValue Then
                Throw New ArgumentOutOfRangeException("objIdx")
            End If
            ' An object runs from its own offset up to the next object's offset, or to the end of
            ' the data for the last object. Example: with FirstOffset 20, data length 100 and
            ' offsets 0, 15, 40, index 1 gets bytes 35 to 59 and index 2 gets bytes 60 to 99.
            Dim startOffset As Int32 = objectOffsets(objIdx * 2 + 1) + firstOffsetValue
            Dim endOffset As Int32
            If objIdx <> objectCountValue - 1 Then
                endOffset = objectOffsets((objIdx + 1) * 2 + 1) + firstOffsetValue
            Else
                endOffset = dataValue.Length
            End If
            ' Out-of-order offsets are caught here. Equal offsets pass and give an empty array,
            ' because ReDim with an upper bound of -1 makes zero elements.
            If endOffset < startOffset Then
                Throw New InvalidDataException("Invalid object offset in object stream.")
            End If
            ReDim objData(endOffset - startOffset - 1)
            Array.Copy(dataValue, startOffset, objData, 0, objData.Length)
            Return objData
        End Function
    End Class

End Namespace
