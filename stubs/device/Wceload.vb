''' <summary>
''' Stand-in for the phone's package installer wceload.exe (run through stubs/bin/wceload.exe):
''' "/delete N" "cab" "/silent". Unpacks the cab with cabextract, applies its _setup.xml, keeps the
''' applied document in \Windows\AppMgr for the uninstall, and deletes the cab for /delete 1.
''' </summary>
Module Wceload

    Function Main(ByVal args As String()) As Integer
        Dim cab As String = Nothing
        Dim deleteCab As Boolean = False
        Dim i As Integer = 0
        While i < args.Length
            Select Case args(i).ToLower()
                Case "/delete"
                    i += 1
                    deleteCab = args(i) = "1"
                Case "/silent"
                Case Else
                    cab = args(i)
            End Select
            i += 1
        End While
        If cab Is Nothing OrElse Not File.Exists(cab) Then
            Console.Error.WriteLine("wceload: no package " & cab)
            Return 1
        End If

        Dim unpacked As String = Path.Combine(Path.GetTempPath(), "wceload-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(unpacked)
        Try
            Dim unpack As Process = Process.Start(New ProcessStartInfo("cabextract", "-q -d """ & unpacked & """ """ & cab.Replace("\", "/") & """") With {.UseShellExecute = False})
            unpack.WaitForExit()
            Dim setupFile As String = Path.Combine(unpacked, "_setup.xml")
            If unpack.ExitCode <> 0 OrElse Not File.Exists(setupFile) Then
                Console.Error.WriteLine("wceload: cannot read the package " & cab)
                Return 2
            End If
            Dim setup As New XmlDocument()
            setup.Load(setupFile)
            Device.ApplyPackage(setup, True, unpacked)
            Directory.CreateDirectory(Device.AppMgr)
            setup.Save(Device.AppMgr & setup.SelectSingleNode("//characteristic[@type='Install']/parm[@name='AppName']/@value").Value & ".xml")
        Finally
            Directory.Delete(unpacked, True)
        End Try

        If deleteCab Then File.Delete(cab)
        Return 0
    End Function

End Module
