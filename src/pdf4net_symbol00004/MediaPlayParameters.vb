' Holds up to nine optional playback settings and serializes them as one PDF dictionary object.
' Each entry is written only when its value differs from the unset marker: "" for the strings and
' -1 for the two Single values. pdf4net_symbol00003 writes directly to a stream, once per stream.
' SaveObject writes once per document save session and then records the written length in the
' document's cross-reference list. Both methods emit the entries in the same fixed order, Start
' through FWPosition, and must be kept in step with each other.
Imports System.Text
Imports System.IO
Imports GARSALIX.Components.PDF4NET.Graphics
Imports GARSALIX.Components.PDF4NET.Fonts


Namespace pdf4net_symbol00004

    Friend Class MediaPlayParameters
        Inherits GARSALIX.Components.PDF4NET.PDFFile.PDFImportedObject
        ''' <summary>
        ''' String values are emitted verbatim after their key, and nothing here escapes or checks
        ''' them, so the caller must supply text that is already valid PDF syntax for that key.
        ''' </summary>
        Private startValue As String = ""
        Private durationValue As String = ""
        ''' <summary>
        ''' -1 means /Rate is omitted. The check is an exact equality, so -1 itself can never be
        ''' written, while a value such as -0.5 is written as -0.500.
        ''' </summary>
        Private rateValue As Single = -1
        ''' <summary>
        ''' This uses the same -1 marker as rateValue, applied to /Volume.
        ''' </summary>
        Private volumeValue As Single = -1
        Private showControlsValue As String = ""
        Private modeValue As String = ""
        Private synchronousValue As String = ""
        Private fwScaleValue As String = ""
        Private fwPositionValue As String = ""

        Public Property Start() As String
            Get
                Return startValue
            End Get
            Set(ByVal value As String)
                startValue = value
            End Set
        End Property

        Public Property Duration() As String
            Get
                Return durationValue
            End Get
            Set(ByVal value As String)
                durationValue = value
            End Set
        End Property

        Public Property Rate() As Single
            Get
                Return rateValue
            End Get
            Set(ByVal value As Single)
                rateValue = value
            End Set
        End Property

        Public Property Volume() As Single
            Get
                Return volumeValue
            End Get
            Set(ByVal value As Single)
                volumeValue = value
            End Set
        End Property

        Public Property ShowControls() As String
            Get
                Return showControlsValue
            End Get
            Set(ByVal value As String)
                showControlsValue = value
            End Set
        End Property

        Public Property Mode() As String
            Get
                Return modeValue
            End Get
            Set(ByVal value As String)
                modeValue = value
            End Set
        End Property

        Public Property Synchronous() As String
            Get
                Return synchronousValue
            End Get
            Set(ByVal value As String)
                synchronousValue = value
            End Set
        End Property

        Public Property FWScale() As String
            Get
                Return fwScaleValue
            End Get
            Set(ByVal value As String)
                fwScaleValue = value
            End Set
        End Property

        Public Property FWPosition() As String
            Get
                Return fwPositionValue
            End Get
            Set(ByVal value As String)
                fwPositionValue = value
            End Set
        End Property

        Friend Overrides Sub pdf4net_symbol00003(ByVal stream As Stream, ByRef offset As Int32)
            ' The method returns early only when this object was already written and the target is
            ' the same stream as that earlier write. A different stream gets a fresh copy.
            If isObjectSaved AndAlso stream Is lastSaveObjectStream Then
                Return
            End If

            ' The base call runs before this object's dictionary text is built and written to the
            ' stream.
            MyBase.pdf4net_symbol00003(stream, offset)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If startValue <> "" Then
                sb.AppendFormat("/Start {0}" & vbLf, startValue)
            End If
            If durationValue <> "" Then
                sb.AppendFormat("/Duration {0}" & vbLf, durationValue)
            End If
            ' Invariant culture keeps the decimal separator a period whatever the machine's
            ' locale. The 0.000 pattern rounds to three places: 1.25 becomes 1.250 and 0.33333
            ' becomes 0.333.
            If rateValue <> -1 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Rate {0:0.000}" & vbLf, rateValue)
            End If
            If volumeValue <> -1 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Volume {0:0.000}" & vbLf, volumeValue)
            End If
            If showControlsValue <> "" Then
                sb.AppendFormat("/ShowControls {0}" & vbLf, showControlsValue)
            End If
            If modeValue <> "" Then
                sb.AppendFormat("/Mode {0}" & vbLf, modeValue)
            End If
            If synchronousValue <> "" Then
                sb.AppendFormat("/Synchronous {0}" & vbLf, synchronousValue)
            End If
            If fwScaleValue <> "" Then
                sb.AppendFormat("/FWScale {0}" & vbLf, fwScaleValue)
            End If
            If fwPositionValue <> "" Then
                sb.AppendFormat("/FWPosition {0}" & vbLf, fwPositionValue)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)
            writeStringToStream(stream, sb.ToString())
        End Sub

        Protected Friend Overrides Sub SaveObject(ByVal doc As GARSALIX.Components.PDF4NET.PDFDocument, ByVal pdfStream As Stream)
            ' This guard checks the document's save session, not the stream. A second SaveObject
            ' call in the same session writes nothing and adds no cross-reference entry.
            If IsSaved(doc.GetSaveSessionID()) Then
                Return
            End If

            MyBase.SaveObject(doc, pdfStream)
            Dim sb As StringBuilder = New StringBuilder()
            sb.AppendFormat("{0} 0 obj" & vbLf & "<<" & vbLf, objectID)
            If startValue <> "" Then
                sb.AppendFormat("/Start {0}" & vbLf, startValue)
            End If
            If durationValue <> "" Then
                sb.AppendFormat("/Duration {0}" & vbLf, durationValue)
            End If
            If rateValue <> -1 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Rate {0:0.000}" & vbLf, rateValue)
            End If
            If volumeValue <> -1 Then
                sb.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "/Volume {0:0.000}" & vbLf, volumeValue)
            End If
            If showControlsValue <> "" Then
                sb.AppendFormat("/ShowControls {0}" & vbLf, showControlsValue)
            End If
            If modeValue <> "" Then
                sb.AppendFormat("/Mode {0}" & vbLf, modeValue)
            End If
            If synchronousValue <> "" Then
                sb.AppendFormat("/Synchronous {0}" & vbLf, synchronousValue)
            End If
            If fwScaleValue <> "" Then
                sb.AppendFormat("/FWScale {0}" & vbLf, fwScaleValue)
            End If
            If fwPositionValue <> "" Then
                sb.AppendFormat("/FWPosition {0}" & vbLf, fwPositionValue)
            End If
            sb.Append(">>" & vbLf & "endobj" & vbLf)

            ' Reading the position before and after WriteObjectToStream gives the exact number of
            ' bytes this object occupies, and UpdateCrossRefList stores that number under
            ' objectID.
            Dim startOffset As Int64 = pdfStream.Position
            WriteObjectToStream(pdfStream, sb)
            Dim endOffset As Int64 = pdfStream.Position
            doc.UpdateCrossRefList(objectID, endOffset - startOffset)
        End Sub
    End Class

End Namespace
