' Writes a form XObject to a PDF stream: it combines an optional imported page content,
' re-oriented by rotation and mirroring transforms, with drawing recorded on a PDFBasicCanvas,
' then writes the form stream and a separate resource dictionary object. There are two save paths.
' In the older path, SavePDFObject numbers objects from a running counter and SaveXRefEntry then
' writes xref entries in the same order. In the session path, AssignObjectID hands out numbers
' first and SaveObject writes the objects afterwards. Each path first reaches the dependencies
' (groups, canvas resources, fonts, images, patterns, graphics states, color spaces, imported
' objects) and then this object. The resource dictionary number is kept in resourcesID between
' calls.
Imports System.IO
Imports System.Text
Imports GARSALIX.Components.PDF4NET
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Graphics.Shapes
Imports GARSALIX.Components.PDF4NET.Graphics.ColorSpaces
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace pdf4net_symbol000031
''' <summary>
''' Owns the content and resources of one form XObject on behalf of a PDFFormXObject. It writes two
''' PDF objects: the form stream, and right after it a resource dictionary whose number is stored in
''' resourcesID.
''' </summary>
Friend Class FormXObjectContent
    Inherits PDFObject
    ''' <summary>
    ''' Resource name of the form, taken from the shared PDFObject name counter in the constructor
    ''' unless XObjectName replaces it.
    ''' </summary>
    Private objectName As String
    Private formXObject As PDFFormXObject
    ''' <summary>
    ''' When set, it is saved before the form, and its object number is written as the /Group entry
    ''' of the form dictionary.
    ''' </summary>
    Private transparencyGroup As Global.pdf4net_symbol000021.PDFTransparencyGroup
    ''' <summary>
    ''' When set, it is saved before the form, and its object number is written as the /OC entry of
    ''' the form dictionary.
    ''' </summary>
    Private objectGroup As Global.pdf4net_symbol00007.PDFOptionalContentGroup
    Private doc As PDFDocument
    ''' <summary>
    ''' Imported page content. When present, its BBox, size, rotation, commands and resource
    ''' dictionaries drive the form's stream and resources.
    ''' </summary>
    Friend importedContent As PDFImportedContent
    ''' <summary>
    ''' Bit flags tested with And, so X and Y mirroring can both be set at once. Mirroring only has
    ''' an effect when importedContent is present.
    ''' </summary>
    Private contentMirroring As PDFFile.ContentMirroring
    ''' <summary>
    ''' In this class it only takes part in AssignObjectToFirstPage. It is not written into the form
    ''' dictionary.
    ''' </summary>
    Private separationInfo As PDFSeparationInfo
    ''' <summary>
    ''' Like separationInfo, it is only forwarded to AssignObjectToFirstPage here.
    ''' </summary>
    Friend renderingIntent As Global.pdf4net_symbol00004.PDFRenderingIntent
    ''' <summary>
    ''' Object number of the separate resource dictionary. SavePDFObject sets it from the running
    ''' counter, and AssignObjectID sets it for SaveObject. Both form dictionaries reference it
    ''' through /Resources.
    ''' </summary>
    Private resourcesID As Integer
    ''' <summary>
    ''' Stream position where SavePDFObject began writing the resource dictionary. SaveXRefEntry
    ''' writes it as that object's xref offset, so it is only meaningful after SavePDFObject has run
    ''' on the same stream.
    ''' </summary>
    Private resourcesOffset As Integer
    ''' <summary>
    ''' Collects the fonts, XObjects, patterns, graphics states and color spaces drawn into the
    ''' form. Its reference lists fill the resource dictionary, and its content follows the imported
    ''' content in the stream.
    ''' </summary>
    Private canvas As PDFBasicCanvas

    ''' <summary>
    ''' Creates an empty form tied to its owner. Mirroring starts at NoMirroring, and no
    ''' transparency group, content group or imported content is set.
    ''' </summary>
    Public Sub New(ByVal formXObject As PDFFormXObject)
        ' Starts at -1. SaveObject writes objectID as the form's number, so AssignObjectID has to
        ' run in the same session before SaveObject.
        objectID = -1
        Me.formXObject = formXObject
        canvas = New PDFBasicCanvas(Me)
        contentMirroring = PDFFile.ContentMirroring.NoMirroring
        ' Each instance takes the next index from the shared counter, so two forms created in turn
        ' get different default names.
        objectName = "XObject_" & PDFObject.NextObjectNameIndex()
    End Sub

    Friend Property XObjectName() As String
        Get
            Return objectName
        End Get
        Set(ByVal value As String)
            objectName = value
        End Set
    End Property

    ''' <summary>
    ''' Both save methods overwrite the owner's Width and Height from the imported content before
    ''' sizing the BBox.
    ''' </summary>
    Friend ReadOnly Property Owner() As PDFFormXObject
        Get
            Return formXObject
        End Get
    End Property

    Friend Property Group() As Global.pdf4net_symbol000021.PDFTransparencyGroup
        Get
            Return transparencyGroup
        End Get
        Set(ByVal value As Global.pdf4net_symbol000021.PDFTransparencyGroup)
            transparencyGroup = value
        End Set
    End Property

    Friend Property OCGroup() As Global.pdf4net_symbol00007.PDFOptionalContentGroup
        Get
            Return objectGroup
        End Get
        Set(ByVal value As Global.pdf4net_symbol00007.PDFOptionalContentGroup)
            objectGroup = value
        End Set
    End Property

    Friend Property Document() As PDFDocument
        Get
            Return doc
        End Get
        Set(ByVal value As PDFDocument)
            doc = value
        End Set
    End Property

    Friend Property Content() As PDFImportedContent
        Get
            Return importedContent
        End Get
        Set(ByVal value As PDFImportedContent)
            importedContent = value
        End Set
    End Property

    ''' <summary>
    ''' Combine XAxisMirroring and YAxisMirroring with Or to flip both ways. Any flag other than
    ''' NoMirroring changes which translation the rotation branches write.
    ''' </summary>
    Friend Property Mirroring() As PDFFile.ContentMirroring
        Get
            Return contentMirroring
        End Get
        Set(ByVal value As PDFFile.ContentMirroring)
            contentMirroring = value
        End Set
    End Property

    Friend Property Separation() As PDFSeparationInfo
        Get
            Return separationInfo
        End Get
        Set(ByVal value As PDFSeparationInfo)
            separationInfo = value
        End Set
    End Property

    Friend Property Intent() As Global.pdf4net_symbol00004.PDFRenderingIntent
        Get
            Return renderingIntent
        End Get
        Set(ByVal value As Global.pdf4net_symbol00004.PDFRenderingIntent)
            renderingIntent = value
        End Set
    End Property

    ''' <summary>
    ''' Drawing target for this form. Whatever is recorded here is appended after the imported
    ''' content when the form is saved.
    ''' </summary>
    Friend ReadOnly Property BasicCanvas() As PDFBasicCanvas
        Get
            Return canvas
        End Get
    End Property

    ''' <summary>
    ''' Sequential save. It writes the dependencies first, then the form stream object, then the
    ''' resource dictionary object. objectId is the running counter shared with the caller. The
    ''' resource dictionary takes the counter value left after the base call, and the counter is
    ''' then advanced by one, so SaveXRefEntry has to emit entries in this same order.
    ''' </summary>
    Friend Overrides Sub SavePDFObject(ByVal ostream As System.IO.Stream, ByRef objectId As Integer)


        ' Saving again into the same stream does nothing. A different stream resets the flag, so
        ' the object can be written to a new output.
        If Me.isObjectSaved AndAlso Me.lastSaveObjectStream Is ostream Then
            Return
        End If
        Me.isObjectSaved = True
        Me.lastSaveObjectStream = ostream
        ' Dependencies are saved before the form so their numbers exist when /Group and /OC are
        ' formatted below.
        If Me.transparencyGroup IsNot Nothing Then
            transparencyGroup.SavePDFObject(doc, ostream, objectId)
        End If

        If objectGroup IsNot Nothing Then
            objectGroup.SavePDFObject(doc, ostream, objectId)
        End If
        Dim gen As Integer = 0
        Dim res() As Byte = Nothing

        Dim ImageLLX As Single = 0
        Dim ImageLLY As Single = 0
        Dim ImageWidth As Single = 0
        Dim ImageHeight As Single = 0

        ' The form matrix is always identity. Rotation and mirroring are written into the content
        ' stream as cm operators instead.
        Dim matrix As String = "[1 0 0 1 0 0]"

        ' The document link is given to the canvas resources only for the duration of this save
        ' and is then cleared. The cast requires Resources to be a PDFImportedObject, or it
        ' throws.
        If Me.canvas.Resources IsNot Nothing Then
            canvas.Resources.Document = doc
            canvas.Resources.SavePDFObject(ostream, objectId)
            DirectCast(Me.canvas.Resources, PDFImportedObject).Document = Nothing
        End If

        Dim ms As New MemoryStream()
        ' The BBox origin comes from the imported content. The owner's size is replaced by the
        ' imported width and height, so the written BBox matches the imported page.
        If Me.importedContent IsNot Nothing Then
            ImageLLX = Me.importedContent.BBox.LLX
            ImageLLY = Me.importedContent.BBox.LLY

            formXObject.Width = Me.importedContent.Width
            formXObject.Height = Me.importedContent.Height

            importedContent.Document = Me.doc
            importedContent.SavePDFObject(ostream, objectId)


            ' The transforms and imported commands sit between q and Q. The canvas content written
            ' after Q therefore runs in the form's untransformed space.
            writeStringToStream(ms, "q" & vbLf)
            ' With Rotate 0, only mirroring is applied. Using URX+LLX and URY+LLY reflects about
            ' the box centre. For example, BBox 0 0 612 792 with both flags writes a translate by
            ' 612 792 and then a scale of -1 -1, mapping (x,y) to (612-x, 792-y). With no flags
            ' set, nothing is written.
            If importedContent.Rotate = 0 Then
                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX), Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    ' X-axis mirroring flips vertically, mapping (x,y) to (x, 792-y) for a BBox of
                    ' height 792. With LLY 10 and URY 802, the sum 812 maps 10..802 back onto
                    ' itself.
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    ' Y-axis mirroring flips horizontally, mapping (x,y) to (URX+LLX-x, y).
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX)))
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                End If

            End If


            ' The content is rotated by the negated angle. For 270, sin(-270 deg) is 1 and cos is
            ' 0, giving "0 1 -1 0 0 0 cm". Rotate values other than 0, ±90, ±180 and ±270 write no
            ' transform at all.
            If importedContent.Rotate = -90 OrElse importedContent.Rotate = 270 Then

                Dim sin As Double = Math.Sin(-importedContent.Rotate * Math.PI / 180)
                Dim cos As Double = Math.Cos(-importedContent.Rotate * Math.PI / 180)

                writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cos, sin, -sin, cos))


                ' Without mirroring, the added translate moves the rotated page back into the
                ' positive quadrant. With BBox 0 0 612 792, (x,y) becomes (792-y, x), so (0,0)
                ' lands at (792,0) and (612,792) lands at (0,612).
                If Me.contentMirroring = PDFFile.ContentMirroring.NoMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, 0, -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                End If

                ' With mirroring, these branches replace the plain translation. Each one pairs a
                ' flip with its own offset, so the rotated and flipped page still starts at the
                ' origin.
                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, -Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX)))
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX), -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                End If

            End If

            ' For 90, sin(-90 deg) is -1 and cos is 0, giving "0 -1 1 0 0 0 cm". With BBox 0 0 612
            ' 792 and no mirroring, the translate by -612 0 maps (x,y) to (y, 612-x), so (0,0)
            ' lands at (0,612) and (612,792) lands at (792,0).
            If importedContent.Rotate = 90 OrElse importedContent.Rotate = -270 Then
                Dim sin As Double = Math.Sin(-importedContent.Rotate * Math.PI / 180)
                Dim cos As Double = Math.Cos(-importedContent.Rotate * Math.PI / 180)

                writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cos, sin, -sin, cos))

                If Me.contentMirroring = PDFFile.ContentMirroring.NoMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, -(importedContent.BBox.URX + importedContent.BBox.LLX), 0))
                End If

                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, -Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX), Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                End If

            End If

            If importedContent.Rotate = 180 OrElse importedContent.Rotate = -180 Then
                ' The angle is not negated here. This makes no difference for ±180, because cos is
                ' -1 and sin is 0 either way, so the matrix is a point reflection.
                Dim sin As Double = Math.Sin(importedContent.Rotate * Math.PI / 180)
                Dim cos As Double = Math.Cos(importedContent.Rotate * Math.PI / 180)

                writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cos, sin, -sin, cos))

                If Me.contentMirroring = PDFFile.ContentMirroring.NoMirroring Then
                    ' Translating by the negated sums before the reflection maps (x,y) to (612-x,
                    ' 792-y) for BBox 0 0 612 792, keeping the result inside the box.
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, -(importedContent.BBox.URX + importedContent.BBox.LLX), -(importedContent.BBox.URY + importedContent.BBox.LLY)))
                End If

                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, -Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX)))
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                End If

            End If


            ' Each parsed command is serialized again from its operator and operands, one per
            ' line. A null Commands list leaves only the transforms between q and Q.
            If Me.importedContent.Commands IsNot Nothing Then
                For i As Integer = 0 To Me.importedContent.Commands.Count - 1
                    Dim command As Global.pdf4net_symbol00008.ContentCommand = DirectCast(importedContent.Commands(i), Global.pdf4net_symbol00008.ContentCommand)
                    Dim bytes As Byte() = Global.pdf4net_symbol00001.PDFUtils.CommandToBytes(command.OperatorName, command.Operands)
                    ms.Write(bytes, 0, bytes.Length)
                    writeStringToStream(ms, vbLf)
                Next i
            End If

            writeStringToStream(ms, "Q" & vbLf)
        End If


        ' The canvas writes its own drawing after the imported part. If there is no imported
        ' content, this is the entire stream.
        Me.canvas.SaveContent(ms, gen)


        ' /Filter is declared only when compression is on. Both branches still pass the bytes
        ' through PDFUtils.CompressData with the security manager and the current counter value.
        Dim filter As String = ""
        If Me.doc.UseCompression Then
            filter = "/Filter /FlateDecode" & vbLf
            res = Global.pdf4net_symbol00001.PDFUtils.CompressData(ms.ToArray(), Me.doc.SecurityManager, objectId)
        Else
            res = Global.pdf4net_symbol00001.PDFUtils.CompressData(Me.doc.SecurityManager, objectId, 0, ms.ToArray())
        End If

        ' BBox width and height come from the owner, which was updated above whenever imported
        ' content exists.
        ImageWidth = formXObject.Width
        ImageHeight = formXObject.Height

        ' Metafile forms get a box 2 units wider and taller on the upper and right sides. A 100 x
        ' 50 metafile at origin 0 0 gets BBox 0 0 102 52.
        If TypeOf formXObject Is PDFMetafile Then
            'For the hack of Metafile
            ImageWidth += 2
            ImageHeight += 2
        End If
        ' The base call runs before resourcesID is taken, so the resource dictionary number is
        ' whatever the counter holds once the base has finished.
        MyBase.SavePDFObject(ostream, objectId)


        Dim sb As New StringBuilder(64)
        Me.resourcesID = objectId
        ' /Name and the object header both use this object's number. /Length is the size of the
        ' processed bytes in res, not of the raw content. The BBox corners are formatted with at
        ' most three decimals.
        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<</Type /XObject" & vbLf & "/Subtype /Form" & vbLf & "/Name /XObject{0}" & vbLf & "/BBox [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/Length {5}" & vbLf & "/FormType 1" & vbLf & "/Matrix {6}" & vbLf & "{7}/Resources {8} 0 R" & vbLf, Me.GetObjectID(), ImageLLX, ImageLLY, ImageLLX + ImageWidth, ImageLLY + ImageHeight, res.Length, matrix, filter, resourcesID)
        ' Reserves the number just given to the resource dictionary, so the caller's next object
        ' does not reuse it.
        objectId += 1

        ' The /Group and /OC references use numbers the groups received when they were saved at
        ' the start of this method.
        If Me.transparencyGroup IsNot Nothing Then
            sb.AppendFormat("/Group {0} 0 R" & vbLf, Me.transparencyGroup.GetObjectID())
        End If

        If Me.objectGroup IsNot Nothing Then
            sb.AppendFormat("/OC {0} 0 R" & vbLf, Me.objectGroup.GetObjectID())
        End If

        sb.Append(">>" & vbLf & "stream" & vbLf)
        writeStringToStream(ostream, sb.ToString())

        ' The processed bytes are written unchanged between the stream and endstream keywords.
        ostream.Write(res, 0, res.Length)
        writeStringToStream(ostream, vbLf & "endstream" & vbLf & "endobj" & vbLf)

        ' The resource dictionary is a separate indirect object written right after the form,
        ' using the number reserved above.
        Dim resources As New StringBuilder(128)

        Dim xObject As String = ""
        Dim font As String = ""
        Dim colorDefs As String = ""
        Dim pattern As String = ""
        Dim extGState As String = ""
        Dim shadingDef As String = ""
        Dim propertiesDef As String = ""

        ' Imported resource entries arrive as inner dictionary text. XObject, Font, Pattern and
        ' ExtGState are merged with canvas entries by the helpers below. ColorSpace, Shading and
        ' Properties come only from the imported content.
        If Me.importedContent IsNot Nothing Then
            xObject = Me.importedContent.GetResourceDictionary("/XObject")
            font = Me.importedContent.GetResourceDictionary("/Font")
            pattern = Me.importedContent.GetResourceDictionary("/Pattern")
            extGState = Me.importedContent.GetResourceDictionary("/ExtGState")

            colorDefs = Me.importedContent.GetResourceDictionary("/ColorSpace")

            ' An empty string means the imported page had no such entry, so the key is left out
            ' entirely instead of being written as an empty dictionary.
            If colorDefs <> "" Then
                colorDefs = "/ColorSpace <<" & vbLf & colorDefs & ">>" & vbLf
            End If

            shadingDef = Me.importedContent.GetResourceDictionary("/Shading")
            If shadingDef <> "" Then
                shadingDef = "/Shading <<" & vbLf & shadingDef & ">>" & vbLf
            End If

            propertiesDef = Me.importedContent.GetResourceDictionary("/Properties")

            If propertiesDef <> "" Then
                propertiesDef = "/Properties <<" & vbLf & propertiesDef & ">>" & vbLf
            End If
        End If

        ' Each helper returns an empty string when neither the canvas nor the imported page
        ' contributes, and that key then drops out of the format below.
        Dim xObjectStr As String = GetXObjectResources(xObject)
        Dim fontStr As String = Me.GetFontResources(font)
        Dim patternStr As String = GetPatternResources(pattern)
        Dim extGStateStr As String = Me.GetExtGStateResources(extGState)

        ' /ProcSet is fixed. The other entries follow in a fixed order, and empty strings simply
        ' vanish from the output.
        resources.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf & "{1}{2}{3}{4}{5}{6}{7}>>" & vbLf & "endobj" & vbLf, Me.resourcesID, xObjectStr, fontStr, patternStr, extGStateStr, shadingDef, propertiesDef, colorDefs)
        ' The position is captured before writing, so it points at the "N 0 obj" header that
        ' SaveXRefEntry lists.
        Me.resourcesOffset = CInt(ostream.Position)
        writeStringToStream(ostream, resources.ToString())

    End Sub

    ''' <summary>
    ''' Builds the /XObject entry by concatenating canvas image references, canvas form references
    ''' and the imported text, in that order. The entry is written when any of the four sources is
    ''' present. If only canvas.Resources.XObjects is non-null, the result depends on what the
    ''' canvas reference methods return.
    ''' </summary>
    Protected Function GetXObjectResources(ByVal importedXObject As String) As String
        Dim sb As New StringBuilder("")
        If Me.canvas.ImageCount <> 0 OrElse Me.canvas.FormXObjectCount <> 0 OrElse _
            importedXObject <> "" OrElse (Me.canvas.Resources IsNot Nothing AndAlso Me.canvas.Resources.XObjects IsNot Nothing) Then
            sb.Append("/XObject << ")
            sb.Append(canvas.ImageReferences())
            sb.Append(canvas.FormXObjectReferences())
            sb.Append(importedXObject)
            sb.Append(">>" & vbLf)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Same pattern for fonts: canvas font references first, then the imported font entries.
    ''' </summary>
    Protected Function GetFontResources(ByVal importedFont As String) As String
        Dim sb As New StringBuilder("")
        If Me.canvas.Fonts.Count <> 0 OrElse importedFont <> "" OrElse (Me.canvas.Resources IsNot Nothing AndAlso Me.canvas.Resources.Fonts IsNot Nothing) Then
            sb.Append("/Font << ")
            sb.Append(canvas.FontReferences())
            sb.Append(importedFont)
            sb.Append(">>" & vbLf)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Same pattern for patterns: canvas pattern references first, then the imported text.
    ''' </summary>
    Protected Function GetPatternResources(ByVal importedPattern As String) As String
        Dim sb As New StringBuilder("")
        If Me.canvas.Patterns.Count <> 0 OrElse importedPattern <> "" OrElse (Me.canvas.Resources IsNot Nothing AndAlso Me.canvas.Resources.Patterns IsNot Nothing) Then
            sb.Append("/Pattern << ")
            sb.Append(canvas.PatternReferences())
            sb.Append(importedPattern)
            sb.Append(">>" & vbLf)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Same pattern for graphics states: canvas ExtGState references first, then the imported text.
    ''' </summary>
    Protected Function GetExtGStateResources(ByVal importedExtGState As String) As String
        Dim sb As New StringBuilder("")
        If Me.canvas.ExtGStates.Count <> 0 OrElse importedExtGState <> "" OrElse (Me.canvas.Resources IsNot Nothing AndAlso Me.canvas.Resources.ExtGStates IsNot Nothing) Then
            sb.Append("/ExtGState << ")
            sb.Append(canvas.ExtGStateReferences())
            sb.Append(importedExtGState)
            sb.Append(">>" & vbLf)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Writes xref entries in the same order SavePDFObject writes objects: groups, canvas
    ''' resources, imported content, this form, then the resource dictionary. Changing either
    ''' method's order would misalign the object numbers.
    ''' </summary>
    Friend Overrides Sub SaveXRefEntry(ByVal ostream As System.IO.Stream)

        ' Repeating on the same stream is skipped, matching the guard in SavePDFObject.
        If Me.isXrefSaved AndAlso Me.lastSaveXrefStream Is ostream Then
            Return
        End If
        Me.isXrefSaved = True
        Me.lastSaveXrefStream = ostream
        If Me.transparencyGroup IsNot Nothing Then
            transparencyGroup.SaveXRef(ostream)
        End If

        If Me.objectGroup IsNot Nothing Then
            objectGroup.SaveXRef(ostream)
        End If

        ' The canvas resources get the document only for this call, as in SavePDFObject.
        If Me.canvas.Resources IsNot Nothing Then
            canvas.Resources.Document = doc
            canvas.Resources.SaveXRefEntry(ostream)
            DirectCast(Me.canvas.Resources, PDFImportedObject).Document = Nothing
        End If

        If Me.importedContent IsNot Nothing Then
            Me.importedContent.SaveXRefEntry(ostream)
        End If

        ' The form's own entry comes first. The resource dictionary entry follows it, because its
        ' number is the next one after the form.
        MyBase.SaveXRefEntry(ostream)
        Dim sb As New StringBuilder(20)
        ' A ten-digit zero-padded offset, generation 00000 and flag n make up the xref line. For
        ' example, offset 1234 becomes "0000001234 00000 n ".
        sb.AppendFormat("{0:0000000000} 00000 n " & vbLf, resourcesOffset)
        writeStringToStream(ostream, sb.ToString())
    End Sub

    ''' <summary>
    ''' Marks this form and every object it needs as belonging to the given first page. The
    ''' traversal covers groups, separation info, rendering intent, canvas dependencies, imported
    ''' content and canvas resources.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectToFirstPage(ByVal firstPageID As Integer)
        MyBase.AssignObjectToFirstPage(firstPageID)
        If Me.objectGroup IsNot Nothing Then
            Me.objectGroup.AssignObjectToFirstPage(firstPageID)
        End If

        If Me.transparencyGroup IsNot Nothing Then
            Me.transparencyGroup.AssignObjectToFirstPage(firstPageID)
        End If

        If Me.separationInfo IsNot Nothing Then
            Me.separationInfo.AssignObjectToFirstPage(firstPageID)
        End If
        If Me.renderingIntent IsNot Nothing Then
            Me.renderingIntent.AssignObjectToFirstPage(firstPageID)
        End If
        ' Dependencies are marked after the form's own attributes, so the first-page status is in
        ' place before AssignObjectID mode 1 or 2 checks it.
        Me.assignDependenciesToPage(firstPageID)

        If Me.canvas.Resources IsNot Nothing Then
            Me.canvas.Resources.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    ''' <summary>
    ''' Walks the canvas collections in the same order as AssignDependencyIDs and SaveDependencies.
    ''' A collection added to one of the three needs adding to the others too.
    ''' </summary>
    Friend Overridable Sub assignDependenciesToPage(ByVal firstPageID As Integer)
        For Each de As DictionaryEntry In Me.canvas.Fonts
            Dim pdfFont As Global.pdf4net_symbol00004.PDFFontBase = TryCast(de.Value, Global.pdf4net_symbol00004.PDFFontBase)
            pdfFont.AssignObjectToFirstPage(firstPageID)
        Next

        ' XObject entries may be images or nested forms. Each is reached through its
        ' Implementation, and an entry of any other type is skipped.
        For i As Integer = 0 To Me.canvas.XObjects.Count - 1
            Dim image As PDFImage = TryCast(Me.canvas.XObjects(i), PDFImage)
            If image IsNot Nothing Then
                image.Implementation.AssignObjectToFirstPage(firstPageID)
            End If

            Dim barcode As PDFFormXObject = TryCast(Me.canvas.XObjects(i), PDFFormXObject)
            If barcode IsNot Nothing Then
                barcode.Implementation.AssignObjectToFirstPage(firstPageID)
            End If
        Next i
        For i As Integer = 0 To Me.canvas.Patterns.Count - 1
            ' DirectCast requires every pattern to be a PDFCustomBrush, or it throws.
            Dim pattern As PDFCustomBrush = DirectCast(Me.canvas.Patterns(i), PDFCustomBrush)
            pattern.Implementation.AssignObjectToFirstPage(firstPageID)
        Next i
        For i As Integer = 0 To Me.canvas.ExtGStates.Count - 1
            Dim extGState As Global.pdf4net_symbol00001.PDFExtGState = DirectCast(Me.canvas.ExtGStates(i), Global.pdf4net_symbol00001.PDFExtGState)
            extGState.AssignObjectToFirstPage(firstPageID)
        Next i
        ' Imported separation color spaces delegate to their Implementation. Every other color
        ' space is marked directly.
        For i As Integer = 0 To Me.canvas.ColorSpaces.Count - 1
            Dim colorSpace As PDFColorSpace = DirectCast(Me.canvas.ColorSpaces(i), PDFColorSpace)
            Dim separetionColorSpace As PDFImportedSeparationColorSpace = TryCast(colorSpace, PDFImportedSeparationColorSpace)
            If separetionColorSpace IsNot Nothing Then
                separetionColorSpace.Implementation.AssignObjectToFirstPage(firstPageID)
            Else
                colorSpace.AssignObjectToFirstPage(firstPageID)
            End If
        Next i

        ' The imported page's underlying object is marked too, so its referenced resources follow
        ' it.
        If Me.importedContent IsNot Nothing Then
            Me.importedContent.ImportedObject.AssignObjectToFirstPage(firstPageID)
        End If
    End Sub

    ''' <summary>
    ''' Session numbering. Groups and dependencies are numbered before the form, and the resource
    ''' dictionary takes the number right after the form's. assignMode 0 numbers everything, 1 only
    ''' first-page objects, and 2 only the rest. The same mode is passed to the dependencies, which
    ''' decide for themselves.
    ''' </summary>
    Protected Friend Overrides Sub AssignObjectID(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        If Me.transparencyGroup IsNot Nothing Then
            Me.transparencyGroup.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If
        If Me.objectGroup IsNot Nothing Then
            Me.objectGroup.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        End If

        ' Dependencies draw numbers first, so the form and its resource dictionary get numbers
        ' after all of them in this call.
        Me.AssignDependencyIDs(saveSessionID, pdfObjectID, assignMode)
        If Me.canvas.Resources IsNot Nothing Then
            Me.canvas.Resources.AssignImportedIDs(saveSessionID, pdfObjectID, assignMode)
        End If
        Dim flgCanAssign As Boolean

        ' Any mode other than 0, 1 or 2 leaves the form unnumbered, although its dependencies have
        ' already been asked.
        Select Case assignMode
            Case 0
                flgCanAssign = True
            Case 1
                flgCanAssign = IsFirstPageObject(saveSessionID)
            Case 2
                flgCanAssign = Not Me.IsFirstPageObject(saveSessionID)
            Case Else
                flgCanAssign = False
        End Select

        ' The session check gives the form at most one number per save session, even when it is
        ' reached from several pages.
        If flgCanAssign AndAlso Me.assignSessionID <> saveSessionID Then
            MyBase.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            ' If the base leaves the counter at 21, the resource dictionary gets 21 and the next
            ' object starts at 22.
            Me.resourcesID = CInt(pdfObjectID)
            pdfObjectID += 1
        End If
    End Sub

    ''' <summary>
    ''' Requests numbers for every canvas dependency and the imported object, in the same traversal
    ''' as assignDependenciesToPage.
    ''' </summary>
    Friend Overridable Sub AssignDependencyIDs(ByVal saveSessionID As Integer, ByRef pdfObjectID As Long, ByVal assignMode As Integer)
        For Each de As DictionaryEntry In Me.canvas.Fonts
            Dim pdfFont As Global.pdf4net_symbol00004.PDFFontBase = TryCast(de.Value, Global.pdf4net_symbol00004.PDFFontBase)
            pdfFont.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        Next

        For i As Integer = 0 To Me.canvas.XObjects.Count - 1
            Dim image As PDFImage = TryCast(Me.canvas.XObjects(i), PDFImage)
            If image IsNot Nothing Then
                image.Implementation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If

            Dim barcode As PDFFormXObject = TryCast(Me.canvas.XObjects(i), PDFFormXObject)
            If barcode IsNot Nothing Then
                barcode.Implementation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next i
        For i As Integer = 0 To Me.canvas.Patterns.Count - 1
            Dim pattern As PDFCustomBrush = DirectCast(Me.canvas.Patterns(i), PDFCustomBrush)
            pattern.Implementation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        Next i
        For i As Integer = 0 To Me.canvas.ExtGStates.Count - 1
            Dim extGState As Global.pdf4net_symbol00001.PDFExtGState = DirectCast(Me.canvas.ExtGStates(i), Global.pdf4net_symbol00001.PDFExtGState)
            extGState.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
        Next i
        For i As Integer = 0 To Me.canvas.ColorSpaces.Count - 1
            Dim colorSpace As PDFColorSpace = DirectCast(Me.canvas.ColorSpaces(i), PDFColorSpace)
            Dim separetionColorSpace As PDFImportedSeparationColorSpace = TryCast(colorSpace, PDFImportedSeparationColorSpace)
            If separetionColorSpace IsNot Nothing Then
                separetionColorSpace.Implementation.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            Else
                colorSpace.AssignObjectID(saveSessionID, pdfObjectID, assignMode)
            End If
        Next i

        ' Imported objects use AssignImportedIDs, which also numbers the objects they refer to.
        If Me.importedContent IsNot Nothing Then
            Me.importedContent.ImportedObject.AssignImportedIDs(saveSessionID, pdfObjectID, assignMode)
        End If
    End Sub

    ''' <summary>
    ''' Session save. It writes the dependencies, then the form stream, then the resource
    ''' dictionary, and reports each object's byte span to the document. It relies on objectID and
    ''' resourcesID set by AssignObjectID in this session.
    ''' </summary>
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)

        ' An object already written in this save session is skipped, which avoids writing shared
        ' forms twice.
        If Me.IsSaved(doc.SaveSessionID) Then
            Return
        End If

        If Me.transparencyGroup IsNot Nothing Then
            transparencyGroup.SaveObject(doc, pdfStream)
        End If
        If Me.objectGroup IsNot Nothing Then
            objectGroup.SaveObject(doc, pdfStream)
        End If

        ' Dependencies are written before the form, matching the order used when their numbers
        ' were assigned.
        Me.SaveDependencies(doc, pdfStream)


        If Me.canvas.Resources IsNot Nothing Then
            canvas.Resources.SaveImportedObjects(doc, pdfStream)
        End If

        ' The base save runs before the stream is built, so whatever it records comes ahead of
        ' this object's bytes.
        MyBase.SaveObject(doc, pdfStream)

        Dim res() As Byte = Nothing

        Dim ImageLLX As Single = 0
        Dim ImageLLY As Single = 0
        Dim ImageWidth As Single = 0
        Dim ImageHeight As Single = 0

        Dim matrix As String = "[1 0 0 1 0 0]"

        Dim ms As New MemoryStream()
        ' The same transform rules as SavePDFObject apply to the imported content here.
        If Me.importedContent IsNot Nothing Then
            ImageLLX = importedContent.BBox.LLX
            ImageLLY = importedContent.BBox.LLY

            formXObject.Width = Me.importedContent.Width
            formXObject.Height = Me.importedContent.Height

            writeStringToStream(ms, "q" & vbLf)
            If importedContent.Rotate = 0 Then
                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX), Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX)))
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                End If

            End If


            If importedContent.Rotate = -90 OrElse importedContent.Rotate = 270 Then

                Dim sin As Double = Math.Sin(-importedContent.Rotate * Math.PI / 180)
                Dim cos As Double = Math.Cos(-importedContent.Rotate * Math.PI / 180)

                writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cos, sin, -sin, cos))


                If Me.contentMirroring = PDFFile.ContentMirroring.NoMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, 0, -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                End If

                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, -Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX)))
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    ' Traced with BBox 0 0 612 792: mirror to (-x,y), translate to (612-x, y-792),
                    ' then rotate to (792-y, 612-x). So (0,0) lands at (792,612) and (612,792)
                    ' lands at (0,0).
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX), -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                End If

            End If

            If importedContent.Rotate = 90 OrElse importedContent.Rotate = -270 Then
                Dim sin As Double = Math.Sin(-importedContent.Rotate * Math.PI / 180)
                Dim cos As Double = Math.Cos(-importedContent.Rotate * Math.PI / 180)

                writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cos, sin, -sin, cos))

                If Me.contentMirroring = PDFFile.ContentMirroring.NoMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, -(importedContent.BBox.URX + importedContent.BBox.LLX), 0))
                End If

                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, -Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX), Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                End If

            End If

            If importedContent.Rotate = 180 OrElse importedContent.Rotate = -180 Then
                Dim sin As Double = Math.Sin(importedContent.Rotate * Math.PI / 180)
                Dim cos As Double = Math.Cos(importedContent.Rotate * Math.PI / 180)

                writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.####} {1:0.####} {2:0.####} {3:0.####} 0 0 cm" & vbLf, cos, sin, -sin, cos))

                If Me.contentMirroring = PDFFile.ContentMirroring.NoMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} {1:0.####} cm" & vbLf, -(importedContent.BBox.URX + importedContent.BBox.LLX), -(importedContent.BBox.URY + importedContent.BBox.LLY)))
                End If

                If ((Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring) AndAlso ((Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring) Then
                    writeStringToStream(ms, "-1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.XAxisMirroring) = PDFFile.ContentMirroring.XAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 {0:0.####} 0 cm" & vbLf, -Math.Abs(importedContent.BBox.URX + importedContent.BBox.LLX)))
                    writeStringToStream(ms, "1 0 0 -1 0 0 cm" & vbLf)
                ElseIf (Me.contentMirroring And PDFFile.ContentMirroring.YAxisMirroring) = PDFFile.ContentMirroring.YAxisMirroring Then
                    writeStringToStream(ms, String.Format(System.Globalization.CultureInfo.InvariantCulture, "1 0 0 1 0 {0:0.####} cm" & vbLf, -Math.Abs(importedContent.BBox.URY + importedContent.BBox.LLY)))
                    writeStringToStream(ms, "-1 0 0 1 0 0 cm" & vbLf)
                End If

            End If

            If importedContent.Commands IsNot Nothing Then
                For i As Integer = 0 To importedContent.Commands.Count - 1
                    Dim command As Global.pdf4net_symbol00008.ContentCommand = DirectCast(importedContent.Commands(i), Global.pdf4net_symbol00008.ContentCommand)
                    Dim bytes As Byte() = Global.pdf4net_symbol00001.PDFUtils.CommandToBytes(command.OperatorName, command.Operands)
                    ms.Write(bytes, 0, bytes.Length)
                    writeStringToStream(ms, vbLf)
                Next i
            End If

            writeStringToStream(ms, "Q" & vbLf)
        End If


        ' SaveObject is used here instead of SaveContent, so canvas content takes part in the
        ' session save.
        Me.canvas.SaveObject(doc, ms)

        ' Here the form's assigned objectID is passed, rather than a running counter.
        If doc.UseCompression Then
            res = Global.pdf4net_symbol00001.PDFUtils.CompressData(ms.ToArray(), doc.SecurityManager, CInt(objectID))
        Else
            res = Global.pdf4net_symbol00001.PDFUtils.CompressData(doc.SecurityManager, CInt(objectID), 0, ms.ToArray())
        End If

        ImageWidth = formXObject.Width
        ImageHeight = formXObject.Height

        If TypeOf formXObject Is PDFMetafile Then
            'For the hack of Metafile
            ImageWidth += 2
            ImageHeight += 2
        End If

        Dim sb As New StringBuilder(128)
        Dim filter As String = ""

        If doc.UseCompression Then
            filter = "/Filter /FlateDecode" & vbLf
        End If

        ' The /Resources reference uses the resourcesID from AssignObjectID. The resource
        ' dictionary below is written under that same number.
        sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "{0} 0 obj" & vbLf & "<</Type /XObject" & vbLf & "/Subtype /Form" & vbLf & "/Name /XObject{0}" & vbLf & "/BBox [{1:0.###} {2:0.###} {3:0.###} {4:0.###}]" & vbLf & "/Length {5}" & vbLf & "/FormType 1" & vbLf & "/Matrix {6}" & vbLf & "{7}/Resources {8} 0 R" & vbLf, Me.objectID, ImageLLX, ImageLLY, ImageLLX + ImageWidth, ImageLLY + ImageHeight, res.Length, matrix, filter, resourcesID)

        If Me.transparencyGroup IsNot Nothing Then
            sb.AppendFormat("/Group {0} 0 R" & vbLf, Me.transparencyGroup.GetObjectID())
        End If

        If Me.objectGroup IsNot Nothing Then
            sb.AppendFormat("/OC {0} 0 R" & vbLf, Me.objectGroup.GetObjectID())
        End If

        sb.Append(">>" & vbLf & "stream" & vbLf)

        ' The position is taken before the header, so the recorded span includes the header,
        ' stream and endobj.
        Dim pos As Long = pdfStream.Position

        WriteObjectToStream(pdfStream, sb)
        pdfStream.Write(res, 0, res.Length)
        WriteObjectToStream(pdfStream, vbLf & "endstream" & vbLf & "endobj" & vbLf)

        Dim aftPos As Long = pdfStream.Position
        ' The document records how many bytes this object occupies, keyed by its number.
        doc.AddToSaveSession(objectID, aftPos - pos)


        Dim resources As New StringBuilder(128)
        Dim xObject As String = ""
        Dim font As String = ""
        Dim colorDefs As String = ""
        Dim pattern As String = ""
        Dim extGState As String = ""
        Dim shadingDef As String = ""
        Dim propertiesDef As String = ""

        ' The imported resources are gathered and wrapped the same way as in SavePDFObject.
        If Me.importedContent IsNot Nothing Then
            xObject = Me.importedContent.GetResourceDictionary("/XObject")
            font = Me.importedContent.GetResourceDictionary("/Font")
            pattern = Me.importedContent.GetResourceDictionary("/Pattern")
            extGState = Me.importedContent.GetResourceDictionary("/ExtGState")
            colorDefs = Me.importedContent.GetResourceDictionary("/ColorSpace")
            If colorDefs <> "" Then
                colorDefs = "/ColorSpace <<" & vbLf & colorDefs & ">>" & vbLf
            End If

            shadingDef = Me.importedContent.GetResourceDictionary("/Shading")
            If shadingDef <> "" Then
                shadingDef = "/Shading <<" & vbLf & shadingDef & ">>" & vbLf
            End If

            propertiesDef = Me.importedContent.GetResourceDictionary("/Properties")

            If propertiesDef <> "" Then
                propertiesDef = "/Properties <<" & vbLf & propertiesDef & ">>" & vbLf
            End If
        End If

        Dim xObjectStr As String = GetXObjectResources(xObject)
        Dim fontStr As String = Me.GetFontResources(font)
        Dim patternStr As String = GetPatternResources(pattern)
        Dim extGStateStr As String = Me.GetExtGStateResources(extGState)

        ' This is the same dictionary layout as in SavePDFObject, written under resourcesID.
        resources.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf & "/ProcSet [/PDF /Text /ImageC /ImageB /ImageI]" & vbLf & "{1}{2}{3}{4}{5}{6}{7}>>" & vbLf & "endobj" & vbLf, Me.resourcesID, xObjectStr, fontStr, patternStr, extGStateStr, shadingDef, propertiesDef, colorDefs)

        pos = pdfStream.Position

        WriteObjectToStream(pdfStream, resources)
        aftPos = pdfStream.Position
        ' The resource dictionary's span is recorded under its own number, separately from the
        ' form.
        doc.AddToSaveSession(CLng(resourcesID), aftPos - pos)
    End Sub

    ''' <summary>
    ''' Writes every canvas dependency and the imported objects, in the order used by
    ''' AssignDependencyIDs. Each callee's own session check keeps shared objects from being written
    ''' twice.
    ''' </summary>
    Friend Sub SaveDependencies(ByVal doc As PDFDocument, ByVal pdfStream As System.IO.Stream)
        For Each de As DictionaryEntry In Me.canvas.Fonts
            Dim pdfFont As Global.pdf4net_symbol00004.PDFFontBase = TryCast(de.Value, Global.pdf4net_symbol00004.PDFFontBase)
            ' Fonts come from a dictionary, and each value is saved.
            pdfFont.SaveObject(doc, pdfStream)
        Next

        For i As Integer = 0 To Me.canvas.XObjects.Count - 1
            Dim image As PDFImage = TryCast(Me.canvas.XObjects(i), PDFImage)
            If image IsNot Nothing Then
                image.Implementation.SaveObject(doc, pdfStream)
            End If

            Dim barcode As PDFFormXObject = TryCast(Me.canvas.XObjects(i), PDFFormXObject)
            If barcode IsNot Nothing Then
                barcode.Implementation.SaveObject(doc, pdfStream)
            End If
        Next i
        For i As Integer = 0 To Me.canvas.Patterns.Count - 1
            Dim pattern As PDFCustomBrush = DirectCast(Me.canvas.Patterns(i), PDFCustomBrush)
            pattern.Implementation.SaveObject(doc, pdfStream)
        Next i
        For i As Integer = 0 To Me.canvas.ExtGStates.Count - 1
            Dim extGState As Global.pdf4net_symbol00001.PDFExtGState = DirectCast(Me.canvas.ExtGStates(i), Global.pdf4net_symbol00001.PDFExtGState)
            extGState.SaveObject(doc, pdfStream)
        Next i
        For i As Integer = 0 To Me.canvas.ColorSpaces.Count - 1
            Dim colorSpace As PDFColorSpace = DirectCast(Me.canvas.ColorSpaces(i), PDFColorSpace)
            Dim separetionColorSpace As PDFImportedSeparationColorSpace = TryCast(colorSpace, PDFImportedSeparationColorSpace)
            If separetionColorSpace IsNot Nothing Then
                separetionColorSpace.Implementation.SaveObject(doc, pdfStream)
            Else
                colorSpace.SaveObject(doc, pdfStream)
            End If
        Next i

        ' The imported page's referenced objects are written through SaveImportedObjects, so the
        ' imported resource names resolve in the output.
        If Me.importedContent IsNot Nothing Then
            Me.importedContent.ImportedObject.SaveImportedObjects(doc, pdfStream)
        End If
    End Sub
End Class
End Namespace
