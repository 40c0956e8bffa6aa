' Builds one indirect PDF dictionary with optional /PAD, /FORMID, /VER, /MOBILE and /BUILD entries
' and an optional /LIC reference to a child stream object. Each string entry is ASCII-encoded and
' passed through dwd with a security manager and this object's number, and only non-empty values
' are written. Two save routes produce the same text: pdf4net_symbol00003 writes to a body stream
' through writeStringToStream using this object's own document, while SaveObject writes to a
' caller's stream through WriteObjectToStream and reports the written length to doc. The LIC child
' is handled before the base call when writing, visiting, numbering and saving, and after it when
' counting and in first-page assignment.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol00007
    Friend Class pdf4net_symbol00009
        Inherits PDFFile.PDFImportedObject
        ''' <summary>
        ''' Holds strings, each written as its own dwd result inside one /PAD array; a non-string
        ''' entry throws InvalidCastException during a save.
        ''' </summary>
        Private _padArray As ArrayList
        ''' <summary>
        ''' The child stream object referenced as /LIC; it is written, visited, counted, numbered
        ''' and saved together with this object.
        ''' </summary>
        Private _lic As Global.pdf4net_symbol00008.pdf4net_symbol000061
        ''' <summary>
        ''' This string and the four below are written only when non-empty; setting one to Nothing
        ''' makes a save throw NullReferenceException when its Length is read.
        ''' </summary>
        Private _pad As String = ""
        Private _formId As String = ""
        Private _ver As String = ""
        Private _mobile As String = ""
        Private _build As String = ""
