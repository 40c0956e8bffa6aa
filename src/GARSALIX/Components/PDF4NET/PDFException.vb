' Declares an ApplicationException subclass, visible to COM, whose two constructors only forward a
' message, and optionally an inner exception, to the base class.
Namespace GARSALIX.Components.PDF4NET
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class PDFException
    Inherits ApplicationException
    ' constructor
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub 'New

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class 'PDFException
End Namespace
