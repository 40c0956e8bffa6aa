' Writes a PDF stream object whose dictionary holds /N, an optional /Alternate, /Range and
' /Filter, followed by the profile bytes. It can also build the same entries as an in-memory
' stream object. An alternate named /DeviceGray, /DeviceRGB or /DeviceCMYK is written inline as a
' name. Any other alternate is a separate indirect object: numbering, first-page assignment,
' counting and both write paths visit it before this object, and this dictionary points to it as
' "n 0 R". One write path is guarded by the saved flag and the target stream, the other by the
' document's save session, which also records the written byte count.
Imports GARSALIX.Components.PDF4NET

Namespace pdf4net_symbol00003

Friend Class PDFICCProfile
    Inherits PDFFile.PDFImportedObject
    Private _data As Byte()
    ''' <summary>
    ''' Empty means no /Filter key. Otherwise the text is written verbatim, so it must already be
    ''' valid PDF syntax, either a single name or a bracketed array.
    ''' </summary>
    Private _filter As String = ""
    ''' <summary>
    ''' -1 marks the value as unset. CreateStream omits /N while it is -1, but both write methods
    ''' always write /N with whatever value is held.
    ''' </summary>
    Private _components As Integer = -1
    ''' <summary>
    ''' Either a device color space name that is written inline, or an object of its own that is
    ''' numbered, counted and written together with this profile.
    ''' </summary>
    Private _alternate As Global.pdf4net_symbol000031.pdf4net_symbol00010
    ''' <summary>
    ''' Written verbatim as the /Range value; an empty string leaves the key out.
    ''' </summary>
    Private _range As String = ""

    Public Sub New()
    End Sub

    Public Property Data() As Byte()
        Get
            Return _data
        End Get
        Set(ByVal value As Byte())
            _data = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return _filter
        End Get
        Set(ByVal value As String)
            _filter = value
        End Set
    End Property

    Public Property Components() As Integer
        Get
            Return _components
        End Get
        Set(ByVal value As Integer)
            _components = value
        End Set
    End Property

    Public Property Alternate() As Global.pdf4net_symbol000031.pdf4net_symbol00010
        Get
            Return _alternate
        End Get
        Set(ByVal value As Global.pdf4net_symbol000031.pdf4net_symbol00010)
            _alternate = value
        End Set
    End Property

    Public Property Range() As String
        Get
            Return _range
        End Get
        Set(ByVal value As String)
            _range = value
        End Set
    End Property

    ''' <summary>
    ''' Writes this object as text to outputStream. It returns at once if the object was already
    ''' written to this same stream, so an object shared by several owners is emitted only once per
    ''' stream.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00003(ByVal outputStream As IO.Stream, ByRef counter As Integer)
        If isObjectSaved = True AndAlso lastSaveObjectStream Is outputStream Then
            Exit Sub
        End If

        ' A non-device alternate is given this profile's document and written first, so its body
        ' comes before the dictionary that refers to it.
        If Not _alternate Is Nothing AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceGray" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceCMYK" Then
            _alternate.pdf4net_symbol00006(Me.document)
            _alternate.pdf4net_symbol00003(outputStream, counter)
        End If

        MyBase.pdf4net_symbol00003(outputStream, counter)

        ' The bytes are transformed using the security manager, this object's number and
        ' generation 0. /Length below is measured on the transformed array, so it matches what is
        ' actually written even if the size differs from _data.
        Dim newStreamData As Byte() = _data
        If Not newStreamData Is Nothing Then
            newStreamData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(Me.document.SecurityManager, CInt(objectID), 0, _data)
        End If

        Dim s As New System.Text.StringBuilder
        ' For objectID 12 and _components 3, this produces "12 0 obj", "<<" and "/N 3" as
        ' LF-terminated lines.
        s.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10) & "/N {1}" & ChrW(10), objectID, _components)

        If Not _alternate Is Nothing Then
            ' Device names are written as, for example, "/Alternate /DeviceRGB"; any other
            ' alternate is written as "/Alternate n 0 R", using the alternate's object number.
            If _alternate.pdf4net_symbol00001() = "/DeviceGray" OrElse _alternate.pdf4net_symbol00001() = "/DeviceRGB" OrElse _alternate.pdf4net_symbol00001() = "/DeviceCMYK" Then
                s.AppendFormat("/Alternate {0}" & ChrW(10), _alternate.pdf4net_symbol00001())
            Else
                s.AppendFormat("/Alternate {0} 0 R" & ChrW(10), DirectCast(_alternate, PDFBaseObject).pdf4net_symbol00001())
            End If
        End If
        If _range <> "" Then
            s.AppendFormat("/Range {0}" & ChrW(10), _range)
        End If

        If _filter <> "" Then
            s.AppendFormat("/Filter {0}" & ChrW(10), _filter)
        End If


        ' Null data produces no /Length key and an empty body between "stream" and "endstream".
        If Not newStreamData Is Nothing Then
            s.AppendFormat("/Length {0}" & ChrW(10), newStreamData.Length)
        End If

        s.Append(">>" & ChrW(10) & "stream" & ChrW(10))

        writeStringToStream(outputStream, s.ToString)
        If Not newStreamData Is Nothing Then
            outputStream.Write(newStreamData, 0, newStreamData.Length)
        End If
        writeStringToStream(outputStream, ChrW(10) & "endstream" & ChrW(10) & "endobj" & ChrW(10))

    End Sub


    ''' <summary>
    ''' Forwards to a non-device alternate before calling the base, in the same order as the write
    ''' path.
    ''' </summary>
    Friend Overrides Sub pdf4net_symbol00004(ByVal outputStream As IO.Stream)
        If Not _alternate Is Nothing AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceGray" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceCMYK" Then
            _alternate.pdf4net_symbol00004(outputStream)
        End If
        MyBase.pdf4net_symbol00004(outputStream)
    End Sub

    ''' <summary>
    ''' Returns the number of dependent objects this profile adds. The result is 1 plus the
    ''' alternate's own count when the alternate is a non-device object and dua(guid) is False, and
    ''' 0 otherwise. For example, an alternate with no dependents of its own gives 1. The base
    ''' call's result is not added.
    ''' </summary>
    Friend Overrides Function pdf4net_symbol00005(ByVal guid As Guid) As Integer
        MyBase.pdf4net_symbol00005(guid)
        Dim numberOfObj As Integer = 0
        If Not _alternate Is Nothing AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceGray" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceCMYK" AndAlso _alternate.dua(guid) = False Then
            numberOfObj += 1
            numberOfObj += _alternate.pdf4net_symbol00005(guid)
        End If
        isObjectCounted = True

        Return numberOfObj
    End Function

    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)
        ' Only a non-device alternate receives the first-page id, and only after the base call.
        If Not _alternate Is Nothing AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceGray" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceCMYK" Then
            _alternate.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    ''' <summary>
    ''' The shared ByRef counter goes to a non-device alternate before this object's base call, so
    ''' the alternate is handled first during numbering.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If Not _alternate Is Nothing AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceGray" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceCMYK" Then
            _alternate.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
    End Sub

    ''' <summary>
    ''' Session-based write. It is skipped when this document's save session has already saved the
    ''' object. Otherwise it saves the alternate, writes the same text as the other path, and
    ''' reports the byte size to the document.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As IO.Stream)
        If Me.IsSaved(doc.pdf4net_symbol00001()) Then
            Exit Sub
        End If

        If Not _alternate Is Nothing AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceGray" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceRGB" AndAlso _alternate.pdf4net_symbol00001() <> "/DeviceCMYK" Then
            _alternate.SaveObject(doc, pdfStream)
        End If

        MyBase.SaveObject(doc, pdfStream)
        Dim newStreamData As Byte() = _data
        If Not newStreamData Is Nothing Then
            ' Uses the passed document's security manager rather than Me.document.
            newStreamData = Global.pdf4net_symbol00001.pdf4net_symbol00009.pdf4net_symbol00001(doc.SecurityManager, CInt(objectID), 0, _data)
        End If

        Dim s As New System.Text.StringBuilder
        s.AppendFormat("{0} 0 obj" & ChrW(10) & "<<" & ChrW(10) & "/N {1}" & ChrW(10), objectID, _components)

        If Not _alternate Is Nothing Then
            If _alternate.pdf4net_symbol00001() = "/DeviceGray" OrElse _alternate.pdf4net_symbol00001() = "/DeviceRGB" OrElse _alternate.pdf4net_symbol00001() = "/DeviceCMYK" Then
                s.AppendFormat("/Alternate {0}" & ChrW(10), _alternate.pdf4net_symbol00001())
            Else
                s.AppendFormat("/Alternate {0} 0 R" & ChrW(10), DirectCast(_alternate, PDFBaseObject).pdf4net_symbol00001())
            End If

        End If
        If _range <> "" Then
            s.AppendFormat("/Range {0}" & ChrW(10), _range)
        End If
        If _filter <> "" Then
            s.AppendFormat("/Filter {0}" & ChrW(10), _filter)
        End If

        If Not newStreamData Is Nothing Then
            s.AppendFormat("/Length {0}" & ChrW(10), newStreamData.Length)
        End If

        s.Append(">>" & ChrW(10) & "stream" & ChrW(10))
        ' The positions taken around the write give the size recorded for objectID; for example,
        ' 2048 before and 2310 after records 262. pdfStream must support Position.
        Dim currentPosition As Long = pdfStream.Position
        WriteObjectToStream(pdfStream, s)
        If Not newStreamData Is Nothing Then
            pdfStream.Write(newStreamData, 0, newStreamData.Length)
        End If

        WriteObjectToStream(pdfStream, ChrW(10) & "endstream" & ChrW(10) & "endobj" & ChrW(10))

        Dim afterPosition As Long = pdfStream.Position()

        doc.pdf4net_symbol00001(objectID, afterPosition - currentPosition)

    End Sub

    ''' <summary>
    ''' Builds an in-memory stream object with the same dictionary entries instead of writing text.
    ''' A non-device alternate is stored as whatever ecf() returns, not as "n 0 R" text.
    ''' </summary>
    Friend Function CreateStream() As Global.pdf4net_symbol000051.pdf4net_symbol00008
        Dim stream As New Global.pdf4net_symbol000051.pdf4net_symbol00008
        If Not _alternate Is Nothing Then
            If _alternate.pdf4net_symbol00001() = "/DeviceGray" OrElse _alternate.pdf4net_symbol00001() = "/DeviceRGB" OrElse _alternate.pdf4net_symbol00001() = "/DeviceCMYK" Then

                stream.pdf4net_symbol00004().ebv("/Alternate", _alternate.pdf4net_symbol00001())
            Else
                stream.pdf4net_symbol00004().aof()("/Alternate") = _alternate.ecf()
            End If

        End If
        If _components <> -1 Then
            stream.pdf4net_symbol00004().ebt("/N", _components)
        End If
        If _filter <> "" Then
            ' A filter that starts with "[" after any leading spaces is parsed from its ASCII
            ' bytes by efx. Each returned item becomes its own array element, built from its
            ' string form. Any other filter text is stored as one /Filter value.
            If _filter.TrimStart().StartsWith("[") Then
                Dim filterArray As New Global.pdf4net_symbol000051.pdf4net_symbol00005
                Dim filterList As ArrayList = Global.pdf4net_symbol000011.pdf4net_symbol00002.efx(System.Text.Encoding.ASCII.GetBytes(_filter))
                For i As Integer = 0 To filterList.Count - 1
                    filterArray.pdf4net_symbol00002().Add(New Global.pdf4net_symbol000041.pdf4net_symbol000061(filterList(i).ToString))
                Next
                stream.pdf4net_symbol00004().aof()("/Filter") = filterArray
            Else
                stream.pdf4net_symbol00004().ebv("/Filter", _filter)
            End If
        End If

        ' The bytes are attached as they are. Unlike the write paths, no security manager step is
        ' applied here.
        stream.pdf4net_symbol00004(_data)

        Return stream
    End Function

End Class

End Namespace
