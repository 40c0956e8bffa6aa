Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Globalization
Imports System.Threading
Imports System.Xml

Imports GARSALIX.Components.PDF4NET.Forms.XFDF
Imports pdf4net

Namespace GARSALIX.Components.PDF4NET.Forms
    ''' <summary>
    ''' Represents an XFDF file.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class XFDFFile
        Private documentName As String = ""
        Private pdfFileSpec As String
        Private fieldCollection As XFDFFieldCollection
        Private annotationList As ArrayList

        Protected Sub New()
        End Sub

        Friend Property Name() As String
            Get
                Return documentName
            End Get

            Set(ByVal value As String)
                documentName = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the PDF File Specification for this file.
        ''' </summary>
        ''' <remarks>
        ''' <para>The value of this field specifies the PDF document that is linked to the form data or annotations in the XFDF file.</para>
        ''' </remarks>
        Public ReadOnly Property PDFFileName() As String
            Get
                Return pdfFileSpec
            End Get

        End Property

        ''' <summary>
        ''' Gets the collection of fields.
        ''' </summary>
        Public ReadOnly Property Fields() As XFDFFieldCollection
            Get
                Return fieldCollection
            End Get
        End Property

        Friend ReadOnly Property Annotations() As ArrayList
            Get
                Return annotationList
            End Get
        End Property


        ''' <summary>
        ''' Reads an XFDF file that is located on the disk.
        ''' </summary>
        ''' <param name="fileName">The file name.</param>
        ''' <returns>XFDF file.</returns>
        Public Shared Function FromFile(ByVal fileName As String) As XFDFFile
            ' The file is opened read-only and other readers may share it.
            Dim stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Return FromStream(fileName, stream)
        End Function

        ''' <summary>
        ''' Reads an XFDF file that is located in a stream.
        ''' </summary>
        ''' <param name="stream">Input stream.</param>
        ''' <returns>XFDF file.</returns>
        Public Shared Function FromStream(ByVal stream As Stream) As XFDFFile
            ' Passing "" rather than Nothing means this stream is also closed once parsing
            ' finishes.
            Return FromStream("", stream)
        End Function

        Friend Shared Function FromStream(ByVal inputFile As String, ByVal stream As Stream) As XFDFFile
            ' The thread culture is saved here so it can be restored in Finally, even when parsing
            ' throws.
            Dim currentCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
            Dim file As New XFDFFile()
            Try
                Try
                    ' Parsing runs under the invariant culture so numbers and dates in the XML do
                    ' not depend on the caller's regional settings.
                    Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
                    file.Parse(stream)
                Catch
                    Throw
                End Try
            Finally
                ' Only a Nothing name leaves the stream open. Both public entry points pass a
                ' non-null name, so they always close it.
                If Not (inputFile Is Nothing) Then
                    stream.Close()
                End If

                Thread.CurrentThread.CurrentCulture = currentCulture
            End Try
            Return file
        End Function

        Public Sub Close()
            Dispose(True)
        End Sub
        ''' <summary>
        ''' Releases all resources used by the XFDFFile.
        ''' </summary>
        ''' <param name="disposing">Dispose state.</param>
        Protected Sub Dispose(ByVal disposing As Boolean)
            If (Not isClosed AndAlso documentName <> "") Then
                isClosed = True
            End If
        End Sub

        ''' <summary>
        ''' Destructor.
        ''' </summary>
        Protected Overrides Sub Finalize()
            Dispose(False)
            MyBase.Finalize()
        End Sub

        ''' <summary>
        ''' Parses the XFDF document.
        ''' </summary>
        ''' <param name="xfdfStream">The stream that contains the XFDF document.</param>
        Protected Sub Parse(ByVal xfdfStream As Stream)
            Dim xfdfDoc As New XmlDocument()
            ' XmlDocument.Load throws XmlException on malformed XML, and no fields are set in that
            ' case.
            xfdfDoc.Load(xfdfStream)

            ' The parser's fields, annotations and PDF file reference become this file's data.
            Dim parser As New XFDFParser(xfdfDoc)
            parser.Parse()
            Me.fieldCollection = parser.FieldsCollection

            Me.annotationList = parser.FieldList

            Me.pdfFileSpec = parser.Href

            xfdfDoc = Nothing
        End Sub

        Private isClosed As Boolean = True
    End Class
End Namespace
