' Holds the parts of a form dictionary and writes them out as one indirect PDF object: the field
' list, the calculation-order list, the default resource, a single XFA stream or a list of XFA
' entries, the default appearance and the quadding. The save path pdf4net_symbol00003 first writes
' each child object it owns to the body stream, lending each child this object's document for that
' call. It then calls the base and emits a '<< ... >>' dictionary that refers to those children as
' 'n 0 R'. pdf4net_symbol00005 walks the same children to count objects, and pdf4net_symbol00004
' visits them in the same order before the base. GetXFAContent and SaveXFAContent decode the XFA
' streams as UTF-8 text and either return it or write it to files.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol000051
    ''' <summary>
    ''' This class represents the Acroform dictionary
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class pdf4net_symbol00001
        Inherits PDFFile.PDFImportedObject
        ''' <summary>
        ''' Entries are cast to pdf4net_symbol00010 when saved, visited or counted, so an entry of
        ''' any other type throws InvalidCastException at that point.
        ''' </summary>
        Private _fields As ArrayList
        ''' <summary>
        ''' Written only as /CO references; unlike _fields, its entries are never written, visited
        ''' or counted by this class.
        ''' </summary>
        Private _calculationOrder As ArrayList
        Private _defaultResource As Global.pdf4net_symbol00004.pdf4net_symbol000041
        Private _xfa As Global.pdf4net_symbol00008.pdf4net_symbol000061
        ''' <summary>
        ''' Each entry is a pdf4net_symbol00005.pdf4net_symbol00003 whose pdf4net_symbol00001()
        ''' yields the stream object; GetXFAContent prefers this list over _xfa whenever it is not
        ''' Nothing, even when it is empty.
        ''' </summary>
        Private _xfaArray As ArrayList
        Private _needAppearances As String = ""
        Private _sigFlags As Integer = -1
        ''' <summary>
        ''' An empty string means no /DA entry is written.
        ''' </summary>
        Private _defaultAppearance As String = ""
        ''' <summary>
        ''' -1 marks the value as unset, and then no /Q entry is written; any other value is written
        ''' as a plain integer.
        ''' </summary>
        Private _quadding As Integer = -1

#Region "Public properties"
        ''' <summary>
        ''' Gets/sets the fields array
        ''' </summary>

        Public Property Fields() As ArrayList
            Get
                Return Me._fields
            End Get
            Set(ByVal value As ArrayList)
                Me._fields = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the NeedAppearances property
        ''' </summary>

        Public Property NeedAppearances() As String
            Get
                Return Me._needAppearances
            End Get
            Set(ByVal value As String)
                Me._needAppearances = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the SigFlags property
        ''' </summary>

        Public Property SigFlags() As Integer
            Get
                Return Me._sigFlags
            End Get
            Set(ByVal value As Integer)
                Me._sigFlags = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the CalculationOrderArray
        ''' </summary>

        Public Property CalculationOrderArray() As ArrayList
            Get
                Return Me._calculationOrder
            End Get
            Set(ByVal value As ArrayList)
                Me._calculationOrder = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the default resource
        ''' </summary>

        Public Property DefaultResource() As Global.pdf4net_symbol00004.pdf4net_symbol000041
            Get
                Return Me._defaultResource
            End Get
            Set(ByVal value As Global.pdf4net_symbol00004.pdf4net_symbol000041)
                Me._defaultResource = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the default appearance
        ''' </summary>

        Public Property DefaultAppearance() As String
            Get
                Return Me._defaultAppearance
            End Get
            Set(ByVal value As String)
                Me._defaultAppearance = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the justification
        ''' </summary>

        Public Property Quadding() As Integer
            Get
                Return Me._quadding
            End Get
            Set(ByVal value As Integer)
                Me._quadding = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the XFA
        ''' </summary>

        Public Property XFA() As Global.pdf4net_symbol00008.pdf4net_symbol000061
            Get
                Return Me._xfa
            End Get
            Set(ByVal value As Global.pdf4net_symbol00008.pdf4net_symbol000061)
                Me._xfa = value
            End Set
        End Property


        Public Property XFAArray() As ArrayList
            Get
                Return Me._xfaArray
            End Get
            Set(ByVal value As ArrayList)
                Me._xfaArray = value
            End Set
        End Property

