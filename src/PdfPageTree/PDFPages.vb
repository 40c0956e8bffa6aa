' Writes a page-tree node as a PDF /Pages dictionary. Its /Kids lists each page of its PDFPages
' collection by object reference, and its /Count is that collection's size. There are two save
' paths: one takes a running length by reference and writes CR-separated text; the other checks
' the document's save session, writes LF-separated text and records the written byte length in the
' cross-reference list. Child nodes given to Add go into a PDFPagesEnumerator, which is its own
' enumerator with one shared cursor, so only one pass can run at a time and Reset is needed before
' enumerating again.
Imports System.IO
Imports System.Collections
Imports GARSALIX.Components.PDF4NET
Imports PdfCollections

Namespace PdfPageTree
' <remarks>
'Defines a collection of pages(internal use only)
' When the number of pages in a document is large,
' this class simplify the tree management of the pages
' </remarks>
Friend NotInheritable Class PDFPagesNode
    Inherits PDFObject
    ''' <summary>
    ''' Holds child nodes passed to Add; the pages written as /Kids come from the pages collection.
    ''' </summary>
    Private enumerator As PDFPagesEnumerator
    Private pages As PDFPages

    ''' <summary>
    ''' Both stores are created only here, so Collection, Add and AddPage never meet a null field;
    ''' the page collection is bound to the owner document.
    ''' </summary>
    Friend Sub New(ByVal owner As PDFDocument)
        Me.pages = New PDFPages(owner)
        Me.enumerator = New PDFPagesEnumerator
    End Sub

    Public ReadOnly Property Collection() As PDFPages
        Get
            Return Me.pages
        End Get
    End Property

    Public Sub Add(ByVal localPages As PDFPagesNode)
        Me.enumerator.Add(localPages)
    End Sub

    Public Sub AddPage(ByVal pageIndex As Integer, ByVal page As PDFPage)
        Me.pages.AddPage(pageIndex, page)
    End Sub

    ''' <summary>
    ''' The base SaveObject runs first, before ObjectNumber is read and this dictionary is written.
    ''' </summary>
    Friend Overrides Sub SaveObject(ByVal pdfStream As Stream, ByRef previousLength As Integer)
        MyBase.SaveObject(pdfStream, previousLength)

        Dim st As String = MyBase.ObjectNumber.ToString(Globalization.CultureInfo.InvariantCulture) & " 0 obj" & vbCr & _
                           "<<" & vbCr & _
                           "/Type /Pages" & vbCr & _
                           "/Kids [" & Me.AdjustKids & "]" & vbCr & _
                           "/Count " & Me.Collection.Count.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr & _
                           ">>" & vbCr & _
                           "endobj" & vbCr

        WriteStringToStream(pdfStream, st)
    End Sub

    ''' <summary>
    ''' Joins references as "N 0 R " with a trailing space, and adds a line feed after each entry
    ''' whose index is a nonzero multiple of 10. The first line therefore holds 11 references and
    ''' later lines hold 10, so 12 pages give 11 references, a break, then one more. An empty
    ''' collection gives "/Kids []".
    ''' </summary>
    Private Function AdjustKids() As String
        Dim kids As New System.Text.StringBuilder(512)
        Dim i As Integer
        For i = 0 To Me.Collection.Count - 1
            kids.AppendFormat("{0} 0 R ", Me.Collection(i).ObjectNumber)
            If i <> 0 Then
                If i Mod 10 = 0 Then
                    kids.Append(vbLf)
                End If
            End If
        Next
        Return kids.ToString
    End Function

#Region "Version2: with internal enumerator"
    Protected Friend Overrides Sub SaveObject(ByVal doc As PDFDocument, ByVal pdfStream As Stream)
        ' A node already written in the current save session is skipped, so a second call in the
        ' same session writes nothing.
        If MyBase.IsSaved(doc.GetSaveSessionID()) Then
            Return
        End If

        MyBase.SaveObject(doc, pdfStream)

        Dim sb As New Text.StringBuilder
        sb.AppendFormat("{0} 0 obj" & vbLf & _
                        "<<" & vbLf & _
                        "/Type /Pages" & vbLf & _
                        "/Kids [{1}]" & vbLf & _
                        "/Count {2}" & vbLf & _
                        ">>" & vbLf & _
                        "endobj" & vbLf, objectID, Me.AdjustKids, Me.Collection.Count)

        ' The stream positions taken around the write give the object's byte length for its
        ' cross-reference entry.
        Dim startPos As Long = pdfStream.Position
        MyBase.WriteObjectToStream(pdfStream, sb)
        Dim stopPos As Long = pdfStream.Position

        'record the length of the current object in the cross reference table
        doc.UpdateCrossRefList(objectID, stopPos - startPos)
    End Sub
#End Region

End Class
End Namespace
Namespace PdfCollections
Friend NotInheritable Class PDFPagesEnumerator
    Implements IEnumerable, IEnumerator

    ''' <summary>
    ''' A value of -1 puts the cursor before the first item. Reading Current there makes ArrayList
    ''' throw, so MoveNext must return True first.
    ''' </summary>
    Private index As Integer = -1
    Private pagesArray As New ArrayList

    ''' <summary>
    ''' Gets the count.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.pagesArray.Count
        End Get
    End Property

    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            Return Me.pagesArray.Item(index)
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        ' Returns False at the end without moving the cursor, so the cursor stays on the last item
        ' until Reset is called.
        If Me.index + 1 >= Me.pagesArray.Count OrElse Me.pagesArray.Count = 0 Then
            Return False
        Else
            Me.index += 1
            Return True
        End If
    End Function

    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        Me.index = -1
    End Sub

    ''' <summary>
    ''' Returns the same instance without resetting it, so a second For Each after a finished one
    ''' sees no items unless Reset is called first.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me
    End Function

    Friend Sub Add(ByVal pages As PdfPageTree.PDFPagesNode)
        Me.pagesArray.Add(pages)
    End Sub
End Class

End Namespace
