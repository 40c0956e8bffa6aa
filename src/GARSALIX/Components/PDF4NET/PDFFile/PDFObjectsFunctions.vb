Imports System.Text
Imports PDFParser = pdf4net_symbol000011.PDFSyntacticParser
Imports PDFDictionary = pdf4net_symbol000041.pdf4net_symbol00005

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' Functions for objects read from PDF files: stream filters, and the keys a custom page
    ''' property may not take. Being a module, its members are reached through the namespace too
    ''' (PDFFile.DecodeData).
    ''' </summary>
    Friend Module PDFObjectsFunctions

        ''' <summary>
        ''' Decodes stream data through the filters named, as "/FlateDecode" or "[/A85 /Fl]".
        ''' </summary>
        Friend Function DecodeData(ByVal data As Byte(), ByVal filter As String) As Byte()
            If data Is Nothing OrElse filter Is Nothing OrElse filter.Trim().Length = 0 Then Return data
            Return DecodeFilters(data, Encoding.ASCII.GetBytes(filter), Nothing, Nothing)
        End Function

        ''' <summary>
        ''' True for Nothing, "" and text of whitespace only.
        ''' </summary>
        Friend Function checkWhiteSpaces(ByVal text As String) As Boolean
            Return text Is Nothing OrElse text.Trim().Length = 0
        End Function

        ''' <summary>
        ''' Decodes the data of a stream through the filters of its dictionary.
        ''' </summary>
        Friend Function ExtractStream(ByVal contents As Byte(), ByVal infoDict As PDFDictionary) As Byte()
            If contents Is Nothing OrElse infoDict Is Nothing OrElse infoDict("/Filter") Is Nothing Then Return contents
            Return DecodeFilters(contents, infoDict("/Filter"), infoDict("/DecodeParms"), Nothing)
        End Function

        ''' <summary>
        ''' Applies the filters of a /Filter value (a name or an array of names) in order, each
        ''' with its /DecodeParms entry; Flate and LZW undo their predictor. Returns Nothing when
        ''' a filter is one this library does not decode (image codecs such as DCTDecode).
        ''' References inside the values are followed through file when it is given.
        ''' </summary>
        Friend Function DecodeFilters(ByVal data As Byte(), ByVal filterValue As Byte(), ByVal parameterValue As Byte(), ByVal file As PDFFile) As Byte()
            If file IsNot Nothing Then
                filterValue = file.ResolveValue(filterValue)
                parameterValue = file.ResolveValue(parameterValue)
            End If
            If filterValue Is Nothing Then Return data

            Dim filters As New ArrayList()
            Dim parameters As New ArrayList()
            If PDFParser.GetTokenType(filterValue) = pdf4net_symbol00006.PdfTokenType.Array Then
                filters = PDFParser.ParseArray(filterValue)
            Else
                filters.Add(filterValue)
            End If
            If parameterValue IsNot Nothing Then
                If PDFParser.GetTokenType(parameterValue) = pdf4net_symbol00006.PdfTokenType.Array Then
                    parameters = PDFParser.ParseArray(parameterValue)
                Else
                    parameters.Add(parameterValue)
                End If
            End If

            For i As Integer = 0 To filters.Count - 1
                If data Is Nothing Then Exit For
                Dim filterBytes As Byte() = CType(filters(i), Byte())
                If file IsNot Nothing Then filterBytes = file.ResolveValue(filterBytes)
                Dim filter As String = Encoding.ASCII.GetString(filterBytes).Trim()
                Dim parms As PDFDictionary = Nothing
                If i < parameters.Count Then
                    Dim parmBytes As Byte() = CType(parameters(i), Byte())
                    If file IsNot Nothing Then parmBytes = file.ResolveValue(parmBytes)
                    If parmBytes IsNot Nothing AndAlso PDFParser.GetTokenType(parmBytes) = pdf4net_symbol00006.PdfTokenType.Dictionary Then
                        parms = PDFParser.ParseDictionary(parmBytes, Nothing)
                    End If
                End If

                Select Case filter
                    Case "/FlateDecode", "/Fl"
                        data = ApplyPredictor(Util.PDFUtil.DecodeFlateDecode(data), parms)
                    Case "/LZWDecode", "/LZW"
                        data = ApplyPredictor(Util.PDFUtil.DecodeLZWDecode(data), parms)
                    Case "/ASCIIHexDecode", "/AHx"
                        data = Util.PDFUtil.DecodeHexString(data)
                    Case "/ASCII85Decode", "/A85"
                        data = Util.PDFUtil.DecodeASCII85(data)
                    Case "/RunLengthDecode", "/RL"
                        data = Util.PDFUtil.DecodeRunLength(data)
                    Case Else
                        Return Nothing
                End Select
            Next
            Return data
        End Function

        Private Function ApplyPredictor(ByVal data As Byte(), ByVal parms As PDFDictionary) As Byte()
            If data Is Nothing OrElse parms Is Nothing OrElse parms("/Predictor") Is Nothing Then Return data
            Dim predictor As Integer = PDFParser.ParseInteger(parms("/Predictor"))
            If predictor <= 1 Then Return data
            Dim colors As Integer = 1
            Dim bits As Integer = 8
            Dim columns As Integer = 1
            If parms("/Colors") IsNot Nothing Then colors = PDFParser.ParseInteger(parms("/Colors"))
            If parms("/BitsPerComponent") IsNot Nothing Then bits = PDFParser.ParseInteger(parms("/BitsPerComponent"))
            If parms("/Columns") IsNot Nothing Then columns = PDFParser.ParseInteger(parms("/Columns"))
            ' The number of rows follows from the data, so the height is left open.
            Return Util.PDFUtil.ApplyPredictor(data, predictor, bits, Integer.MaxValue, columns, colors)
        End Function

        ''' <summary>
        ''' True for the keys a page dictionary has of its own (name without slash), which a
        ''' custom page property may not take.
        ''' </summary>
        Friend Function CheckIsCustomProperty(ByVal name As String) As Boolean
            Return GARSALIX.Components.PDF4NET.Util.PDFUtil.IsPageKey("/" & name)
        End Function

        Friend Function ConcatBytes(ByVal first As Byte(), ByVal second As Byte()) As Byte()
            Dim result(first.Length + second.Length - 1) As Byte
            Array.Copy(first, 0, result, 0, first.Length)
            Array.Copy(second, 0, result, first.Length, second.Length)
            Return result
        End Function

    End Module

End Namespace
