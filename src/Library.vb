' Declares native entry points for platform calls: a kernel IO control call and a free routine
' from coredll.dll, the COM self-registration exports of two DLLs loaded from fixed paths, and an
' XML configuration processor that returns an output pointer.
Imports System.Runtime.InteropServices

Module Library

    Public Class coredll

        ''' <summary>
        ''' SetLastError keeps the native error code for Marshal.GetLastWin32Error after a failed
        ''' call.
        ''' </summary>
        <DllImport("coredll.dll", SetLastError:=True)> _
        Friend Shared Function KernelIoControl(ByVal dwIoControlCode As UInteger, ByVal lpInBuf As IntPtr, ByVal nInBufSize As Integer, ByVal lpOutBuf As Byte(), ByVal nOutBufSize As Integer, ByRef lpBytesReturned As Integer) As Boolean
        End Function

        <DllImport("coredll.dll")> _
        Friend Shared Sub free(ByVal ptr As IntPtr)
        End Sub
    End Class

    Public Class IEActiveX

        ''' <summary>
        ''' These are the standard COM self-registration exports; the Integer is an HRESULT, and a
        ''' negative value means failure.
        ''' </summary>
        <DllImport("\Windows\IEActiveX.dll")> _
        Friend Shared Function DllRegisterServer() As Integer
        End Function

        <DllImport("\Windows\IEActiveX.dll")> _
        Friend Shared Function DllUnregisterServer() As Integer

        End Function
    End Class

    Public Class flash
        <DllImport("\Windows\Macromedia\flash.dll")> _
        Friend Shared Function DllRegisterServer() As Integer
        End Function

        <DllImport("\Windows\Macromedia\flash.dll")> _
        Friend Shared Function DllUnregisterServer() As Integer

        End Function

    End Class

    Public Class aygshell
        <DllImport("aygshell.dll")> _
        Friend Shared Function DMProcessConfigXML(ByVal xmlIn As String, ByVal flag As UInteger, ByRef xmlOutPtr As IntPtr) As UInteger
        End Function
    End Class
End Module
