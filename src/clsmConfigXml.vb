Friend Module mConfigLib
Public Class ConfigWrapper

    Friend Const IOCTL_HAL_REBOOT As UInt32 = &H101003C


    ' Processes XML which defines changes
    Public Shared Function ProcessXml(ByVal xml As String) As String
        ' Defaults to Process, which applies the XML instead of only returning metadata.
        Return ProcessXml(xml, ConfigFlag.Process)
    End Function

    ' Processes XML which defines changes
    Public Shared Function ProcessXml(ByVal xml As String, ByVal flag As ConfigFlag) As String

        Dim hResult As Long
        Dim ptr As IntPtr

        hResult = Library.aygshell.DMProcessConfigXML(xml, flag, ptr)
        Library.coredll.free(ptr)
        ' Returns the HRESULT as a decimal string, not the XML written to ptr; "0" means success.
        Return hResult.ToString

    End Function

    ' Soft resets the unit
    Public Shared Sub ResetUnit()
        Dim bytesReturned As Integer = 0
        ' The reboot request takes no input or output buffers.
        Library.coredll.KernelIoControl(IOCTL_HAL_REBOOT, IntPtr.Zero, 0, Nothing, 0, bytesReturned)

    End Sub

End Class

    Public Enum ConfigFlag As UInteger
        Process = &H1 ' The default flag that will process XML
        Metadata = &H2 ' This will retrieve metadata
    End Enum

End Module
