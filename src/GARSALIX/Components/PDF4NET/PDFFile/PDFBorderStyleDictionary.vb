' Holds a border's width, style and dash pattern, and writes them as a numbered PDF dictionary
' with /Type /Border. Two write paths build the same text. One skips a stream it has already
' written to. The other skips a save session that is already recorded, and it also reports the
' written length to the document's cross-reference list. An optional entry is left out while its
' field still holds its starting value.
Imports Crypto = GARSALIX.Components.PDF4NET.Cryptography
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Forms
Imports GARSALIX.Components.PDF4NET.Actions
Imports System.Text
Imports GARSALIX.Components.PDF4NET.PDFFile

Namespace GARSALIX.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' Represents a border style dictionary
    ''' </summary>
    Class PDFBorderStyleDictionary

        Inherits PDFImportedObject

        ''' <summary>
        ''' The value -1 means no width is set. Any other value, including 0, is written as /W.
        ''' </summary>
        Private _width As Single = -1
        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal Value As Single)
                _width = Value
            End Set
        End Property

        ''' <summary>
        ''' Style and DashPattern are written verbatim after their keys, so each must already be
        ''' valid PDF syntax, such as a name with its slash or an array with its brackets. Nothing
        ''' compares equal to "" here, so both Nothing and an empty string omit the entry.
        ''' </summary>
        Private _style As String = ""
        Public Property Style() As String
            Get
                Return _style
            End Get
            Set(ByVal Value As String)
                _style = Value
            End Set
        End Property

        Private _dashPattern As String = ""
        Public Property DashPattern() As String
            Get
                Return _dashPattern
            End Get
            Set(ByVal Value As String)
                _dashPattern = Value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal pdfStream As Stream, ByRef nextObjectID As Integer)
            If isObjectSaved AndAlso lastSaveObjectStream Is pdfStream Then
                Exit Sub
            End If

            ' The base call runs before objectID is read for the header line, and it receives
            ' nextObjectID by reference.
            MyBase.pdf4net_symbol00003(pdfStream, nextObjectID)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<</Type /Border" & vbLf, Me.objectID)
            If _width <> -1 Then
                ' This writes three fixed decimals in the invariant culture, so a width of 1.5
                ' becomes /W 1.500 and never 1,500.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.000}" & vbLf, _width)
            End If
            If Style <> "" Then
                sb.AppendFormat("/S {0}" & vbLf, Style)
            End If
            If DashPattern <> "" Then
                sb.AppendFormat("/D {0}" & vbLf, DashPattern)
            End If
            sb.Append(">>" + vbLf + "endobj" & vbLf)
            writeStringToStream(pdfStream, sb.ToString())
        End Sub


        Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
            If IsSaved(doc.GetSaveSessionID()) Then Exit Sub
            MyBase.SaveObject(doc, pdfStream)

            Dim sb As New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<</Type /Border" & vbLf, Me.objectID)
            If _width <> -1 Then
                ' This writes up to four decimals and drops trailing zeros, so 1.5 becomes /W 1.5
                ' where the other path writes 1.500.
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/W {0:0.####}" & vbLf, _width)
            End If
            If Style <> "" Then
                sb.AppendFormat("/S {0}" & vbLf, Style)
            End If
            If DashPattern <> "" Then
                sb.AppendFormat("/D {0}" & vbLf, DashPattern)
            End If
            sb.Append(">>" + vbLf + "endobj" & vbLf)
            ' The stream position is read before and after the write so that the object's byte
            ' length can be passed to UpdateCrossRefList along with its object number.
            Dim start As Long = pdfStream.Position
            Me.WriteObjectToStream(pdfStream, sb)
            Dim [end] As Long = pdfStream.Position
            doc.UpdateCrossRefList(Me.ObjectID, ([end] - start))
        End Sub
    End Class

End Namespace
