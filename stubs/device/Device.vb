''' <summary>
''' Stand-in for the phone's device libraries: what coredll.dll, aygshell.dll and the two ActiveX
''' libraries do, called by the native stand-in (device.c) inside the program's own process.
''' </summary>
Public Class Device

    Private Const FlashClsid As String = "CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}"
    ''' <summary>Where wceload keeps the document of each installed package, by its AppName.</summary>
    Friend Const AppMgr As String = "\Windows\AppMgr\"
    ''' <summary>HRESULT for an UnInstall of a package that is not installed (file not found).</summary>
    Private Const NotInstalled As UInteger = &H80070002UI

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

    ''' <summary>
    ''' aygshell's DMProcessConfigXML: applies the UnInstall characteristic of a wap-provisioningdoc
    ''' to the packages that wceload installed, removing their files, registry values and record.
    ''' </summary>
    Public Shared Function DMProcessConfigXML(ByVal xmlIn As String, ByRef xmlOut As String) As UInteger
        Dim doc As New XmlDocument()
        doc.LoadXml(xmlIn)
        For Each app As XmlElement In doc.SelectNodes("/wap-provisioningdoc/characteristic[@type='UnInstall']/characteristic[parm[@name='uninstall' and @value='1']]")
            Dim record As String = AppMgr & app.GetAttribute("type") & ".xml"
            If Not File.Exists(record) Then Return NotInstalled
            Dim setup As New XmlDocument()
            setup.Load(record)
            ApplyPackage(setup, False, Nothing)
            File.Delete(record)
        Next
        xmlOut = doc.OuterXml
        Return 0
    End Function

    ''' <summary>
    ''' Installs (from the unpacked folder) or removes the FileOperation files and the Registry
    ''' values of a package's _setup.xml.
    ''' </summary>
    Friend Shared Sub ApplyPackage(ByVal setup As XmlDocument, ByVal install As Boolean, ByVal unpacked As String)
        For Each folder As XmlElement In setup.SelectNodes("/wap-provisioningdoc/characteristic[@type='FileOperation']/characteristic")
            If install Then Directory.CreateDirectory(folder.GetAttribute("type"))
            For Each target As XmlElement In folder.SelectNodes("characteristic[characteristic/@type='Extract']")
                Dim devicePath As String = folder.GetAttribute("type") & "\" & target.GetAttribute("type")
                If install Then
                    File.Copy(Path.Combine(unpacked, target.SelectSingleNode("characteristic[@type='Extract']/parm[@name='Source']/@value").Value), devicePath, True)
                Else
                    File.Delete(devicePath)
                End If
            Next
        Next
        For Each key As XmlElement In setup.SelectNodes("/wap-provisioningdoc/characteristic[@type='Registry']/characteristic")
            Dim subKey As String = key.GetAttribute("type").Replace("HKLM\", "")
            For Each parm As XmlElement In key.SelectNodes("parm")
                If install Then
                    Dim value As Object = parm.GetAttribute("value")
                    If parm.GetAttribute("datatype") = "integer" Then value = CInt(value)
                    Registry.SetValue("HKEY_LOCAL_MACHINE\" & subKey, parm.GetAttribute("name"), value)
                Else
                    Using opened As RegistryKey = Registry.LocalMachine.OpenSubKey(subKey, True)
                        If opened IsNot Nothing Then opened.DeleteValue(parm.GetAttribute("name"), False)
                    End Using
                End If
            Next
        Next
    End Sub

End Class
