' Splits PDF object syntax held in byte arrays into tokens and returns each token as raw bytes,
' using only shared methods and no shared state. GetTokenType classifies the token at a position,
' reading up to two tokens ahead to tell a plain number from an "n g R" reference or an "n g obj"
' header. The Read* methods copy the bytes of one token and write to the ByRef offset where the
' scan stopped, so callers walk a buffer by passing that offset back in as the next start. The
' Parse* methods are built on these: ParseDictionary walks key and value tokens, ParseArray
' collects element bytes, and the numeric helpers convert token text with the invariant culture.
' Malformed input goes through ThrowParserException.
Imports System.Text
Imports System.Globalization
Imports PDFTokenType = pdf4net_symbol00006.PdfTokenType
Imports PDFDictionary = pdf4net_symbol000041.pdf4net_symbol00005
Imports PDFStringHelper = pdf4net_symbol00004.pdf4net_symbol000061

Namespace pdf4net_symbol000011
''' <summary>
''' Used to perform different syntactic analysis tasks.
''' Syntactic analysis represents parsing of PDF objects.
''' </summary>
Friend Class PDFSyntacticParser

  ''' <summary>
  ''' Protected and empty, so only derived classes can construct one; every other member is Shared.
  ''' </summary>
  Protected Sub New()
  End Sub

  ''' <summary>
  ''' Accepts NUL, tab, LF, form feed, CR and space; every scanning loop below treats exactly these
  ''' bytes as token separators.
  ''' </summary>
  Public Shared Function IsWhitespace(ByVal b As Byte) As Boolean

    Select Case b
      Case Asc(vbNullChar), Asc(vbTab), Asc(vbLf), Asc(vbFormFeed), Asc(vbCr), Asc(" ")
        Return True
    End Select

    Return False
  End Function

  ''' <summary>
  ''' '%' is not in this set, so a comment token runs until whitespace when a scan loop stops at
  ''' delimiters.
  ''' </summary>
  Public Shared Function IsDelimiter(ByVal b As Byte) As Boolean

    Select Case b
      Case Asc("("c), Asc(")"c), Asc("<"c), Asc(">"c), Asc("["c), Asc("]"c), Asc("{"c), Asc("}"c), Asc("/"c)
        Return True
    End Select

    Return False
  End Function

  ''' <summary>
  ''' Returns true if specified buffer starts with an indirect reference.
  ''' </summary>
  Public Shared Function IsIndirectReference(ByVal buff As Byte()) As Boolean
    Return GetTokenType(buff) = PDFTokenType.IndirectReference
  End Function

  ''' <summary>
  ''' Extracts object's reference.
  ''' </summary>
  Public Shared Sub ParseReference(ByVal buff As Byte(), ByRef objNum As Integer, ByRef objGen As Integer)
    ' -1 is what both outputs hold for a Nothing buffer.
    objNum = -1
    objGen = -1

    If buff Is Nothing = False Then
      Dim offset = 0

      ' The first call always starts at index 0 and leaves offset just past the object number; the
      ' second resumes there. For "12 0 R" this gives objNum 12 and objGen 0.
      objNum = ParseInteger(buff, offset)
      objGen = ParseInteger(buff, offset, offset)
    End If
  End Sub

  ''' <summary>
  ''' Reads array of objects.
  ''' </summary>
  Public Shared Function ParseArray(ByVal buff As Byte()) As System.Collections.ArrayList
    ' Returns an empty list when the buffer does not begin with '['; each element added is the raw
    ' byte token from ReadValue.
    Dim arr As New ArrayList

    If GetTokenType(buff) = PDFTokenType.Array Then
      ' Index 1 is the byte after the '['; this assumes the '[' sits at index 0 with no leading
      ' whitespace.
      Dim offset = 1

      ' GetTokenType classifies ']' as Invalid, so at the closing bracket ReadValue returns an
      ' empty token and the loop ends through the Length = 0 check below.
      While GetTokenType(buff, offset, 0) <> PDFTokenType.None AndAlso GetTokenType(buff, offset, 0) <> PDFTokenType.ArrayEnd
        Dim t = ReadValue(buff, offset, offset)

        If t Is Nothing OrElse t.Length = 0 Then
          Exit While
        End If

        If t Is Nothing = False Then
          arr.Add(t)
        End If
      End While
    End If

    Return arr
  End Function

  Public Shared Function ParseFloatArray(ByVal buff As Byte()) As Single()
    Dim arr = ParseArray(buff)
    Dim values As Single()

    ' When the list is empty, ReDim to -1 gives a zero-length array rather than Nothing.
    ReDim values(arr.Count - 1)

    For i = 0 To arr.Count - 1
      ' Each element must be a bare numeric token; a nested array, name or string element fails in
      ' ParseFloat and raises a parser exception.
      Dim t = CType(arr(i), Byte())
      values(i) = ParseFloat(t)
    Next

    Return values
  End Function

  Public Shared Function ParseIntegerArray(ByVal buff As Byte()) As Integer()
    Dim arr = ParseArray(buff)
    Dim values As Integer()

    ReDim values(arr.Count - 1)

    For i = 0 To arr.Count - 1
      Dim b = CType(arr(i), Byte())
      values(i) = ParseInteger(b)
    Next

    Return values
  End Function

  Public Shared Sub ParseRectangle(ByVal buff As Byte(), ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single)
    x1 = 0.0F
    y1 = 0.0F
    x2 = 0.0F
    y2 = 0.0F

    ' Entries that are missing leave their coordinate at 0; entries past the fourth are ignored.
    Dim arr = ParseFloatArray(buff)

    If arr Is Nothing = False Then
      If arr.Length > 0 Then
        x1 = arr(0)
      End If

      If arr.Length > 1 Then
        y1 = arr(1)
      End If

      If arr.Length > 2 Then
        x2 = arr(2)
      End If

      If arr.Length > 3 Then
        y2 = arr(3)
      End If
    End If

    ' Coordinates are normalised so x1 <= x2 and y1 <= y2. For example, [100 50 0 0] gives x1 0,
    ' y1 0, x2 100 and y2 50.
    If x1 > x2 Then
      Dim t = x1
      x1 = x2
      x2 = t
    End If

    If y1 > y2 Then
      Dim t = y1
      y1 = y2
      y2 = t
    End If
  End Sub

  ''' <summary>
  ''' Takes the first '[' and the last ']' in the whole buffer, so nested brackets stay inside the
  ''' result. It returns Nothing when either bracket is missing or when they are out of order.
  ''' </summary>
  Public Shared Function GetArrayContent(ByVal buff As Byte()) As Byte()
    Dim res As Byte() = Nothing
    If buff Is Nothing = False Then
      Dim start = -1
      Dim len = buff.Length

      Dim i = 0
      While i < len
        If buff(i) = Asc("["c) Then
          start = i
          Exit While
        End If

        i += 1
      End While

      Dim e = -1

      i = buff.Length - 1
      While i >= 0
        If buff(i) = Asc("]"c) Then
          e = i
          Exit While
        End If

        i -= 1
      End While

      If start <> -1 AndAlso e <> -1 AndAlso start < e Then
        ' The result has e - start - 1 bytes, which is everything strictly between the brackets.
        ' For "[1 2]", start is 0 and e is 4, so the result is "1 2"; for "[]" it is an empty
        ' array.
        ReDim res(e - start - 2)
        Array.Copy(buff, start + 1, res, 0, res.Length)
      End If
    End If

    Return res
  End Function

  Public Shared Function GetTokenType(ByVal buff As Byte()) As PDFTokenType
    Return GetTokenType(buff, 0, 0)
  End Function

  ''' <summary>
  ''' depth limits the lookahead that is used to classify numbers. A byte that cannot start any
  ''' known token yields Invalid, and running past the end of the buffer yields None.
  ''' </summary>
  Public Shared Function GetTokenType(ByVal buff As Byte(), ByVal offset As Integer, ByVal depth As Integer) As PDFTokenType
    If buff Is Nothing Then Return PDFTokenType.None

    Dim len = buff.Length
    Dim s = offset

    While s < len
      If IsWhitespace(buff(s)) Then s += 1 Else Exit While
    End While

    If s >= len Then Return PDFTokenType.None '' hm.. that's strange, but where end of buffer, so there is no token

    Dim res = PDFTokenType.None
    Select Case buff(s)
      Case Asc("%"c)
        res = PDFTokenType.Comment
      Case Asc("/"c)
        res = PDFTokenType.Name
      ' ReadString prefixes its result with '#', so string values that were already extracted are
      ' recognised as String when they are classified again.
      Case Asc("#"c)
        res = PDFTokenType.String
      Case Asc("("c)
        res = PDFTokenType.String
      Case Asc("<"c)
        ' A single '<' starts a hex string and "<<" starts a dictionary. A '<' on the last byte
        ' cannot be decided, so it is Invalid.
        If s + 1 < len Then
          If buff(s + 1) = Asc("<"c) Then
            res = PDFTokenType.Dictionary
          Else
            res = PDFTokenType.String
          End If
        Else
          res = PDFTokenType.Invalid
        End If
      Case Asc("-"c), Asc("."c), Asc("0"c), Asc("1"c), Asc("2"c), Asc("3"c), Asc("4"c), Asc("5"c), Asc("6"c), Asc("7"c), Asc("8"c), Asc("9"c)
        ' Moves s past the numeric token so that the next token can be inspected.
        While s < len AndAlso IsWhitespace(buff(s)) = False AndAlso IsDelimiter(buff(s)) = False
          s += 1
        End While

        ' A number that is followed by a delimiter or by the end of the buffer cannot begin a
        ' reference or a header.
        If s = len OrElse IsDelimiter(buff(s)) Then '' there is a possibility that end of buffer has been reached, but it is still a number token
          res = PDFTokenType.Number
        Else
          ' Trace for "1 0 R": at depth 0 '1' recurses, at depth 1 '0' recurses, and at depth 2
          ' 'R' gives IndirectReference, which both levels keep. "1 0 obj" gives ObjectStart the
          ' same way. "12 /Name" gives Name at depth 1, which is turned back into Number.
          If depth < 2 Then
            res = GetTokenType(buff, s, depth + 1)

            Select Case res
              Case PDFTokenType.Number, PDFTokenType.IndirectReference, PDFTokenType.ObjectStart
              Case Else
                res = PDFTokenType.Number
            End Select
          Else
            res = PDFTokenType.Number
          End If
        End If
      Case Asc("["c)
        res = PDFTokenType.Array
      Case Asc("R"c), Asc("r"c)
        ' A bare 'R' is only a reference marker when it is reached two numbers deep from a
        ' lookahead; met directly at depth 0 it is Invalid.
        If depth = 2 Then
          res = PDFTokenType.IndirectReference
        Else
          res = PDFTokenType.Invalid
        End If
      Case Asc("f"c), Asc("t"c), Asc("F"c), Asc("T"c)
        '' false or true
        Dim isTrue = (s + 3 < len) AndAlso (buff(s) = Asc("t"c)) AndAlso (buff(s + 1) = Asc("r"c)) AndAlso (buff(s + 2) = Asc("u"c)) AndAlso (buff(s + 3) = Asc("e"c))
        ' The comparisons are case sensitive, so an uppercase 'T' or 'F' ends up Invalid.
        ' "trailer" does not match "true" because its third byte is 'a'.
        Dim isFalse = (s + 4 < len) AndAlso (buff(s) = Asc("f"c)) AndAlso (buff(s + 1) = Asc("a"c)) AndAlso (buff(s + 2) = Asc("l"c)) AndAlso (buff(s + 3) = Asc("s"c)) AndAlso (buff(s + 4) = Asc("e"c))
        Dim isTrailer = (s + 6 < len) AndAlso (buff(s) = Asc("t"c)) AndAlso (buff(s + 1) = Asc("r"c)) AndAlso (buff(s + 2) = Asc("a"c)) AndAlso (buff(s + 3) = Asc("i"c)) AndAlso (buff(s + 4) = Asc("l"c)) AndAlso (buff(s + 5) = Asc("e"c)) AndAlso (buff(s + 6) = Asc("r"c))

        If isTrue OrElse isFalse Then
          res = PDFTokenType.Boolean
        Else
          If isTrailer Then
            res = PDFTokenType.Trailer
          Else
            res = PDFTokenType.Invalid
          End If
        End If
      Case Asc("n"c)
        If s + 3 < len Then
          If buff(s) = Asc("n"c) AndAlso buff(s + 1) = Asc("u"c) AndAlso buff(s + 2) = Asc("l"c) AndAlso buff(s + 3) = Asc("l"c) Then
            res = PDFTokenType.Null
          Else
            res = PDFTokenType.Invalid
          End If
        Else
          res = PDFTokenType.Invalid
        End If
      Case Asc("o"c)
        If s + 2 < len Then
          If buff(s) = Asc("o"c) AndAlso buff(s + 1) = Asc("b"c) AndAlso buff(s + 2) = Asc("j"c) Then
            res = PDFTokenType.ObjectStart
          Else
            res = PDFTokenType.Invalid
          End If
        Else
          res = PDFTokenType.Invalid
        End If
      Case Asc("e"c)
        If s + 5 < len Then
          If buff(s) = Asc("e"c) AndAlso buff(s + 1) = Asc("n"c) AndAlso buff(s + 2) = Asc("d"c) AndAlso buff(s + 3) = Asc("o"c) AndAlso buff(s + 4) = Asc("b"c) AndAlso buff(s + 5) = Asc("j"c) Then
            res = PDFTokenType.ObjectEnd
          Else
            res = PDFTokenType.Invalid
          End If
        Else
          res = PDFTokenType.Invalid
        End If
      Case Else
        res = PDFTokenType.Invalid
    End Select

    Return res
  End Function

  ''' <summary>
  ''' Each ParseInteger and ParseFloat overload without a start argument scans from index 0; the
  ''' offset passed in is only written, never read.
  ''' </summary>
  Public Shared Function ParseInteger(ByVal buff As Byte()) As Integer
    Dim offset = 0
    Return ParseInteger(buff, 0, offset)
  End Function

  Public Shared Function ParseInteger(ByVal buff As Byte(), ByRef offset As Integer) As Integer
    Return ParseInteger(buff, 0, offset)
  End Function

  Public Shared Function ParseInteger(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Integer
    ' Fix truncates toward zero: '2.9' gives 2 and '-2.9' gives -2. The token is parsed as Double
    ' so integers keep their exact value.
    ParseFloat(buff, start, offset)
    ' ParseFloat has already set offset to the end of the token, and it raises the parser
    ' exception when the text is not numeric. This skip repeats its leading-whitespace skip so
    ' that only the token text reaches Double.Parse.
    Dim s = start
    While s < offset AndAlso IsWhitespace(buff(s))
      s += 1
    End While
    Return CInt(Fix(Double.Parse(Encoding.ASCII.GetString(buff, s, offset - s), CultureInfo.InvariantCulture)))
  End Function

  Public Shared Function ParseFloat(ByVal buff As Byte()) As Single
    Dim offset = 0
    Return ParseFloat(buff, 0, offset)
  End Function

  Public Shared Function ParseFloat(ByVal buff As Byte(), ByRef offset As Integer) As Single
    Return ParseFloat(buff, 0, offset)
  End Function

  ''' <summary>
  ''' The token runs from the first byte that is not whitespace up to the next whitespace or
  ''' delimiter, and offset is left on that stopping byte.
  ''' </summary>
  Public Shared Function ParseFloat(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Single
    Dim s = start
    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    While offset < buff.Length AndAlso IsWhitespace(buff(offset)) = False AndAlso IsDelimiter(buff(offset)) = False
      offset += 1
    End While

    ' When the start is already on a delimiter or at the end, the array is empty; parsing "" fails
    ' and turns into the parser exception.
    Dim b(offset - s - 1) As Byte
    Array.Copy(buff, s, b, 0, b.Length)

    Dim t = Encoding.ASCII.GetString(b)
    Dim value As Single = 0
    Try
      value = Single.Parse(t, CultureInfo.InvariantCulture)
    Catch
      ' The exception reports the original start, not the position after the skipped whitespace.
      ThrowParserException("Can not parse numerical value.", buff, start)
    End Try

    Return value
  End Function

  Public Shared Function ReadTokenString(ByVal buff As Byte()) As String
    Dim offset = 0
    Return ReadTokenString(buff, 0, offset)
  End Function

  Public Shared Function ReadTokenString(ByVal buff As Byte(), ByRef offset As Integer) As String
    Return ReadTokenString(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Arrays, references, object headers and dictionaries come back whole, as trimmed text, through
  ''' their Read* methods. Any other token is returned from the first byte that is not whitespace up
  ''' to the next whitespace or delimiter.
  ''' </summary>
  Public Shared Function ReadTokenString(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As String
    Dim s = start
    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    Dim t = GetTokenType(buff, s, 0)

    If t = PDFTokenType.Array Then
      Dim arr = ReadArray(buff, s, offset)
      Return Encoding.ASCII.GetString(arr).Trim()
    Else
      If t = PDFTokenType.IndirectReference Then
        Dim arr = ReadReference(buff, s, offset)
        Return Encoding.ASCII.GetString(arr).Trim()
      Else
        If t = PDFTokenType.ObjectStart Then
          Dim arr = ReadObjectHeader(buff, s, offset)
          Return Encoding.ASCII.GetString(arr).Trim()
        Else
          If t = PDFTokenType.Dictionary Then
            Dim arr = ReadDictionary(buff, s, offset)
            Return Encoding.ASCII.GetString(arr).Trim()
          End If
        End If
      End If
    End If

    ' This keeps a name's leading '/', so "/Type /Page" yields "/Type" and offset stops on the
    ' space. A '(' string start is a delimiter and is not skipped, so a literal string yields "".
    If offset < buff.Length AndAlso buff(offset) = Asc("/"c) Then
      offset += 1
    End If

    While offset < buff.Length AndAlso IsWhitespace(buff(offset)) = False AndAlso IsDelimiter(buff(offset)) = False
      offset += 1
    End While

    Dim b(offset - s - 1) As Byte
    Array.Copy(buff, s, b, 0, b.Length)

    Return Encoding.ASCII.GetString(b)
  End Function

  Public Shared Function ReadString(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadString(buff, 0, offset)
  End Function

  Public Shared Function ReadString(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadString(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Returns the string token with a '#' byte in front, after PdfCore.PdfUtils.DecodeStringToken
  ''' has processed the raw bytes including the delimiters.
  ''' </summary>
  Public Shared Function ReadString(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    ' For a hex string, the scan stops on the first '>' and the step after the branch includes it.
    If offset < buff.Length AndAlso buff(offset) = Asc("<"c) Then
      '' hex string
      While offset < buff.Length AndAlso buff(offset) <> Asc(">"c)
        offset += 1
      End While
    Else
      '' Looks for the end of string. 
      '' String defined with ( ), can contains character defined as ")" in case they are escaped.

      Dim escaped As Boolean = False
      ' depth counts unescaped '(' bytes, so the opening '(' makes it 1 and balanced inner pairs
      ' raise it and lower it again. Trace for "(a(b)c)": '(' at 2 gives depth 2, ')' at 4 gives
      ' depth 1, and ')' at 6 ends the scan with offset 6.
      Dim depth As Integer = 0
      While offset < buff.Length AndAlso escaped = False
        If buff(offset) = Asc(")"c) OrElse buff(offset) = Asc("("c) Then
          Dim numEscapes As Integer = 0
          Dim backSlashIndex As Integer = offset - 1

          While backSlashIndex >= 0 AndAlso buff(backSlashIndex) = Asc("\")
            numEscapes += 1
            backSlashIndex -= 1
          End While

          ' escaped turns True at a ')' preceded by an even number of backslashes that balances the
          ' opening '(', and that ends the scan; a ')' after two backslashes ends the string, a ')'
          ' after one does not. Unescaped inner parentheses are counted in depth.
          escaped = (numEscapes Mod 2 = 0)

          If escaped AndAlso buff(offset) = Asc("("c) Then
            depth += 1
            escaped = False
          ElseIf escaped AndAlso depth > 1 Then
            depth -= 1
            escaped = False
          End If
        End If

        If escaped = False Then
          offset += 1
        End If
      End While
    End If

    ' Steps past the closing ')' or '>'. If the buffer ran out first, nothing is added and the
    ' token is whatever remained.
    If offset < buff.Length Then
      offset += 1
    End If

    Dim b(offset - s - 1) As Byte
    Array.Copy(buff, s, b, 0, b.Length)
    b = PdfCore.PdfUtils.DecodeStringToken(b)

    ''   //then return possible leading zeros (like these 00Some more text.) 
    '' as hex string (#0000536f6d65206d6f726520
    Dim fb(b.Length) As Byte
    ' fb is one byte longer than b: index 0 holds '#' and the decoded bytes follow it.
    fb(0) = Asc("#"c)
    Array.Copy(b, 0, fb, 1, b.Length)

    Return fb
  End Function

  Public Shared Function ReadReference(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadReference(buff, 0, offset)
  End Function

  Public Shared Function ReadReference(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadReference(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Everything up to and including the first 'R' or 'r' after the start is taken as the reference.
  ''' For "5 0 R /X" the result is "5 0 R" and offset is 5.
  ''' </summary>
  Public Shared Function ReadReference(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    ' The scan does not check what lies between the start and the 'R', so it relies on
    ' GetTokenType having classified the start as IndirectReference.
    While offset < buff.Length AndAlso buff(offset) <> Asc("R"c) AndAlso buff(offset) <> Asc("r"c)
      offset += 1
    End While

    If offset >= buff.Length Then
      ThrowParserException("Invalid reference definition.", buff, s)
    End If

    offset += 1 '' skip final token

    Dim b(offset - s - 1) As Byte

    Array.Copy(buff, s, b, 0, b.Length)

    Return b
  End Function

  ''' <summary>
  ''' A leading delimiter is kept and the scan then continues to the next whitespace or delimiter.
  ''' So "/Name" yields "/Name", and ']' yields just "]" because the next byte stops the scan.
  ''' </summary>
  Public Shared Function ReadToken(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    If offset < buff.Length AndAlso IsDelimiter(buff(offset)) Then
      offset += 1
    End If

    While offset < buff.Length AndAlso IsWhitespace(buff(offset)) = False AndAlso IsDelimiter(buff(offset)) = False
      offset += 1
    End While

    Dim b(offset - s - 1) As Byte
    Array.Copy(buff, s, b, 0, b.Length)

    Return b
  End Function

  Public Shared Function ReadObjectHeader(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadObjectHeader(buff, 0, offset)
  End Function

  Public Shared Function ReadObjectHeader(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadObjectHeader(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Returns everything from the first byte that is not whitespace through the 'j' of the first
  ''' "obj", such as "3 0 obj". It raises the parser exception when no "obj" follows.
  ''' </summary>
  Public Shared Function ReadObjectHeader(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    Dim found = False

    While offset + 2 < buff.Length
      If buff(offset) = Asc("o"c) AndAlso buff(offset + 1) = Asc("b"c) AndAlso buff(offset + 2) = Asc("j"c) Then
        ' These two increments and the one after the loop leave offset just past the 'j'. For "3 0
        ' obj <<", 'o' is at 4 and offset ends at 7.
        offset += 1
        offset += 1
        found = True
        Exit While
      End If

      offset += 1
    End While

    If found = False Then
      ThrowParserException("Invalid object header.", buff, s)
    End If

    offset += 1

    Dim b(offset - s - 1) As Byte
    Array.Copy(buff, s, b, 0, b.Length)

    Return b
  End Function

  Public Shared Function ReadLine(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadLine(buff, 0, offset)
  End Function

  Public Shared Function ReadLine(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadLine(buff, 0, offset)
  End Function

  ''' <summary>
  ''' The line break itself is not consumed. Because CR and LF count as whitespace, the next call
  ''' skips it, which lets repeated calls walk line by line.
  ''' </summary>
  Public Shared Function ReadLine(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start
    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    While offset < buff.Length AndAlso buff(offset) <> 13 AndAlso buff(offset) <> 10
      offset += 1
    End While

    Dim b(offset - s - 1) As Byte
    Array.Copy(buff, s, b, 0, b.Length)

    Return b
  End Function

  Public Shared Function ReadValue(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadValue(buff, 0, offset)
  End Function

  Public Shared Function ReadValue(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadValue(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Dispatches on the token type. Arrays, references, dictionaries and strings are read whole;
  ''' numbers, names, booleans, null and any other token are copied up to the next whitespace or
  ''' delimiter.
  ''' </summary>
  Public Shared Function ReadValue(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    Dim t = GetTokenType(buff, s, 0)
    Dim res As Byte() = Nothing

    If t = PDFTokenType.Array Then
      Return ReadArray(buff, s, offset)
    Else
      If t = PDFTokenType.IndirectReference Then
        Return ReadReference(buff, s, offset)
      Else
        If t = PDFTokenType.Dictionary Then
          Return ReadDictionary(buff, s, offset)
        Else
          If t = PDFTokenType.String Then
            Return ReadString(buff, s, offset)
          Else
            If offset < buff.Length AndAlso buff(offset) = Asc("/"c) Then
              offset += 1
            End If

            While offset < buff.Length AndAlso IsWhitespace(buff(offset)) = False AndAlso IsDelimiter(buff(offset)) = False
              offset += 1
            End While

            ' At a delimiter such as ']' this produces a zero-length token, and ParseArray uses
            ' that to stop.
            ReDim res(offset - s - 1)
            Array.Copy(buff, s, res, 0, res.Length)
          End If
        End If
      End If
    End If

    Return res
  End Function

  Public Shared Function ReadArray(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadArray(buff, 0, offset)
  End Function

  Public Shared Function ReadArray(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadArray(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Counts '[' and ']' to find the matching close, ignoring brackets inside literal strings.
  ''' offset finishes one past the closing ']', and the result includes both brackets.
  ''' </summary>
  Public Shared Function ReadArray(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()
    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    Dim bracketsCount = 0 ''when meet "[" then bracketsCount+=1, but when meet "]" then bracketsCount-=1, when bracketsCount equals to 0 && current byte "]" then found end of array definition :)
    Dim textBrackets = False ''true if hit start of text definition in array, so we'll continue to look for end of text definition, without analyzing bracketsCount value
    Do While offset < buff.Length
      If buff(offset) = Asc("["c) AndAlso textBrackets = False Then
        bracketsCount += 1
      End If

      If buff(offset) = Asc("]"c) AndAlso textBrackets = False Then
        bracketsCount -= 1

        If bracketsCount = 0 Then
          Exit Do
        End If
      End If

      ' Only the single byte before '(' is checked for a backslash, while the closing ')' below
      ' counts a whole run of backslashes.
      If buff(offset) = Asc("("c) AndAlso (offset = 0 OrElse buff(offset - 1) <> Asc("\"c)) AndAlso textBrackets = False Then
        textBrackets = True
      End If

      If buff(offset) = Asc(")"c) AndAlso textBrackets = True Then
        Dim numEscapes As Integer = 0
        Dim backSlashIndex As Integer = offset - 1

        While backSlashIndex >= 0 AndAlso buff(backSlashIndex) = Asc("\")
          numEscapes += 1
          backSlashIndex -= 1
        End While

        ' An even run of backslashes, including none, means the ')' is real and ends the text.
        ' Trace for "[1 [2] (a]b)]": the counts go 1, 2, 1, the ']' inside the string is ignored,
        ' and the final ']' brings the count to 0.
        textBrackets = Not (numEscapes Mod 2 = 0)
      End If

      offset += 1
    Loop

    ' Reaching the end of the buffer without balancing the brackets raises the parser exception.
    If offset >= buff.Length Then
      ThrowParserException("Invalid array definition.", buff, s)
    End If

    offset += 1 '' skip closing brackets 

    Dim res(offset - s - 1) As Byte

    Array.Copy(buff, s, res, 0, res.Length)

    Return res
  End Function

  Public Shared Function ReadDictionary(ByVal buff As Byte()) As Byte()
    Dim offset = 0
    Return ReadDictionary(buff, 0, offset)
  End Function

  Public Shared Function ReadDictionary(ByVal buff As Byte(), ByRef offset As Integer) As Byte()
    Return ReadDictionary(buff, 0, offset)
  End Function

  Public Shared Function ReadDictionary(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As Byte()

    '' Work around hack.

    '' In order to avoid index out of range exception when loading dictionary
    '' with wasn't written properly (termination sequence ">>" is missing), one character is added.
    '' Modifing PDF file it is not possible. 
    '' It is work around.

    Dim t(buff.Length) As Byte

    ' The extra zero byte at the end is whitespace to IsWhitespace, and it keeps every buff(offset
    ' + 1) lookahead in range.
    Array.Copy(buff, 0, t, 0, buff.Length)

    buff = t

    Dim s = start

    While s < buff.Length AndAlso IsWhitespace(buff(s))
      s += 1
    End While

    offset = s

    Dim bracketsCount = 0 ''when meet "<" then bracketsCount+=1, but when meet ">" then bracketsCount-=1, when bracketsCount equals to 0 then found end of dictionary definition :)
    Dim textBrackets = False ''true if hit start of text definition in array, so we'll continue to look for end of text definition, without analyzing bracketsCount value

    Dim skipNext As Boolean = False
    Dim hexBrackets As Boolean = False

    Do While offset < buff.Length
      ' "<<" opens a nested level, and skipNext makes the loop pass over the second '<'. A lone
      ' '<' enters hex-string mode, in which bracket counting pauses until the next '>'.
      If buff(offset) = Asc("<"c) AndAlso buff(offset + 1) = Asc("<"c) AndAlso textBrackets = False AndAlso hexBrackets = False Then
        bracketsCount += 1
        skipNext = True
      ElseIf buff(offset) = Asc("<"c) AndAlso textBrackets = False AndAlso hexBrackets = False Then
        hexBrackets = True
      End If

      ' The hex close is tested first, so a '>' that ends a hex string is never read as half of a
      ' ">>".
      If buff(offset) = Asc(">"c) AndAlso hexBrackets = True Then
        hexBrackets = False
      ElseIf buff(offset) = Asc(">") AndAlso buff(offset + 1) = Asc(">") AndAlso textBrackets = False Then
        bracketsCount -= 1

        ' When the count reaches 0, offset stays on the first '>' of the closing pair, and the two
        ' increments after the loop take in both bytes.
        If bracketsCount = 0 Then
          Exit Do
        Else
          skipNext = True
        End If
      End If

      If buff(offset) = Asc("("c) AndAlso (offset = 0 OrElse buff(offset - 1) <> Asc("\"c)) AndAlso textBrackets = False Then
        textBrackets = True
      End If

      If buff(offset) = Asc(")"c) AndAlso textBrackets = True Then
        Dim numEscapes As Integer = 0
        Dim backSlashIndex As Integer = offset - 1

        While backSlashIndex >= 0 AndAlso buff(backSlashIndex) = Asc("\")
          numEscapes += 1
          backSlashIndex -= 1
        End While

        textBrackets = Not (numEscapes Mod 2 = 0)
      End If

      offset += 1 ''+1 for "<"

      If skipNext Then
        offset += 1 '' skip analysis ">" + 1 is there to skip current character :)
        skipNext = False
      End If
    Loop

    ' Reaching the padding byte without a balanced close means no terminator was found, and the
    ' exception reports the caller's start.
    If offset >= buff.Length - 1 Then
      ThrowParserException("Invalid dictionary definition.", buff, start)
    End If

    ' Trace for "<</A<</B 1>>>>": the outer "<<" gives 1 and the inner one gives 2, ">>" at 10
    ' gives 1, ">>" at 12 gives 0, offset goes 12 to 14, and all 14 bytes are returned.
    offset += 1 '' " ..>>" +1 for ">"
    offset += 1 ''  " ..>" +1 for ">"

    Dim res(offset - s - 1) As Byte

    Array.Copy(buff, s, res, 0, res.Length)

    Return res
  End Function

  ''' <summary>
  ''' Assumption: input buffer represents buffer of dictionary between &lt;&lt;...&gt;&gt;
  ''' Probably it is not estimated.
  ''' </summary>
  Public Shared Function ParseDictionary(ByVal buff As Byte(), ByVal ht As Hashtable) As PDFDictionary

    ' Keys keep their leading '/' and values are raw token bytes; for "<< /Type /Page /Count 3 >>"
    ' the stored pairs are "/Type" with "/Page" and "/Count" with "3". A Nothing buffer yields an
    ' empty dictionary.
    Dim d As New PDFDictionary

    Dim i = 0, offset = i
    Dim key As String = ""
    Dim value As Byte() = Nothing

    If buff Is Nothing Then
      Return d
    End If

    While i < buff.Length AndAlso IsWhitespace(buff(i))
      i += 1
    End While

    ' Assumes that the first bytes after any whitespace are "<<".
    i += 2 ''skips << symbol

    Dim t = GetTokenType(buff, i, 0)

    ' Each pass reads at most one token. A name with no pending key becomes the key; any value
    ' token is then stored under the pending key and clears it.
    While t <> PDFTokenType.None
      Dim position = i
      '' Value defined with reference. Reference to the object in dictionary ht will be passed as key value.
      '' The way it works is the following:
      '' 1. first parameter in the directory is a key.
      '' 2. value of the key can be reference to the object that is defined by the different dictionary (object stream items).
      ''
      '' Possible sequence: ... /key 1 0 R ...
      '' Key value is "key".
      '' Values is "1 0 R" indirect reference.
      ''
      '' Variables key and value are set in the normal way.
      ''
      If (t = PDFTokenType.Name) AndAlso (key = "") Then
        key = ReadTokenString(buff, i, offset)
        i = offset
        t = GetTokenType(buff, i, 0)

        Continue While
      Else
        '' Defines as reference.
        If t = PDFTokenType.Name Then
          Dim lastName = ReadTokenString(buff, i, offset)

          ' When ht has an entry for the second name, that name replaces the pending key and the
          ' earlier key gets no value.
          If (ht Is Nothing = False) AndAlso (ht(lastName) Is Nothing = False) Then
            key = lastName
            i = offset
            t = GetTokenType(buff, i, 0)

            Continue While
          End If

          value = Encoding.ASCII.GetBytes(lastName)
          i = offset
        End If
      End If

      ' Comments are skipped whole by reading to the end of their line.
      If t = PDFTokenType.Comment Then
        ReadLine(buff, i, offset)
        i = offset
        t = GetTokenType(buff, i, 0)

        Continue While
      End If

      '' Defines value of the key.
      If t = PDFTokenType.Array Then
        value = ReadArray(buff, i, offset)
        i = offset
      End If

      If t = PDFTokenType.Boolean Then
        Dim v = ReadTokenString(buff, i, offset)

        i = offset

        value = Encoding.ASCII.GetBytes(v)
      End If

      ' With no pending key, only the "<<" is skipped, so the inner entries are read as if they
      ' belonged to this dictionary.
      If t = PDFTokenType.Dictionary Then
        If key <> "" Then
          value = ReadDictionary(buff, i, offset)
          i = offset
        Else
          i += 2 ''skip <<
        End If
      End If

      If t = PDFTokenType.IndirectReference Then
        value = ReadReference(buff, i, offset)
        i = offset
      End If

      If t = PDFTokenType.String Then
        value = ReadString(buff, i, offset)
        i = offset
      End If

      If t = PDFTokenType.Number Then
        Dim v = ReadTokenString(buff, i, offset)

        i = offset
        value = Encoding.ASCII.GetBytes(v)
      End If

      ' Null, ObjectStart, ObjectEnd and ArrayEnd tokens are consumed and clear the pending key,
      ' so nothing is stored for it.
      If t = PDFTokenType.Null Then
        ReadTokenString(buff, i, offset)

        i = offset
        key = ""
      End If

      If t = PDFTokenType.ArrayEnd Then
        ReadToken(buff, i, offset)

        i = offset
        key = ""
      End If

      If t = PDFTokenType.ObjectStart Then
        ReadToken(buff, i, offset)

        i = offset
        key = ""
      End If

      If t = PDFTokenType.ObjectEnd Then
        ReadToken(buff, i, offset)

        i = offset
        key = ""
      End If

      If key <> "" Then
        ' The pair is handed to d's pdf4net_symbol00001 member.
        d.pdf4net_symbol00001(key, value)

        key = ""
      End If

      ' A token that no branch consumes, such as the closing ">>" (classified Invalid), leaves i
      ' unchanged and ends the walk.
      If i = position Then
        Exit While
      End If

      t = GetTokenType(buff, i, 0)
    End While

    Return d
  End Function

  Public Shared Function GetObjectContentType(ByVal buff As Byte()) As PDFTokenType
    Dim offset = 0
    Return GetObjectContentType(buff, offset)
  End Function

  Public Shared Function GetObjectContentType(ByVal buff As Byte(), ByRef offset As Integer) As PDFTokenType
    Return GetObjectContentType(buff, 0, offset)
  End Function

  ''' <summary>
  ''' Expects "num gen obj" and returns the type of the first token after "obj" that is not a
  ''' comment, with offset on it; any other layout raises the parser exception.
  ''' </summary>
  Public Shared Function GetObjectContentType(ByVal buff As Byte(), ByVal start As Integer, ByRef offset As Integer) As PDFTokenType
    Dim s = start
    Dim nextPos = start

    ' Because of the two-token lookahead, a normal "12 0 obj" is already ObjectStart here, and
    ' ReadTokenString consumes the whole header through ReadObjectHeader. The Number branches step
    ' one token at a time when the lookahead did not reach "obj".
    Dim t = GetTokenType(buff, s, 0)

    Select Case t
      Case PDFTokenType.Number, PDFTokenType.ObjectStart
      Case Else
        ThrowParserException("Unexpected token found on first position.", buff, s)
    End Select

    If t = PDFTokenType.Number Then
      ReadTokenString(buff, s, nextPos)
      s = nextPos
    Else
      ReadTokenString(buff, s, offset)
      t = GetTokenType(buff, offset, 0)

      While t = PDFTokenType.Comment
        ReadLine(buff, offset, offset)
        t = GetTokenType(buff, offset, 0)
      End While

      Return t
    End If

    t = GetTokenType(buff, s, 0)

    Select Case t
      Case PDFTokenType.Number, PDFTokenType.ObjectStart
      Case Else
        ThrowParserException("Unexpected token found on second position.", buff, s)
    End Select

    If t = PDFTokenType.Number Then
      ReadTokenString(buff, s, nextPos)
      s = nextPos
    Else
      ReadTokenString(buff, s, offset)
      t = GetTokenType(buff, offset, 0)

      While t = PDFTokenType.Comment
        ReadLine(buff, offset, offset)
        t = GetTokenType(buff, offset, 0)
      End While

      Return t
    End If

    t = GetTokenType(buff, s, 0)

    If t <> PDFTokenType.ObjectStart Then
      ThrowParserException("Unexpected token found on third position.", buff, s)
    End If

    ReadTokenString(buff, s, offset)
    t = GetTokenType(buff, offset, 0)

    While t = PDFTokenType.Comment
      ReadLine(buff, offset, offset)
      t = GetTokenType(buff, offset, 0)
    End While

    Return GetTokenType(buff, offset, 0)
  End Function

  Public Shared Function ReadObjectValue(ByVal buff As Byte()) As Byte()
    If buff Is Nothing Then Return Nothing

    Dim offset = 0
    Dim res As Byte() = Nothing

    ' Leading comment lines are skipped before the first token is examined.
    Dim t = GetTokenType(buff)

    While t = PDFTokenType.Comment
      ReadLine(buff, offset, offset)
      t = GetTokenType(buff, offset, 0)
    End While

    Dim first = GetTokenType(buff, offset, 0)

    ' Only a buffer that begins with an object header is unpacked, and then only the value after
    ' "obj" is returned as raw bytes; a value type that is not handled gives Nothing.
    If first = PDFTokenType.ObjectStart Then
      t = GetObjectContentType(buff, offset, offset)

      If t = PDFTokenType.Array Then
        res = ReadArray(buff, offset, offset)
      End If

      If t = PDFTokenType.Dictionary Then
        res = ReadDictionary(buff, offset, offset)
      End If

      If t = PDFTokenType.IndirectReference Then
        res = ReadReference(buff, offset, offset)
      End If

      If t = PDFTokenType.String Then
        res = ReadString(buff, offset, offset)
      End If

      If t = PDFTokenType.Boolean OrElse t = PDFTokenType.Name OrElse t = PDFTokenType.Null OrElse t = PDFTokenType.Number Then
        Dim s = ReadTokenString(buff, offset, offset)

        res = Encoding.ASCII.GetBytes(s)
      End If

      Return res
    End If

    ' A buffer without an object header is returned as it is.
    Return buff
  End Function

  ''' <summary>
  ''' Extracts the bytes between the EOL after the "stream" keyword and the stream's end. It returns
  ''' Nothing for a Nothing buffer, for len 0, when there is no '&lt;', or when no end can be
  ''' located.
  ''' </summary>
  Public Shared Function ReadStreamData(ByVal data As Byte(), ByVal len As Integer) As Byte()
    Dim result As Byte() = Nothing

    If data Is Nothing OrElse len = 0 Then
      Return result
    End If

    Dim pos As Integer = 0

    '' Identifies beginning of the object ...  obj <<.

    While pos < data.Length AndAlso data(pos) <> Asc("<"c)
      pos += 1
    End While

    If pos >= data.Length Then
      Return result
    End If

    ' ReadDictionary moves pos just past the closing ">>" of the stream dictionary.
    ReadDictionary(data, pos, pos)

    '' Identifies beginning of the stream content

    While pos < data.Length AndAlso IsWhitespace(data(pos))
      pos += 1
    End While

    ' This skips the next run of bytes that are not whitespace, which is expected to be the
    ' "stream" keyword.
    While pos < data.Length AndAlso IsWhitespace(data(pos)) = False
      pos += 1
    End While

    '' Contains newline sequence dependend from platform
    '' However EOL is not part of the stream
    While pos < data.Length AndAlso data(pos) <> 13 AndAlso data(pos) <> 10
      pos += 1 '' in some crappy PDFs separation between stream content and 'stream' keyword is done with simple space :)
    End While

    If pos >= data.Length Then
      Return result
    End If

    ' CR LF, CR alone or LF alone is consumed as the single EOL before the data.
    If data(pos) = 13 Then
      pos += 1 '' CR

      If pos < data.Length AndAlso data(pos) = 10 Then
        pos += 1 '' CR LF
      End If
    Else
      If data(pos) = 10 Then
        pos += 1 '' LF
      End If
    End If

    '' Identify end of the stream content. 

    Dim sLen = data.Length - pos

    ' The declared length is trusted only when it is positive, below the bytes that remain, and
    ' leaves fewer than 24 bytes unused. With 120 bytes remaining, len 105 is used, while len 80
    ' falls back to the search.
    If len > 0 AndAlso len < sLen AndAlso sLen - len < 24 Then
      ''availlable length is factible to read (stream length can not be longer (shorter) than file itself)

      ReDim result(len - 1)

      Array.Copy(data, pos, result, 0, result.Length)
    Else
      ''in case length is not factible, assumption that data stream ends with endstream token

      Dim index As Integer = data.Length - 9

      Const endStreamToken As String = "endstream"

      Dim pattern = Encoding.ASCII.GetBytes(endStreamToken)
      Dim validPattern = index >= 0 AndAlso data(index) = pattern(0) AndAlso data(index + 1) = pattern(1) AndAlso data(index + 2) = pattern(2) AndAlso data(index + 3) = pattern(3) AndAlso data(index + 4) = pattern(4) AndAlso data(index + 5) = pattern(5) AndAlso data(index + 6) = pattern(6) AndAlso data(index + 7) = pattern(7) AndAlso data(index + 8) = pattern(8)

      ' Searches backwards from the last position where "endstream" could fit, so the last
      ' occurrence in the buffer is found first.
      While validPattern = False AndAlso index > 0
        index = index - 1
        validPattern = data(index) = pattern(0) AndAlso data(index + 1) = pattern(1) AndAlso data(index + 2) = pattern(2) AndAlso data(index + 3) = pattern(3) AndAlso data(index + 4) = pattern(4) AndAlso data(index + 5) = pattern(5) AndAlso data(index + 6) = pattern(6) AndAlso data(index + 7) = pattern(7) AndAlso data(index + 8) = pattern(8)
      End While

      If validPattern AndAlso index > 0 Then
        ' The one byte just before "endstream" is always dropped as an EOL, and a CR in front of
        ' that LF is dropped as well. For "ABC" CR LF "endstream" this leaves "ABC".
        index -= 1

        If data(index) = 10 AndAlso index > 0 AndAlso data(index - 1) = 13 Then
          index -= 1 '' check windows style CR LF
        End If

        ' index equal to pos gives an empty array; a marker that falls before the data start gives
        ' Nothing.
        If index >= pos Then
          ReDim result(index - pos - 1)

          Array.Copy(data, pos, result, 0, result.Length)
        Else
          result = Nothing
        End If
      Else
        result = Nothing
      End If
    End If

    Return result
  End Function

  ''' <summary>
  ''' Always throws. The message carries the whole buffer as Base64 together with the given
  ''' position.
  ''' </summary>
  Public Shared Sub ThrowParserException(ByVal message As String, ByVal data As Byte(), ByVal pos As Integer)
    Dim s = Convert.ToBase64String(data)

    Dim m As String = String.Format(vbCrLf + "{0}" + vbCrLf + "Data: {1}" + vbCrLf + "Start: {2}", message, s, pos)

    Throw New GARSALIX.Components.PDF4NET.PDFParserException(m)
  End Sub

End Class

End Namespace
