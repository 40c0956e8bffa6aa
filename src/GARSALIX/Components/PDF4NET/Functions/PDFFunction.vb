' Holds what every PDF function object shares: the Domain and Range arrays as flat min/max pairs,
' the raw stream bytes and the document the function is written with. FromPDFObject is the entry
' point for reading. It reads /FunctionType from a dictionary or a stream's dictionary, hands the
' element to the type 0, 2 or 4 parser, and then copies /Domain and /Range onto the result.
' Writing and equality are layered: subclasses override WriteObjectToStream, WriteXrefToStream and
' Equals and call these base versions, which pass on to PDFObject or compare only Domain and
' Range. CalculateOutputs is left to each subclass.
Namespace GARSALIX.Components.PDF4NET.Functions

    <System.Runtime.InteropServices.ComVisible(True)> Public MustInherit Class PDFFunction
        Inherits PDFObject

        ' Fields
        Protected document As PDFDocument
        ''' <summary>
        ''' Byte content of the function's stream; PDFType0Function keeps its samples here and
        ''' writes them after the dictionary.
        ''' </summary>
        Protected m_stream As Byte()
        ''' <summary>
        ''' Flat pairs [min0 max0 min1 max1 ...], one pair per input; m_range uses the same layout,
        ''' one pair per output.
        ''' </summary>
        Protected m_domain As Single()
        Protected m_range As Single()

        ' Methods
        Public Sub New()
        End Sub

        ' Properties
        Friend Property PDFDocument() As PDFDocument
            Get
                Return document
            End Get
            Set(ByVal value As PDFDocument)
                document = value
            End Set
        End Property

        Friend ReadOnly Property StreamData() As Byte()
            Get
                Return m_stream
            End Get
        End Property

        Public Property Domain() As Single()
            Get
                Return m_domain
            End Get
            Set(ByVal value As Single())
                m_domain = value
            End Set
        End Property

        Public Property Range() As Single()
            Get
                Return m_range
            End Get
            Set(ByVal value As Single())
                m_range = value
            End Set
        End Property

        Friend ReadOnly Property DomainCount() As Integer
            Get
                If m_domain Is Nothing Then
                    Return 0
                End If
                ' Integer division counts whole pairs: [0 1 0 1] gives 2, and a stray fifth entry
                ' would still give 2.
                Return m_domain.Length \ 2
            End Get
        End Property

        Friend ReadOnly Property RangeCount() As Integer
            Get
                If m_range Is Nothing Then
                    Return 0
                End If
                Return m_range.Length \ 2
            End Get
        End Property

        ''' <summary>
        ''' Passes straight to PDFObject; subclasses put their own guard and body around this call.
        ''' </summary>
        Friend Overrides Sub WriteObjectToStream(ByVal pdfStream As System.IO.Stream, ByRef position As Integer)
            MyBase.WriteObjectToStream(pdfStream, position)
        End Sub

        Friend Overrides Sub WriteXrefToStream(ByVal pdfStream As System.IO.Stream)
            MyBase.WriteXrefToStream(pdfStream)
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim function1 As PDFFunction = TryCast(obj, PDFFunction)
            If function1 Is Nothing Then
                Return False
            End If
            Dim isEqual As Boolean
            ' Only Domain and Range are compared here, so the subclass overrides first check their
            ' own type and then extend the test with their own fields.
            isEqual = Utils.Equals(m_domain, function1.Domain)
            If isEqual = False Then
                Return False
            Else
                isEqual = Utils.Equals(m_range, function1.Range)
                If isEqual = False Then
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' translates pdfElement to @PDFFunction, based on element function type
        ''' </summary>
        ''' <param name="pdfElement">pdfElement to be translated</param>
        ''' <returns>initialized PDFFunction object or null
        ''' if pdfElement does not represent a function</returns>
        ''' <summary>
        ''' The outputs of the function for the inputs (one value an input dimension).
        ''' </summary>
        Friend MustOverride Function CalculateOutputs(ByVal inputs As Single()) As Single()

        ''' <summary>
        ''' Sets the document the function is written with (its security and compression).
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00001(ByVal doc As PDFDocument)
            document = doc
        End Sub

        ''' <summary>
        ''' The stream-order writer: numbers the function with objectNumber and writes it.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal outStream As System.IO.Stream, ByRef objectNumber As Integer)
            WriteObjectToStream(outStream, objectNumber)
        End Sub

        Friend Overrides Sub pdf4net_symbol00004(ByVal outStream As System.IO.Stream)
            WriteXrefToStream(outStream)
        End Sub

        ''' <summary>
        ''' Returns Nothing when the element is neither a dictionary nor a stream, when
        ''' /FunctionType is missing (read as -1), or when the type is anything other than 0, 2 or
        ''' 4.
        ''' </summary>
        Friend Shared Function FromPDFObject(ByVal pdfElement As PDFItem) As PDFFunction
            Dim result As PDFFunction = Nothing

            Dim d As PDFDictionary = TryCast(pdfElement, PDFDictionary)
            If d Is Nothing Then
                Dim element1 As PDFStream = TryCast(pdfElement, PDFStream)
                If element1 IsNot Nothing Then
                    d = element1.Dictionary
                End If
            End If

            If d IsNot Nothing Then
                Dim num As Integer = d.GetIntValue("/FunctionType", -1)

                If num = 0 Then
                    ' Each parser gets the original element rather than d, because type 0 needs
                    ' the stream contents as well as the dictionary.
                    result = PDFType0Function.FromPDFObject(pdfElement)
                End If

                If num = 2 Then
                    result = PDFType2Function.FromPDFObject(pdfElement)
                End If

                If num = 4 Then
                    result = PDFType4Function.FromPDFObject(pdfElement)
                End If
            End If

            If result IsNot Nothing Then
                ' Set after the subclass parser returns, so /Domain from the dictionary replaces
                ' anything the parser left on the result.
                result.Domain = (TryCast(d("/Domain"), PDFArray)).ToFloatArray()
                ' /Range is optional; when it is absent, Range stays Nothing, and type 2
                ' evaluation then counts its outputs from C0.
                If d("/Range") IsNot Nothing Then
                    result.Range = (TryCast(d("/Range"), PDFArray)).ToFloatArray()
                End If
            End If

            Return result
        End Function
    End Class

End Namespace
