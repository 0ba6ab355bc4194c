Imports System.Runtime.InteropServices

''' <summary>
''' Loading a native library and finding one of its functions by name, for the parts that call a
''' vendor's DLL whose name comes from a setting. On Mono, the kernel32 stand-in (stubs/Kernel32)
''' serves these calls.
''' </summary>
Public Class cppInterop

    <DllImport("kernel32", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Function LoadLibrary(ByVal lpFileName As String) As IntPtr
    End Function

    <DllImport("kernel32", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Function GetProcAddress(ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr
    End Function

End Class