#End Region
        ''' <summary>
        ''' Writes each XFA list entry's decoded text to its own file, plus the concatenation of all
        ''' entries to one more file, in a folder named xfa relative to the current directory; that
        ''' folder must already exist or StreamWriter throws. Nothing is written when _xfaArray is
        ''' Nothing, and the single _xfa stream is never saved here.
        ''' </summary>
        Friend Sub SaveXFAContent()

            Dim sPath As String = "xfa\"

            Dim timestamp As DateTime = DateTime.Now

            ' One timestamp, to the second, prefixes every file of a call; two calls within the
            ' same second overwrite each other's files, because the writers are opened with append
            ' set to False.
            Dim sDate As String = timestamp.ToString("yyyyMMddHHmmss")

            Dim sCompleteContent As String = ""

            If Not Me._xfaArray Is Nothing Then

                Dim nI As Integer = 0

                While nI < Me._xfaArray.Count

                    ' An entry of any other type throws InvalidCastException here, before any file
                    ' for it is opened.
                    Dim pdfObject As Global.pdf4net_symbol00005.pdf4net_symbol00003 = CType(Me._xfaArray(nI), Global.pdf4net_symbol00005.pdf4net_symbol00003)

                    Dim pdfS As Global.pdf4net_symbol00008.pdf4net_symbol000061 = CType(pdfObject.pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol000061)

                    Dim bBytes As Byte() = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(pdfS.pdf4net_symbol00001(), pdfS.pdf4net_symbol00001())

                    Dim sContent As String = System.Text.Encoding.UTF8.GetString(bBytes)

                    sCompleteContent = sCompleteContent + sContent

                    ' The entry's pdf4net_symbol00001() string becomes part of the file name: ':'
                    ' turns into '_', and '<', '>', '/' and '\' are dropped, so 'a:<b/c>' becomes
                    ' 'a_bc'.
                    Dim sId As String = pdfObject.pdf4net_symbol00001().Replace(":", "_")
                    sId = sId.Replace("<", "")
                    sId = sId.Replace(">", "")
                    sId = sId.Replace("/", "")
                    sId = sId.Replace("\", "")


                    ' The name is the timestamp, '.xfa.', the zero-based index and the cleaned id,
                    ' so index 1 with id 'a_bc' gives '<timestamp>.xfa.1.a_bc.xml'; the index
                    ' keeps names distinct when two ids clean to the same text.
                    Dim swPackage As New StreamWriter(sPath & sDate & ".xfa." & CStr(nI) & "." & sId & ".xml", False, System.Text.Encoding.UTF8)
                    swPackage.Write(sContent)
                    swPackage.Flush()
                    swPackage.Close()

                    nI = nI + 1
                End While

                ' The combined file holds the entries in list order, each one's text following the
                ' previous one with no separator.
                Dim swFull As New StreamWriter(sPath & sDate & ".xfacontent.xml", False, System.Text.Encoding.UTF8)
                swFull.Write(sCompleteContent)
                swFull.Flush()
                swFull.Close()

            End If
        End Sub
        ''' <summary>
        ''' Returns the XFA text as one string. When _xfaArray is not Nothing, it joins the UTF-8
        ''' text of every entry in list order with no separator, so an empty list yields an empty
        ''' string and _xfa is never consulted. Only when the list is Nothing does it decode the
        ''' single _xfa stream, and with neither set it returns an empty string. For example,
        ''' entries decoding to '&lt;a/&gt;' and '&lt;b/&gt;' give '&lt;a/&gt;&lt;b/&gt;'.
        ''' </summary>
        Friend Function GetXFAContent() As String
            Dim sCompleteContent As String = ""

            If Not Me._xfaArray Is Nothing Then

                Dim nI As Integer = 0

                While nI < Me._xfaArray.Count

                    Dim pdfObject As Global.pdf4net_symbol00005.pdf4net_symbol00003 = CType(Me._xfaArray(nI), Global.pdf4net_symbol00005.pdf4net_symbol00003)

                    Dim pdfS As Global.pdf4net_symbol00008.pdf4net_symbol000061 = CType(pdfObject.pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol000061)

                    Dim bBytes As Byte() = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(pdfS.pdf4net_symbol00001(), pdfS.pdf4net_symbol00001())

                    Dim sContent As String = System.Text.Encoding.UTF8.GetString(bBytes)

                    sCompleteContent = sCompleteContent + sContent

                    nI = nI + 1
                End While
            Else

                If Me._xfa IsNot Nothing Then

                    Dim bBytes As Byte() = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me._xfa.pdf4net_symbol00001(), Me._xfa.pdf4net_symbol00001())


                    Dim sContent As String = System.Text.Encoding.UTF8.GetString(bBytes)

                    sCompleteContent = sCompleteContent + sContent
                End If

            End If

            Return sCompleteContent
        End Function

#Region "Friend Functions"
        ''' <summary>
        ''' Writes the owned children, then calls the base, then builds and writes this object's own
        ''' dictionary, passing the ByRef outPosition through every nested write in that order.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal bodyStream As Stream, ByRef outPosition As Integer)
            ' check if object is already in saved state and if yes then do nothing
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is bodyStream Then
                Return
            End If
            Dim i As Integer = 0
            ' write fields dictionary flat
            If Not Me._fields Is Nothing Then
                While i < Me._fields.Count
                    Dim pdfTI As pdf4net_symbol00010 = CType(Me._fields(i), pdf4net_symbol00010)
                    ' Each child gets this object's document only for its own write and is reset
                    ' to Nothing afterwards, so it keeps no document reference once the call
                    ' returns; the resource, the XFA stream and each XFA list entry follow the
                    ' same lend-and-clear pattern.
                    pdfTI.pdf4net_symbol00006 = Me.document
                    pdfTI.pdf4net_symbol00003(bodyStream, outPosition)
                    CType(pdfTI, PDFFile.PDFImportedObject).pdf4net_symbol00006 = Nothing
                    i += 1
                End While
            End If


            ' write default resources dictionary flat
            If Not Me._defaultResource Is Nothing Then
                Me._defaultResource.pdf4net_symbol00006 = Me.document
                Me._defaultResource.pdf4net_symbol00003(bodyStream, outPosition)
                CType(Me._defaultResource, PDFFile.PDFImportedObject).pdf4net_symbol00006 = Nothing
            End If

            ' write XFA flat
            If Not Me._xfa Is Nothing Then
                Me._xfa.pdf4net_symbol00006 = Me.document
                Me._xfa.pdf4net_symbol00003(bodyStream, outPosition)
                CType(Me._xfa, PDFFile.PDFImportedObject).pdf4net_symbol00006 = Nothing
            End If

            ' The XFA list is written in addition to _xfa, not instead of it; an empty list is
            ' skipped.
            If Not Me._xfaArray Is Nothing AndAlso Me._xfaArray.Count > 0 Then
                i = 0
                ' write each resource to the stream
                While i < Me._xfaArray.Count
                    Dim pdfTIDer As Global.pdf4net_symbol00005.pdf4net_symbol00003 = CType(Me._xfaArray(i), Global.pdf4net_symbol00005.pdf4net_symbol00003)
                    ' The list holds wrappers, and the stream actually written is what the
                    ' wrapper's pdf4net_symbol00001() returns, cast to the XFA stream type.
                    Dim pdfTI As Global.pdf4net_symbol00008.pdf4net_symbol000061 = CType(pdfTIDer.pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol000061)

                    pdfTI.pdf4net_symbol00006 = Me.document
                    pdfTI.pdf4net_symbol00003(bodyStream, outPosition)
                    CType(pdfTI, PDFFile.PDFImportedObject).pdf4net_symbol00006 = Nothing
                    i += 1
                End While

            End If

            MyBase.pdf4net_symbol00003(bodyStream, outPosition)
            ' write acroform dict contents
            Dim cosAcroForm As New StringBuilder()
            ' windows-1252 turns the strings handed to dwd into bytes, one byte per character for
            ' the characters that code page covers.
            Dim enc As Encoding = Encoding.GetEncoding("windows-1252")
            ' write the object ID
            cosAcroForm.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)
            ' write fields array
            If Not Me._fields Is Nothing Then
                cosAcroForm.Append("/Fields [")
                Dim z As Integer = 0
                While z < Me._fields.Count
                    Dim pdfTI As pdf4net_symbol00010 = CType(Me._fields(z), pdf4net_symbol00010)
                    ' Each field becomes a reference built from the number its
                    ' pdf4net_symbol00001() returns, so fields returning 5 and 9 produce '/Fields
                    ' [5 0 R 9 0 R ]'; a list that is not Nothing but empty still writes '/Fields
                    ' []'.
                    cosAcroForm.AppendFormat("{0} 0 R ", CType(pdfTI, PDFBaseObject).pdf4net_symbol00001())
                    z += 1
                End While
                cosAcroForm.Append("]" & vbLf)
            End If


            ' write calculation order array
            If Not Me._calculationOrder Is Nothing Then
                ' Uses the same reference format as /Fields and is written even for an empty list.
                cosAcroForm.Append("/CO [")
                Dim z As Integer = 0
                While z < Me._calculationOrder.Count
                    Dim pdfTI As pdf4net_symbol00010 = CType(Me._calculationOrder(z), pdf4net_symbol00010)
                    cosAcroForm.AppendFormat("{0} 0 R ", CType(pdfTI, PDFBaseObject).pdf4net_symbol00001())
                    z += 1
                End While
                cosAcroForm.Append("]" & vbLf)
            End If

            ' write default resources dictionary reference
            If Not Me._defaultResource Is Nothing Then
                cosAcroForm.AppendFormat("/DR {0} 0 R" & vbLf, CType(Me._defaultResource, PDFBaseObject).pdf4net_symbol00001())
            End If

            ' write XFA reference
            If Not Me._xfa Is Nothing Then
                cosAcroForm.AppendFormat("/XFA {0} 0 R" & vbLf, CType(Me._xfa, PDFBaseObject).pdf4net_symbol00001())
            End If

            If Not Me._xfaArray Is Nothing AndAlso Me._xfaArray.Count > 0 Then
                Dim objid As String = ""
                cosAcroForm.Append("/XFA [")
                Dim z As Integer = 0

                While z < Me._xfaArray.Count

                    Dim pdfTIDer As Global.pdf4net_symbol00005.pdf4net_symbol00003 = CType(Me._xfaArray(z), Global.pdf4net_symbol00005.pdf4net_symbol00003)
                    Dim pdfTI As Global.pdf4net_symbol00008.pdf4net_symbol000061 = CType(pdfTIDer.pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol000061)
                    ' Each list entry contributes two items: the wrapper's pdf4net_symbol00001()
                    ' string, encoded as windows-1252 and passed through dwd with the document's
                    ' SecurityManager, the object number and 0, followed by a reference to the
                    ' wrapped stream. A wrapper whose dwd result is S and whose stream is number
                    ' 12 adds 'S 12 0 R '.
                    objid = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, enc.GetBytes(pdfTIDer.pdf4net_symbol00001()))
                    cosAcroForm.AppendFormat("{0} {1} 0 R ", objid, CType(pdfTI, PDFBaseObject).pdf4net_symbol00001())
                    z += 1
                End While
                cosAcroForm.Append("]" & vbLf)
            End If
            ' write default appearance
            If Not Me._defaultAppearance = "" Then
                ' The default appearance goes through the same dwd call instead of being written
                ' as raw text, and the string dwd returns follows /DA verbatim.
                Dim constr As String = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, enc.GetBytes(Me._defaultAppearance))
                cosAcroForm.AppendFormat("/DA {0}" & vbLf, constr)
            End If
            'write justification
            If Not Me._quadding = -1 Then
                ' For instance, a quadding of 1 writes '/Q 1'.
                cosAcroForm.AppendFormat("/Q {0}" & vbLf, Me._quadding)
            End If

            cosAcroForm.Append(">>" & vbLf & "endobj" & vbLf)

            ' The dictionary text reaches the stream only after every entry has been built, so if
            ' a cast or dwd call above throws, none of this object's own text is written, although
            ' its children already are.
            writeStringToStream(bodyStream, cosAcroForm.ToString())
        End Sub

        ''' <summary>
        ''' Calls pdf4net_symbol00004 on each owned child in the same order the save path writes
        ''' them (fields, default resource, _xfa, then the streams wrapped by the XFA list) and only
        ''' then on the base; calculation-order entries are not visited.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal bodyStream As Stream)
            ' write fields
            If Not Me._fields Is Nothing Then

                Dim i As Integer = 0
                While i < Me._fields.Count
                    Dim pdfTI As pdf4net_symbol00010 = CType(Me._fields(i), pdf4net_symbol00010)
                    pdfTI.pdf4net_symbol00004(bodyStream)
                    i += 1
                End While
            End If

            ' write default resources dictionary
            If Not Me._defaultResource Is Nothing Then
                Me._defaultResource.pdf4net_symbol00004(bodyStream)
            End If

            ' write XFA 
            If Not Me._xfa Is Nothing Then
                Me._xfa.pdf4net_symbol00004(bodyStream)
            End If

            If Not Me._xfaArray Is Nothing AndAlso Me._xfaArray.Count > 0 Then
                Dim i As Integer = 0
                ' write each resource to the stream
                While i < Me._xfaArray.Count
                    Dim pdfTI As Global.pdf4net_symbol00008.pdf4net_symbol000061 = CType(CType(Me._xfaArray(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol000061)

                    pdfTI.pdf4net_symbol00004(bodyStream)
                    i += 1
                End While

            End If

            ' write acroform dict contents
            MyBase.pdf4net_symbol00004(bodyStream)
        End Sub

        ''' <summary>
        ''' Returns how many objects the owned children add. Each child whose dua(version) is False
        ''' counts 1 plus whatever its own pdf4net_symbol00005(version) returns, and children with
        ''' dua True add nothing. For example, two fields, one with dua False and an own count of 2
        ''' and one with dua True, give 3. The base call's return value is discarded, and
        ''' calculation-order entries are not counted.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal version As Guid) As Integer
            MyBase.pdf4net_symbol00005(version)

            ' count the fields and the objects they own
            Dim objectCount As Integer = 0

            If Not Me._fields Is Nothing Then
                Dim i As Integer = 0
                While i < Me._fields.Count
                    Dim pdfTI As pdf4net_symbol00010 = CType(Me._fields(i), pdf4net_symbol00010)
                    If Not pdfTI.dua(version) Then
                        objectCount += 1
                        objectCount += pdfTI.pdf4net_symbol00005(version)
                    End If
                    i += 1
                End While
            End If


            ' count the default resources object
            If Not Me._defaultResource Is Nothing Then
                If Not Me._defaultResource.dua(version) Then
                    objectCount += 1
                    objectCount += Me._defaultResource.pdf4net_symbol00005(version)
                End If
            End If

            ' count the XFA object
            If Not Me._xfa Is Nothing Then
                If Not Me._xfa.dua(version) Then
                    objectCount += 1
                    objectCount += Me._xfa.pdf4net_symbol00005(version)
                End If
            End If

            If Not Me._xfaArray Is Nothing AndAlso Me._xfaArray.Count > 0 Then
                Dim i As Integer = 0
                ' count the resources and the objects they own
                While i < Me._xfaArray.Count
                    Dim pdfTI As Global.pdf4net_symbol00008.pdf4net_symbol000061 = CType(CType(Me._xfaArray(i), Global.pdf4net_symbol00005.pdf4net_symbol00003).pdf4net_symbol00001(), Global.pdf4net_symbol00008.pdf4net_symbol000061)


                    If Not pdfTI.dua(version) Then
                        objectCount += 1
                        objectCount += pdfTI.pdf4net_symbol00005(version)
                    End If
                    i += 1
                End While
            End If

            ' The counted flag is set after all children have been visited, even when the result
            ' is 0.
            Me.isObjectCounted = True

            Return objectCount
        End Function


#End Region
    End Class
End Namespace
