''' <summary>
''' Stand-in for the phone's device libraries: what coredll.dll, aygshell.dll and the two ActiveX
''' libraries do, called by the native stand-in (device.c) inside the program's own process.
''' </summary>
Public Class Device

    Private Const FlashClsid As String = "CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}"

    ''' <summary>KernelIoControl(IOCTL_HAL_REBOOT): the soft reset.</summary>
    Public Shared Function SoftReset() As Boolean
        Console.WriteLine("soft reset")
        Return True
    End Function

    ''' <summary>The library registers its own device path as the Flash control's server.</summary>
    Public Shared Function DllRegisterServer(ByVal libraryPath As String) As Integer
        Registry.SetValue("HKEY_CLASSES_ROOT\" & FlashClsid & "\InprocServer32", "", libraryPath)
        Return 0
    End Function

    Public Shared Function DllUnregisterServer(ByVal libraryPath As String) As Integer
        Registry.ClassesRoot.DeleteSubKeyTree(FlashClsid, False)
        Return 0
    End Function

End Class
