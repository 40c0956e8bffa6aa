' Thin wrappers over the GDI calls that read font data: create a device context, select a font
' object into it, copy font bytes with GetFontData, then release them with DeleteObject and
' DeleteDC. Each private declaration binds a gdi32 export by entry point. Each public shared
' method demands unmanaged-code permission from its callers and then forwards its arguments
' unchanged. Error codes come from GetLastError, which reads the value the marshaler captured
' after a call declared with SetLastError.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Namespace pdf4net_symbol000041
    ''' <summary>
    ''' GDI functions used to read font data.
    ''' </summary>
    Friend Class FontNativeMethods

        ''' <summary>
        ''' SetLastError makes the marshaler save the Win32 error right after the call, so
        ''' GetLastError below still sees it after other managed code has run.
        ''' </summary>
        <DllImport("gdi32.dll", EntryPoint:="CreateDC", SetLastError:=True)>
        Private Shared Function NativeCreateDC(ByVal driver As String, ByVal device As String, ByVal output As String, ByVal initData As IntPtr) As IntPtr
        End Function

        <DllImport("gdi32.dll", EntryPoint:="DeleteDC", SetLastError:=True)>
        Private Shared Function NativeDeleteDC(ByVal hdc As IntPtr) As Integer
        End Function

        <DllImport("gdi32.dll", EntryPoint:="DeleteObject", SetLastError:=True)>
        Private Shared Function NativeDeleteObject(ByVal hObject As IntPtr) As Integer
        End Function

        <DllImport("gdi32.dll", EntryPoint:="SelectObject", SetLastError:=True)>
        Private Shared Function NativeSelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
        End Function

        ''' <summary>
        ''' The buffer is marshaled In and Out so GDI writes font bytes straight into the managed
        ''' array; GDI writes up to length bytes, so length must not exceed the array's size.
        ''' </summary>
        <DllImport("gdi32.dll", EntryPoint:="GetFontData", SetLastError:=True)>
        Private Shared Function NativeGetFontData(ByVal hdc As IntPtr, ByVal table As UInteger, ByVal offset As UInteger, <[In](), Out()> ByVal buffer As Byte(), ByVal length As UInteger) As UInteger
        End Function

        <DllImport("kernel32.dll", EntryPoint:="GetLastError")>
        Private Shared Function NativeGetLastError() As UInteger
        End Function

        <SecurityPermission(SecurityAction.Demand, UnmanagedCode:=True)>
        Public Shared Function CreateDC(ByVal driver As String, ByVal device As String, ByVal output As String, ByVal initData As IntPtr) As IntPtr
            Return NativeCreateDC(driver, device, output, initData)
        End Function

        <SecurityPermission(SecurityAction.Demand, UnmanagedCode:=True)>
        Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Integer
            Return NativeDeleteDC(hdc)
        End Function

        <SecurityPermission(SecurityAction.Demand, UnmanagedCode:=True)>
        Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Integer
            Return NativeDeleteObject(hObject)
        End Function

        <SecurityPermission(SecurityAction.Demand, UnmanagedCode:=True)>
        Public Shared Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
            Return NativeSelectObject(hdc, hObject)
        End Function

        <SecurityPermission(SecurityAction.Demand, UnmanagedCode:=True)>
        Public Shared Function GetFontData(ByVal hdc As IntPtr, ByVal table As UInteger, ByVal offset As UInteger, <[In](), Out()> ByVal buffer As Byte(), ByVal length As UInteger) As UInteger
            Return NativeGetFontData(hdc, table, offset, buffer, length)
        End Function

        <SecurityPermission(SecurityAction.Demand, UnmanagedCode:=True)>
        Public Shared Function GetLastError() As UInteger
            ' GetLastWin32Error returns a signed Integer; widening it to Long and masking it to 32
            ' bits lets CUInt accept codes with the top bit set, so -1 becomes 4294967295 instead
            ' of overflowing.
            Return CUInt(Marshal.GetLastWin32Error() And &HFFFFFFFFL)
        End Function

        ''' <summary>
        ''' Every other member is shared, so an instance carries no state.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
End Namespace
