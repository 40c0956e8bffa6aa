' Builds the PDF text for a color space description and writes it to a stream, or turns it into an
' in-memory PDFName or PDFArray, choosing every branch by an exact match on ColorSpaceName. There
' are two save paths. SaveObject(Stream, ByRef Integer) numbers objects as it writes them.
' SaveObject(PDFDocument, Stream) uses the ObjectID set earlier by AssignObjectID and records each
' written length in the document's xref. compileObject, calculateStreamLength,
' AssignObjectToFirstPage and AssignObjectID walk the same dependents: the base color space, ICC
' profile, lookup table stream and Ranges function. Device base spaces are written inline by name,
' so these walks skip them. Dependents are saved before this object's text is written, because the
' "n 0 R" references need their ObjectIDs.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Functions
Imports GARSALIX.Components.PDF4NET.PDFTypes

Namespace GARSALIX.Components.PDF4NET.PDFFile
    ''' <summary>
    ''' Represents a PDFColorSpace object.
    ''' </summary>
    ''' <remarks>Class used to describe color spaces in PDF documents.</remarks>
    Friend Class PDFColorSpace
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject

        ''' <summary>
        ''' Family name including the leading slash, for example "/DeviceRGB". Every method compares
        ''' it with exact, case-sensitive string equality, so a name without the slash matches no
        ''' branch and produces a bare array.
        ''' </summary>
        Public Property ColorSpaceName() As String
            Get
                Return Me.m_ColorSpaceName
            End Get
            Set(ByVal value As String)
                Me.m_ColorSpaceName = value
            End Set
        End Property
        Private m_ColorSpaceName As String = ""

        ''' <summary>
        ''' Text written right after the family name. A non-empty value stops "/DeviceX" or
        ''' "/Pattern" from taking the bare-name path. For Cal/Lab/Pattern without a base,
        ''' toPDFObject parses it as a dictionary. For Separation/DeviceN it is written verbatim, or
        ''' wrapped in a PDFName in toPDFObject.
        ''' </summary>
        Public Property ColorSpaceBW() As String
            Get
                Return Me.m_ColorSpaceBW
            End Get
            Set(ByVal value As String)
                Me.m_ColorSpaceBW = value
            End Set
        End Property
        Private m_ColorSpaceBW As String = ""

        Public Property ColorSpaceBB() As String
            Get
                Return Me.m_ColorSpaceBB
            End Get
            Set(ByVal value As String)
                Me.m_ColorSpaceBB = value
            End Set
        End Property
        Private m_ColorSpaceBB As String = ""

        ''' <summary>
        ''' Nested color space. For Indexed, Separation and DeviceN, a base named DeviceGray,
        ''' DeviceRGB or DeviceCMYK is emitted inline as its name. Any other base is saved as its
        ''' own object and referenced. For Cal/Lab/Pattern, any non-Nothing base is saved and
        ''' referenced.
        ''' </summary>
        Public Property BaseColorSpace() As PDFColorSpace
            Get
                Return Me.m_BaseColorSpace
            End Get
            Set(ByVal value As PDFColorSpace)
                Me.m_BaseColorSpace = value
            End Set
        End Property
        Private m_BaseColorSpace As PDFColorSpace

        ''' <summary>
        ''' Written verbatim by the Indexed branches, so an Indexed space saved without setting it
        ''' emits the default -1.
        ''' </summary>
        Public Property HiVal() As Integer = -1

        ''' <summary>
        ''' Stream form of the Indexed lookup data. Both save paths write it as a separate object
        ''' followed by a reference. toPDFObject decodes it and embeds it inline as a string.
        ''' </summary>
        Public Property LookupTable() As PDFStream
            Get
                Return Me.m_LookupTable
            End Get
            Set(ByVal value As PDFStream)
                Me.m_LookupTable = value
            End Set
        End Property
        Private m_LookupTable As PDFStream

        ''' <summary>
        ''' Byte form of the Indexed lookup data, written inline. If both this and LookupTable are
        ''' set, both are emitted, the inline string first.
        ''' </summary>
        Public Property LookupTableName() As Byte()
            Get
                Return Me.m_LookupTableName
            End Get
            Set(ByVal value As Byte())
                Me.m_LookupTableName = value
            End Set
        End Property
        Private m_LookupTableName As Byte()

        ''' <summary>
        ''' Function used by Separation and DeviceN. It is saved as its own object and referenced
        ''' after the base space.
        ''' </summary>
        Public Property Ranges() As PDFFunction
            Get
                Return Me.m_Ranges
            End Get
            Set(ByVal value As PDFFunction)
                Me.m_Ranges = value
            End Set
        End Property
        Private m_Ranges As PDFFunction

        Public Property ICCProfile() As PDFICCProfile
            Get
                Return Me.m_ICCProfile
            End Get
            Set(ByVal value As PDFICCProfile)
                Me.m_ICCProfile = value
            End Set
        End Property
        Private m_ICCProfile As PDFICCProfile

        Public Property Attributes() As Hashtable
            Get
                Return Me.m_Attributes
            End Get
            Set(ByVal value As Hashtable)
                Me.m_Attributes = value
            End Set
        End Property
        Private m_Attributes As Hashtable

        ''' <summary>
        ''' Numbering save path. objID is a shared running counter passed ByRef into each
        ''' dependent's SaveObject, so it may have advanced by the time this object's header is
        ''' built. Saving again to the same stream returns at once, but a different stream causes a
        ''' full rewrite.
        ''' </summary>
        Friend Overrides Sub SaveObject(ByVal objStream As Stream, ByRef objID As Integer)
            ' Can't save an object that was saved earlier
            If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is objStream Then Return

            ' Set before any dependency is saved; the /Indexed branch sets it again once its
            ' dependencies are saved, since the lookup table encryption and the header inserted at
            ' the end both read this number.
            Me.ObjectID = objID

            ' The builder collects this object's body. The stream receives nothing from this
            ' object until every dependent has written itself, so dependents appear earlier in the
            ' file.
            Dim strBuilder As New StringBuilder()
            ' If it is a simple DeviceX color space, no need to use a W 0 scheme
            If (Me.ColorSpaceName = "/DeviceGray" OrElse Me.ColorSpaceName = "/DeviceRGB" OrElse Me.ColorSpaceName = "/DeviceCMYK" OrElse Me.ColorSpaceName = "/Pattern") AndAlso Me.ColorSpaceBW = "" Then
                ' Bare-name form, for example objID 12 and "/DeviceRGB" give "12 0 obj",
                ' "/DeviceRGB", "endobj", each on its own line. "/Pattern" lands here only while
                ' ColorSpaceBW is empty.
                strBuilder.AppendFormat("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, objID, Me.ColorSpaceName)
                MyBase.SaveObject(objStream, objID)
                Me.WriteStringToStream(objStream, strBuilder.ToString())
                Return
            End If

            ' The array form is started without its object number. The number is prefixed once
            ' dependents are saved. For example, an Indexed space over DeviceRGB with HiVal 255
            ' and lookup stream 14 yields "[/Indexed /DeviceRGB 255 14 0 R]".
            strBuilder.AppendFormat(" 0 obj" & vbLf & "[{0} ", Me.ColorSpaceName)

            ' Cal/Lab/Pattern: a base space is saved first and referenced. Without one,
            ' ColorSpaceBW is appended raw, so it must already be valid PDF syntax such as a
            ' dictionary.
            If Me.ColorSpaceName = "/CalGray" OrElse Me.ColorSpaceName = "/CalRGB" OrElse Me.ColorSpaceName = "/Lab" OrElse Me.ColorSpaceName = "/Pattern" Then
                If Me.m_BaseColorSpace IsNot Nothing Then
                    Me.m_BaseColorSpace.ParentDocument = Me.document
                    Me.m_BaseColorSpace.SaveObject(objStream, objID)
                    strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                Else
                    strBuilder.AppendFormat("{0}", Me.ColorSpaceBW)
                End If
            End If
            ' This branch expects ICCProfile to be set, since it is used with no Nothing check.
            ' The profile is written before this object so its ObjectID is known for the
            ' reference.
            If Me.ColorSpaceName = "/ICCBased" Then
                Me.m_ICCProfile.ParentDocument = Me.document
                Me.m_ICCProfile.SaveObject(objStream, objID)
                strBuilder.AppendFormat("{0} 0 R", CType(Me.m_ICCProfile, PDFBaseObject).ObjectID)
            End If
            ' Indexed array order is base space, then HiVal, then lookup data. That order matches
            ' the operand order the Indexed color space uses.
            If Me.ColorSpaceName = "/Indexed" Then
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        strBuilder.AppendFormat("{0} ", Me.m_BaseColorSpace.ColorSpaceName)
                    Else
                        Me.m_BaseColorSpace.ParentDocument = Me.document
                        Me.m_BaseColorSpace.SaveObject(objStream, objID)
                        strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                    End If
                End If

                strBuilder.AppendFormat("{0} ", Me.HiVal)
                If Me.m_LookupTable IsNot Nothing Then
                    Me.m_LookupTable.ParentDocument = Me.document
                    Me.m_LookupTable.SaveObject(objStream, objID)
                End If
                ' Every dependency is saved by now, so objID holds the number this object is
                ' written under.
                Me.ObjectID = objID
                ' The bytes are encrypted with this object's number and generation 0, which is why
                ' the ObjectID refresh above comes first. Each "<" in the result is followed by
                ' CRLF before the text is appended.
                If Me.m_LookupTableName IsNot Nothing Then
                    Dim lookupString As String = CryptoManager.Encrypt(Me.document.SecurityManager, CInt(Me.ObjectID), 0, Me.m_LookupTableName)
                    lookupString = lookupString.Replace("<", "<" & vbCrLf)
                    strBuilder.AppendFormat("{0}", lookupString)
                End If
                ' The lookup reference comes after any inline string. When only LookupTable is
                ' set, the array ends with "n 0 R".
                If Me.m_LookupTable IsNot Nothing Then
                    strBuilder.AppendFormat("{0} 0 R", CType(Me.m_LookupTable, PDFBaseObject).ObjectID)
                End If
            End If
            ' Separation layout is ColorSpaceBW, then the base space (a name, or a saved object
            ' referenced), then the Ranges function reference, for example "[/Separation
            ' <ColorSpaceBW> /DeviceCMYK 20 0 R]".
            If Me.ColorSpaceName = "/Separation" Then
                strBuilder.AppendFormat("{0} ", Me.ColorSpaceBW)
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        strBuilder.AppendFormat("{0} ", Me.m_BaseColorSpace.ColorSpaceName)
                    Else
                        Me.m_BaseColorSpace.ParentDocument = Me.document
                        Me.m_BaseColorSpace.SaveObject(objStream, objID)
                        strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.ParentDocument = Me.document
                    Me.Ranges.SaveObject(objStream, objID)
                    strBuilder.AppendFormat("{0} 0 R", CType(Me.Ranges, PDFBaseObject).ObjectID)
                End If
            End If
            ' DeviceN uses exactly the same layout and saving order as Separation.
            If Me.ColorSpaceName = "/DeviceN" Then
                strBuilder.AppendFormat("{0} ", Me.ColorSpaceBW)
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        strBuilder.AppendFormat("{0} ", Me.m_BaseColorSpace.ColorSpaceName)
                    Else
                        Me.m_BaseColorSpace.ParentDocument = Me.document
                        Me.m_BaseColorSpace.SaveObject(objStream, objID)
                        strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.ParentDocument = Me.document
                    Me.Ranges.SaveObject(objStream, objID)
                    strBuilder.AppendFormat("{0} 0 R", CType(Me.Ranges, PDFBaseObject).ObjectID)
                End If
            End If

            ' Closes the array opened in the header text and ends the indirect object.
            strBuilder.Append("]" & vbLf & "endobj" & vbLf)

            ' The base-class call receives objID after dependents may have advanced it. The header
            ' number comes from Me.ObjectID: ObjectID 14 turns the builder into "14 0 obj"
            ' followed by the array text.
            MyBase.SaveObject(objStream, objID)
            strBuilder.Insert(0, Me.ObjectID)
            Me.WriteStringToStream(objStream, strBuilder.ToString())
        End Sub

        ''' <summary>
        ''' Walks dependents before this object's own base-class compile, so nested objects are
        ''' compiled first. Device base spaces are skipped because they are written inline. Of the
        ''' Cal/Lab/Pattern group, only /Pattern with a base recurses here.
        ''' </summary>
        Friend Overrides Sub compileObject(ByVal objStream As Stream)
            If Me.ColorSpaceName = "/Pattern" AndAlso Me.m_BaseColorSpace IsNot Nothing Then
                ' it's based on an underlying color space
                If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                    Me.m_BaseColorSpace.compileObject(objStream)
                End If
            End If
            ' Like the save paths, this expects ICCProfile to be set whenever the name is
            ' "/ICCBased".
            If Me.ColorSpaceName = "/ICCBased" Then
                ' it's based on an ICC profile
                Me.m_ICCProfile.compileObject(objStream)
            End If
            If Me.ColorSpaceName = "/Indexed" Then
                ' it's based on a base color space, a hival and a lookup table
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.compileObject(objStream)
                    End If
                End If
                If Me.m_LookupTable IsNot Nothing Then
                    Me.m_LookupTable.compileObject(objStream)
                End If
            End If
            If Me.ColorSpaceName = "/Separation" Then
                ' it's based on a tint transformation function applied to a color space
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.compileObject(objStream)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.compileObject(objStream)
                End If
            End If
            If Me.ColorSpaceName = "/DeviceN" Then
                ' the same as for separation
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.compileObject(objStream)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.compileObject(objStream)
                End If
            End If
            MyBase.compileObject(objStream)
        End Sub

        ''' <summary>
        ''' Adds up the sizes of dependents not yet counted under objectGuid. Each such dependent
        ''' adds 1 plus its own size; Ranges reports size through getBytesLength instead. The
        ''' base-class result is discarded, so the return value covers dependents only. Example: an
        ''' Indexed space whose non-device base returns 3 and whose lookup table returns 2 gives
        ''' 1+3+1+2 = 7.
        ''' </summary>
        Friend Overrides Function calculateStreamLength(ByVal objectGuid As Guid) As Integer
            MyBase.calculateStreamLength(objectGuid)
            Dim length As Integer = 0
            If Me.ColorSpaceName = "/ICCBased" Then
                ' it's based on an ICC profile
                If Not Me.m_ICCProfile.contains(objectGuid) Then
                    length = length + 1
                    length = length + Me.m_ICCProfile.calculateStreamLength(objectGuid)
                End If
            End If
            If Me.ColorSpaceName = "/Indexed" Then
                ' it's based on a base color space, a hival and a lookup table
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") AndAlso Not Me.m_BaseColorSpace.contains(objectGuid) Then
                        length = length + 1
                        length = length + Me.m_BaseColorSpace.calculateStreamLength(objectGuid)
                    End If
                End If
                If Me.m_LookupTable IsNot Nothing Then
                    If Not Me.m_LookupTable.contains(objectGuid) Then
                        length = length + 1
                        length = length + Me.m_LookupTable.calculateStreamLength(objectGuid)
                    End If
                End If
            End If
            If Me.ColorSpaceName = "/Separation" Then
                ' it's based on a tint transformation function applied to a color space
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") AndAlso Not Me.m_BaseColorSpace.contains(objectGuid) Then
                        length = length + 1
                        length = length + Me.m_BaseColorSpace.calculateStreamLength(objectGuid)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    If Not Me.Ranges.contains(objectGuid) Then
                        length = length + 1
                        length = length + Me.Ranges.getBytesLength(objectGuid)
                    End If
                End If
            End If
            If Me.ColorSpaceName = "/DeviceN" Then
                ' the same as for separation
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") AndAlso Not Me.m_BaseColorSpace.contains(objectGuid) Then
                        length = length + 1
                        length = length + Me.m_BaseColorSpace.calculateStreamLength(objectGuid)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    If Not Me.Ranges.contains(objectGuid) Then
                        length = length + 1
                        length = length + Me.Ranges.getBytesLength(objectGuid)
                    End If
                End If
            End If
            ' Marks this object counted, for callers that check the flag.
            Me.isObjectCounted = True
            Return length
        End Function

        ''' <summary>
        ''' Base-class assignment runs first, then the call is passed to each dependent selected by
        ''' ColorSpaceName. Device base spaces are skipped because they never become separate
        ''' objects.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
            MyBase.AssignObjectToFirstPage(firstPageID)

            If Me.ColorSpaceName = "/ICCBased" Then
                ' it's based on an ICC profile
                Me.m_ICCProfile.AssignObjectToFirstPage(firstPageID)
            End If
            If Me.ColorSpaceName = "/Indexed" Then
                ' it's based on a base color space, a hival and a lookup table
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.AssignObjectToFirstPage(firstPageID)
                    End If
                End If
                If Me.m_LookupTable IsNot Nothing Then
                    Me.m_LookupTable.AssignObjectToFirstPage(firstPageID)
                End If
            End If
            If Me.ColorSpaceName = "/Separation" Then
                ' it's based on a tint transformation function applied to a color space
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.AssignObjectToFirstPage(firstPageID)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.AssignObjectToFirstPage(firstPageID)
                End If
            End If
            If Me.ColorSpaceName = "/DeviceN" Then
                ' the same as for separation
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.AssignObjectToFirstPage(firstPageID)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.AssignObjectToFirstPage(firstPageID)
                End If
            End If
        End Sub

        ''' <summary>
        ''' pdfObjectID is a shared counter passed ByRef. Every dependent gets its chance to take a
        ''' number before MyBase.AssignObjectID is called for this object. These numbers are what
        ''' SaveObject(PDFDocument, Stream) later writes into "n 0 R" references.
        ''' </summary>
        Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
            ' assign an objectd ID
            If Me.ColorSpaceName = "/CalGray" OrElse Me.ColorSpaceName = "/CalRGB" OrElse Me.ColorSpaceName = "/Lab" OrElse Me.ColorSpaceName = "/Pattern" Then
                ' it's based on a base color space, is can also be a simple name
                If Me.m_BaseColorSpace IsNot Nothing Then
                    ' Unlike the other families, any Cal/Lab/Pattern base is numbered whatever its
                    ' name. This matches both save paths, which always write such a base as a
                    ' referenced object.
                    Me.m_BaseColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            End If
            If Me.ColorSpaceName = "/ICCBased" Then
                ' it's based on an ICC profile
                Me.m_ICCProfile.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
            If Me.ColorSpaceName = "/Indexed" Then
                ' it's based on a base color space, a hival and a lookup table
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                End If
                If Me.m_LookupTable IsNot Nothing Then
                    Me.m_LookupTable.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            End If
            If Me.ColorSpaceName = "/Separation" Then
                ' it's based on a tint transformation function applied to a color space
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            End If
            If Me.ColorSpaceName = "/DeviceN" Then
                ' the same as for separation
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB") AndAlso Not (Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK") Then
                        Me.m_BaseColorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
                End If
            End If
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End Sub

        ''' <summary>
        ''' Session-based save path: IsSaved keyed on the document's SaveSessionGUID makes repeat
        ''' calls within one save a no-op. The header number is known up front because
        ''' AssignObjectID has already run.
        ''' </summary>
        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If Me.IsSaved(doc.SaveSessionGUID) Then
                Return
            End If

            Dim strBuilder As New StringBuilder()
            ' If it is a simple DeviceX color space, no need to use a W 0 scheme
            If (Me.ColorSpaceName = "/DeviceGray" OrElse Me.ColorSpaceName = "/DeviceRGB" OrElse Me.ColorSpaceName = "/DeviceCMYK" OrElse Me.ColorSpaceName = "/Pattern") AndAlso Me.ColorSpaceBW = "" Then
                ' Same bare-name form as the numbering path, but numbered from ObjectID, for
                ' example "7 0 obj", "/DeviceGray", "endobj".
                strBuilder.AppendFormat("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, Me.ObjectID, Me.ColorSpaceName)
                MyBase.SaveObject(doc, pdfStream)
                ' The stream position is taken before and after the write. The difference is the
                ' object's byte length; for example 1000 then 1032 records 32 for this ObjectID.
                Dim lastPos As Long = pdfStream.Position
                Me.WriteObjectToStream(pdfStream, strBuilder)
                Dim currentPos As Long = pdfStream.Position

                doc.UpdateXrefEntryLength(Me.ObjectID, currentPos - lastPos)
                Return
            End If
            ' The header is complete from the start here, so, unlike the numbering path, nothing
            ' is inserted afterwards.
            strBuilder.AppendFormat("{0} 0 obj" & vbLf & "[{1} ", Me.ObjectID, Me.ColorSpaceName)

            If Me.ColorSpaceName = "/CalGray" OrElse Me.ColorSpaceName = "/CalRGB" OrElse Me.ColorSpaceName = "/Lab" OrElse Me.ColorSpaceName = "/Pattern" Then
                If Me.m_BaseColorSpace IsNot Nothing Then
                    ' Dependents write straight to pdfStream during this call. They therefore land
                    ' before this object, whose text stays in the builder until the end.
                    Me.m_BaseColorSpace.SaveObject(doc, pdfStream)
                    strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                Else
                    strBuilder.AppendFormat("{0}", Me.ColorSpaceBW)
                End If
            End If
            If Me.ColorSpaceName = "/ICCBased" Then
                Me.m_ICCProfile.SaveObject(doc, pdfStream)
                strBuilder.AppendFormat("{0} 0 R", CType(Me.m_ICCProfile, PDFBaseObject).ObjectID)
            End If
            If Me.ColorSpaceName = "/Indexed" Then
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        strBuilder.AppendFormat("{0} ", Me.m_BaseColorSpace.ColorSpaceName)
                    Else
                        Me.m_BaseColorSpace.SaveObject(doc, pdfStream)
                        strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                    End If
                End If
                strBuilder.AppendFormat("{0} ", Me.HiVal)
                ' Encryption uses the ObjectID fixed earlier by AssignObjectID. Here the inline
                ' string is built before the lookup stream is saved, the reverse of the numbering
                ' path, which is possible because no renumbering happens in this path.
                If Me.m_LookupTableName IsNot Nothing Then
                    Dim lookupString As String = CryptoManager.Encrypt(doc.SecurityManager, CInt(Me.ObjectID), 0, Me.m_LookupTableName)
                    lookupString = lookupString.Replace("<", "<" & vbCrLf)
                    strBuilder.AppendFormat("{0}", lookupString)
                End If
                If Me.m_LookupTable IsNot Nothing Then
                    ' Saving the stream writes it out before this object's text. The reference
                    ' number is already fixed.
                    Me.m_LookupTable.SaveObject(doc, pdfStream)
                    strBuilder.AppendFormat("{0} 0 R", CType(Me.m_LookupTable, PDFBaseObject).ObjectID)
                End If
            End If
            If Me.ColorSpaceName = "/Separation" Then
                ' Separation and DeviceN produce the same text layout as in the numbering path.
                strBuilder.AppendFormat("{0} ", Me.ColorSpaceBW)
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        strBuilder.AppendFormat("{0} ", Me.m_BaseColorSpace.ColorSpaceName)
                    Else
                        Me.m_BaseColorSpace.SaveObject(doc, pdfStream)
                        strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.SaveObject(doc, pdfStream)
                    strBuilder.AppendFormat("{0} 0 R", CType(Me.Ranges, PDFBaseObject).ObjectID)
                End If
            End If
            If Me.ColorSpaceName = "/DeviceN" Then
                strBuilder.AppendFormat("{0} ", Me.ColorSpaceBW)
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        strBuilder.AppendFormat("{0} ", Me.m_BaseColorSpace.ColorSpaceName)
                    Else
                        Me.m_BaseColorSpace.SaveObject(doc, pdfStream)
                        strBuilder.AppendFormat("{0} 0 R ", CType(Me.m_BaseColorSpace, PDFBaseObject).ObjectID)
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    Me.Ranges.SaveObject(doc, pdfStream)
                    strBuilder.AppendFormat("{0} 0 R", CType(Me.Ranges, PDFBaseObject).ObjectID)
                End If
            End If

            ' Closes the array. Everything appended since the header becomes the body of this one
            ' indirect object.
            strBuilder.Append("]" & vbLf & "endobj" & vbLf)

            ' The base-class save runs before the measured write, so only this object's own text
            ' is counted in the xref length passed below.
            MyBase.SaveObject(doc, pdfStream)
            Dim lastPos2 As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, strBuilder)
            Dim currentPos2 As Long = pdfStream.Position

            doc.UpdateXrefEntryLength(Me.ObjectID, currentPos2 - lastPos2)
        End Sub

        ''' <summary>
        ''' Builds an in-memory PDF object rather than text. Device spaces and "/Pattern" with an
        ''' empty ColorSpaceBW become a single PDFName; everything else becomes an array whose first
        ''' item is the family name. Nested spaces recurse through their own toPDFObject.
        ''' </summary>
        Friend Function toPDFObject() As PDFObject
            ' If it is a simple DeviceX color space, no need to use an array
            If Me.ColorSpaceName = "/DeviceGray" OrElse Me.ColorSpaceName = "/DeviceRGB" OrElse Me.ColorSpaceName = "/DeviceCMYK" OrElse Me.ColorSpaceName = "/Pattern" Then
                If Me.ColorSpaceBW = "" Then
                    Return New PDFName(Me.ColorSpaceName)
                End If
            End If

            ' It is an array object containing a name and values
            Dim colorSpaceArray As New PDFArray()
            colorSpaceArray.Items.Add(New PDFName(Me.ColorSpaceName))

            ' With a base space, its object is appended. Otherwise ColorSpaceBW is parsed. If that
            ' text is not a dictionary, the array holds only the family name.
            If Me.ColorSpaceName = "/CalGray" OrElse Me.ColorSpaceName = "/CalRGB" OrElse Me.ColorSpaceName = "/Lab" OrElse Me.ColorSpaceName = "/Pattern" Then
                ' it's based on a base color space, is can also be a simple name
                If Me.m_BaseColorSpace IsNot Nothing Then
                    colorSpaceArray.Items.Add(m_BaseColorSpace.toPDFObject())
                Else
                    ' The text is read as ASCII bytes because the parser works on raw PDF bytes.
                    Dim buf As Byte() = Encoding.ASCII.GetBytes(Me.ColorSpaceBW)
                    If PDFParser.getPDFTypeFromBytes(buf) = PDFObjectType.Dictionary Then
                        Dim cs As PDFDictionary = PDFParser.toPDFDictionary(buf, Nothing)
                        ' Only the keys copied below reach the new dictionary; any other key in
                        ' ColorSpaceBW is dropped.
                        Dim xobj As New PDFObjectDictionary()
                        ' CalGray keeps WhitePoint and BlackPoint as float arrays, and Gamma as a
                        ' single number.
                        If Me.ColorSpaceName = "/CalGray" Then
                            ' WhitePoint 
                            Dim valueBytes As Byte() = cs.getPairValue("/WhitePoint")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/WhitePoint", r)
                            End If
                            ' BlackPoint 
                            valueBytes = cs.getPairValue("/BlackPoint")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/BlackPoint", r)
                            End If
                            ' Gamma
                            valueBytes = cs.getPairValue("/Gamma")
                            If valueBytes IsNot Nothing Then
                                ' Parsing uses the invariant culture, so a value such as "2.2"
                                ' reads the same whatever the machine's locale. Text that is not a
                                ' number makes Single.Parse throw.
                                Dim gamma As Single = Single.Parse(Encoding.ASCII.GetString(valueBytes), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
                                xobj.AddNumeric("/Gamma", gamma)
                            End If
                        End If
                        ' CalRGB keeps WhitePoint, BlackPoint and Matrix, and reads Gamma as a
                        ' float array rather than the single number used for CalGray.
                        If Me.ColorSpaceName = "/CalRGB" Then
                            Dim valueBytes As Byte() = cs.getPairValue("/WhitePoint")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/WhitePoint", r)
                            End If
                            valueBytes = cs.getPairValue("/BlackPoint")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/BlackPoint", r)
                            End If
                            valueBytes = cs.getPairValue("/Matrix")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/Matrix", r)
                            End If
                            valueBytes = cs.getPairValue("/Gamma")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/Gamma", r)
                            End If
                        End If
                        ' Lab keeps WhitePoint, BlackPoint and Range; it has no Gamma or Matrix.
                        If Me.ColorSpaceName = "/Lab" Then
                            Dim valueBytes As Byte() = cs.getPairValue("/WhitePoint")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/WhitePoint", r)
                            End If
                            valueBytes = cs.getPairValue("/BlackPoint")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/BlackPoint", r)
                            End If
                            valueBytes = cs.getPairValue("/Range")
                            If valueBytes IsNot Nothing Then
                                Dim r() As Single = PDFParser.getFloatArray(valueBytes)
                                xobj.Add("/Range", r)
                            End If
                        End If

                        ' Added even when none of the keys were found, giving an empty dictionary
                        ' after the family name.
                        colorSpaceArray.Items.Add(CType(xobj, PDFObject))
                    End If
                End If
            End If
            ' Uses the profile's own object form, which again requires ICCProfile to be set.
            If Me.ColorSpaceName = "/ICCBased" Then
                ' it's based on an ICC profile
                colorSpaceArray.Items.Add(CType(Me.m_ICCProfile.toPDFObject(), PDFObject))
            End If
            ' Here both lookup forms are embedded inline as strings. The byte form is used as is,
            ' with no CryptoManager.Encrypt call. The stream form is first decoded through its
            ' filters.
            If Me.ColorSpaceName = "/Indexed" Then
                ' it's based on a base color space, a hival and a lookup table
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        colorSpaceArray.Items.Add(New PDFName(Me.m_BaseColorSpace.ColorSpaceName))
                    Else
                        colorSpaceArray.Items.Add(Me.m_BaseColorSpace.toPDFObject())
                    End If
                End If
                ' HiVal is stored as a double-valued numeric, so the default -1 becomes -1.0 when
                ' unset.
                colorSpaceArray.Items.Add(New PDFNumeric(CDbl(Me.HiVal)))
                If Me.m_LookupTableName IsNot Nothing Then
                    Dim lookupString As New PDFString()
                    lookupString.FromByteArray(Me.m_LookupTableName)
                    colorSpaceArray.Items.Add(lookupString)
                End If
                If Me.m_LookupTable IsNot Nothing Then
                    Dim lookupString As New PDFString()
                    ' DecodeStream applies the table's filters to its raw data, so the embedded
                    ' string holds the decoded table.
                    lookupString.FromByteArray(CryptoManager.DecodeStream(Me.m_LookupTable.Data, Me.m_LookupTable.Filters))
                    colorSpaceArray.Items.Add(lookupString)
                End If
            End If
            ' For Separation, ColorSpaceBW becomes a PDFName. It must therefore be name text such
            ' as "/Name", not a dictionary.
            If Me.ColorSpaceName = "/Separation" Then
                ' it's based on a tint transformation function applied to a color space
                colorSpaceArray.Items.Add(New PDFName(Me.ColorSpaceBW))
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        colorSpaceArray.Items.Add(New PDFName(Me.m_BaseColorSpace.ColorSpaceName))
                    Else
                        colorSpaceArray.Items.Add(Me.m_BaseColorSpace.toPDFObject())
                    End If
                End If
                ' The function contributes its own object form after the base space, keeping the
                ' same order as the save paths.
                If Me.Ranges IsNot Nothing Then
                    colorSpaceArray.Items.Add(CType(Me.Ranges.toPDFObject(), PDFObject))
                End If
            End If
            ' DeviceN builds the same items, in the same order, as Separation.
            If Me.ColorSpaceName = "/DeviceN" Then
                ' the same as for separation
                colorSpaceArray.Items.Add(New PDFName(Me.ColorSpaceBW))
                If Me.m_BaseColorSpace IsNot Nothing Then
                    If Me.m_BaseColorSpace.ColorSpaceName = "/DeviceGray" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceRGB" OrElse Me.m_BaseColorSpace.ColorSpaceName = "/DeviceCMYK" Then
                        colorSpaceArray.Items.Add(New PDFName(Me.m_BaseColorSpace.ColorSpaceName))
                    Else
                        colorSpaceArray.Items.Add(Me.m_BaseColorSpace.toPDFObject())
                    End If
                End If
                If Me.Ranges IsNot Nothing Then
                    colorSpaceArray.Items.Add(CType(Me.Ranges.toPDFObject(), PDFObject))
                End If
            End If
            ' The array always starts with the family name. Families not handled above return that
            ' one-item array.
            Return colorSpaceArray

        End Function

    End Class
End Namespace