#Region "Public Properties"
        ''' <summary>
        ''' Gets/sets the PAD
        ''' </summary>

        Public Property pad() As String
            Get
                Return _pad
            End Get
            Set(ByVal value As String)
                _pad = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the arraylist of instruction strings
        ''' </summary>

        Public Property padArray() As ArrayList
            Get
                Return _padArray
            End Get
            Set(ByVal value As ArrayList)
                _padArray = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the FORMID
        ''' </summary>

        Public Property FORMID() As String
            Get
                Return _formId
            End Get
            Set(ByVal value As String)
                _formId = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the VER
        ''' </summary>

        Public Property VER() As String
            Get
                Return _ver
            End Get
            Set(ByVal value As String)
                _ver = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the MOBILE
        ''' </summary>

        Public Property MOBILE() As String
            Get
                Return _mobile
            End Get
            Set(ByVal value As String)
                _mobile = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the BUILD
        ''' </summary>

        Public Property BUILD() As String
            Get
                Return _build
            End Get
            Set(ByVal value As String)
                _build = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the LIC object
        ''' </summary>

        Public Property LIC() As Global.pdf4net_symbol00008.pdf4net_symbol000061
            Get
                Return _lic
            End Get
            Set(ByVal value As Global.pdf4net_symbol00008.pdf4net_symbol000061)
                _lic = value
            End Set
        End Property

#End Region

#Region "Friend Functions"
        ''' <summary>
        ''' Writes the LIC child first, then calls the base, then emits this object's dictionary to
        ''' bodyStream; the whole call is skipped when this object was already saved to the same
        ''' stream.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00003(ByVal bodyStream As Stream, ByRef outPosition As Integer)
            ' check if object is already in saved state and if yes then do nothing
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is bodyStream Then
                Return
            End If


            ' write lic
            If Not Me._lic Is Nothing Then
                ' The child borrows this object's document only for its own write and is reset to
                ' Nothing right after.
                Me._lic.pdf4net_symbol00006 = Me.document
                Me._lic.pdf4net_symbol00003(bodyStream, outPosition)
                CType(Me._lic, PDFFile.PDFImportedObject).pdf4net_symbol00006 = Nothing
            End If

            MyBase.pdf4net_symbol00003(bodyStream, outPosition)
            Dim objectToStream As New StringBuilder()
            Dim cryptedKey As String = ""
            ' write the object ID

            objectToStream.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)


            'write PAD in the stream
            If Me._pad.Length > 0 Then
                ' ASCII encoding replaces any character outside 0-127 with '?', so such characters
                ' do not survive into the bytes given to dwd.
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._pad)
                ' dwd receives the SecurityManager of this object's document, the object number
                ' converted with CInt, and 0, and the string it returns is written after the key
                ' verbatim.
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/PAD {0}" & vbLf, cryptedKey)
            End If

            'write PAD array in the stream
            If Not Me._padArray Is Nothing AndAlso Me._padArray.Count > 0 Then
                ' The dwd results are appended back to back with no separator, and the array is
                ' left out entirely when the list is Nothing or empty.
                objectToStream.Append("/PAD [")
                Dim i As Integer = 0
                While i < Me._padArray.Count
                    ' A Nothing entry passes DirectCast but makes GetBytes throw
                    ' ArgumentNullException.
                    Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(DirectCast(Me._padArray(i), String))
                    cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                    objectToStream.AppendFormat("{0}", cryptedKey)
                    i += 1
                End While
                objectToStream.Append("]" & vbLf)
            End If
            'write FORMID in the stream
            If Me._formId.Length > 0 Then
                ' FORMID, VER, MOBILE and BUILD follow the same encode-and-dwd pattern as PAD,
                ' each under its own key.
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._formId)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/FORMID {0}" & vbLf, cryptedKey)
            End If
            'write VER in the stream
            If Me._ver.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._ver)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/VER {0}" & vbLf, cryptedKey)
            End If
            'write MOBILE in the stream
            If Me._mobile.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._mobile)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/MOBILE {0}" & vbLf, cryptedKey)
            End If
            'write BUILD in the stream
            If Me._build.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._build)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(Me.document.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/BUILD {0}" & vbLf, cryptedKey)
            End If

            If Not Me._lic Is Nothing Then
                ' The reference uses the number the LIC child's pdf4net_symbol00001() returns, so
                ' 7 gives '/LIC 7 0 R'.
                objectToStream.AppendFormat("/LIC {0} 0 R" & vbLf, CType(Me._lic, PDFBaseObject).pdf4net_symbol00001())
            End If
            objectToStream.Append(">>" & vbLf & "endobj" & vbLf)

            writeStringToStream(bodyStream, objectToStream.ToString())
        End Sub

        ''' <summary>
        ''' Visits the LIC child before the base, in the same order the write path uses.
        ''' </summary>
        Friend Overrides Sub pdf4net_symbol00004(ByVal bodyStream As Stream)
            ' write lic
            If Not Me._lic Is Nothing Then
                Me._lic.pdf4net_symbol00004(bodyStream)
            End If

            MyBase.pdf4net_symbol00004(bodyStream)
        End Sub

        ''' <summary>
        ''' Returns 1 plus the LIC child's own count when the child exists and its dua(version) is
        ''' False, and 0 otherwise, so a child with an own count of 3 gives 4. The base call's
        ''' result is ignored, and the counted flag is set in every case.
        ''' </summary>
        Friend Overrides Function pdf4net_symbol00005(ByVal version As Guid) As Integer
            MyBase.pdf4net_symbol00005(version)

            'count the object's embedded objects
            Dim objectCount As Integer = 0

            If Not Me._lic Is Nothing Then
                If Not Me._lic.dua(version) Then
                    objectCount += 1
                    objectCount += Me._lic.pdf4net_symbol00005(version)
                End If
            End If
            Me.isObjectCounted = True
            Return objectCount
        End Function

        ''' <summary>
        ''' Unlike the write, visit and numbering paths, this runs the base first and the LIC child
        ''' second.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)
            ' assign lic to first page

            If Not Me._lic Is Nothing Then
                Me._lic.AssignObjectToFirstPage(firstPageID)
            End If
        End Sub
        ''' <summary>
        ''' The LIC child uses the shared ByRef pdfObjectID counter before the base call, so any
        ''' number it takes is taken before this object's.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' assign lic id
            If Not Me._lic Is Nothing Then
                Me._lic.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' This save route writes to pdfStream and returns at once when IsSaved reports this object
        ''' saved for the key doc.pdf4net_symbol00001() gives. Otherwise it saves the LIC child,
        ''' calls the base and builds the same dictionary as pdf4net_symbol00003, with doc's
        ''' SecurityManager in place of this object's document's.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            ' check that the object was not saved already
            If Me.IsSaved(doc.pdf4net_symbol00001()) Then
                Return
            End If

            If Not Me._lic Is Nothing Then
                Me._lic.SaveObject(doc, pdfStream)
            End If

            MyBase.SaveObject(doc, pdfStream)

            Dim objectToStream As New StringBuilder()
            Dim cryptedKey As String = ""
            ' write the object ID

            objectToStream.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, Me.objectID)


            'write PAD in the stream
            If Me._pad.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._pad)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/PAD {0}" & vbLf, cryptedKey)
            End If

            'write PAD array in the stream
            If Not Me._padArray Is Nothing AndAlso Me._padArray.Count > 0 Then
                objectToStream.Append("/PAD [")
                Dim i As Integer = 0
                While i < Me._padArray.Count
                    Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(DirectCast(Me._padArray(i), String))
                    cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                    objectToStream.AppendFormat("{0}", cryptedKey)
                    i += 1
                End While
                objectToStream.Append("]" & vbLf)
            End If
            'write FORMID in the stream
            If Me._formId.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._formId)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/FORMID {0}" & vbLf, cryptedKey)
            End If
            'write VER in the stream
            If Me._ver.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._ver)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/VER {0}" & vbLf, cryptedKey)
            End If
            'write MOBILE in the stream
            If Me._mobile.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._mobile)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/MOBILE {0}" & vbLf, cryptedKey)
            End If
            'write BUILD in the stream
            If Me._build.Length > 0 Then
                Dim padPDFBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Me._build)
                cryptedKey = Global.pdf4net_symbol00001.pdf4net_symbol00009.dwd(doc.SecurityManager, CInt(Me.objectID), 0, padPDFBytes)
                objectToStream.AppendFormat("/BUILD {0}" & vbLf, cryptedKey)
            End If

            If Not Me._lic Is Nothing Then
                objectToStream.AppendFormat("/LIC {0} 0 R" & vbLf, CType(Me._lic, PDFBaseObject).pdf4net_symbol00001())
            End If
            objectToStream.Append(">>" & vbLf & "endobj" & vbLf)

            ' The stream position is taken before and after the write; despite its name,
            ' objectLength holds the end position, and the difference is the byte count, so 1000
            ' before and 1184 after report 184 bytes for this object to doc.pdf4net_symbol00001.
            Dim objectOffset As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, objectToStream)
            Dim objectLength As Long = pdfStream.Position
            doc.pdf4net_symbol00001(Me.objectID, objectLength - objectOffset)
        End Sub


#End Region

    End Class

End Namespace
