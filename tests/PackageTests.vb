''' <summary>
''' Tests the library package: deploying on a fresh phone, uninstalling, rolling back an older
''' package at start, extracting and deleting the package file, and a fix with a chosen device
''' profile. Removal goes through Device.DMProcessConfigXML. It finds each package's record under
''' \Windows\AppMgr and deletes the files and registry values the record lists.
''' </summary>
Public Class PackageTests
    Inherits PhoneTest

    Private Function StartDeployed() As fixOperaFlash.mForm
        Dim f = StartForm()
        f.btnDeploy.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub DeployOnFreshPhoneShowsTabsAndBothLibraries()
        Dim f = StartDeployed()
        Assert.True(f.tabCtrl.Visible)
        Assert.Equal("Pack: 1.3.2.0", f.lblPackVersion.Text)
        Assert.Contains(FlashDll, f.currDLL.Items.Cast(Of String)())
        Assert.Contains(IEActiveXDll, f.currDLL.Items.Cast(Of String)())
        ' The package file must not remain on the phone after the deploy.
        Assert.False(File.Exists("\Windows\FlashLib.cab"))
    End Sub

    <Fact>
    Public Sub UninstallRemovesPackageAndLibraries()
        Dim f = StartDeployed()
        Assert.True(File.Exists(FlashDll))
        Answer("Yes")
        f.miUninstall.PerformClick()
        ' Uninstall deletes the AppMgr record and the files it lists, so the package version reads
        ' not installed.
        Assert.Equal("not installed", fixOperaFlash.mRegistry.GetPackageVersion())
        Assert.False(File.Exists(FlashDll))
        Assert.False(File.Exists(IEActiveXDll))
        Assert.True(f.btnDeploy.Visible)
    End Sub

    <Fact>
    Public Sub UninstallWhenNothingIsInstalledShowsTheError()
        Dim f = StartForm()
        Answer("Yes")
        f.miUninstall.PerformClick()
        ' With no AppMgr record, DMProcessConfigXML returns its not-installed code, which the
        ' label is expected to show as Error # followed by digits.
        Assert.Matches("Error #\d+", f.lblDeploy.Text)
    End Sub

    <Fact>
    Public Sub StartWithOlderPackageRollsBack()
        PutFile(FlashDll, "")
        ' A minimal record that lists only flash.dll under \Windows\Macromedia, so an uninstall
        ' can find it and delete FlashDll.
        PutFile("\Windows\AppMgr\aDEO Flash Libraries.xml", "<wap-provisioningdoc><characteristic type=""FileOperation""><characteristic type=""\Windows\Macromedia""><characteristic type=""flash.dll""><characteristic type=""Extract""><parm name=""Source"" value=""flash.dll""/></characteristic></characteristic></characteristic></characteristic></wap-provisioningdoc>")
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "FlashLibPackage", "1_2_0_0")
        Registry.SetValue("HKEY_CLASSES_ROOT\CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}\InprocServer32", "", FlashDll)

        ' The rollback shows two OK dialogs captioned Uninstall and ends with the soft reset that
        ' Device.SoftReset prints.
        Answer("OK", "OK")
        Dim output As String = OutputOf(Sub() StartForm())

        Assert.Equal({"Uninstall", "Uninstall"}, Captions)
        Assert.Contains("soft reset", output)
        Assert.False(File.Exists(FlashDll))
        Assert.Equal("not installed", fixOperaFlash.mRegistry.GetPackageVersion())
        Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}"))
    End Sub

    <Fact>
    Public Sub ExtractWritesThePackageAndDeleteRemovesIt()
        Dim f = StartForm()
        Answer("OK")
        f.miExtract.PerformClick()
        Assert.True(File.Exists("\Windows\FlashLib.cab"))
        ' The extracted file must match the size of FlashLib.cab shipped beside the tests.
        Assert.Equal(New FileInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FlashLib.cab")).Length, New FileInfo("\Windows\FlashLib.cab").Length)

        Answer("OK")
        f.miDeletePack.PerformClick()
        Assert.False(File.Exists("\Windows\FlashLib.cab"))
        Assert.Equal(0, Unanswered)
    End Sub

    <Fact>
    Public Sub FixWithUAProfDeviceWritesItsUrlAndThePlugin()
        PutOpera9()
        PutDataFile()
        Dim f = StartFixTab()
        ' The chosen profile and language build both the UAProf URL and the user agent. De becomes
        ' de in both, and 9.70 comes from the Preference URL that PutOpera9 writes.
        f.UAProfDevice.SelectedIndex = f.UAProfDevice.Items.IndexOf("HTC Touch HD")
        f.UALanguage.Text = "De"

        Answer("Yes", "Cancel")
        f.btnFix.PerformClick()

        Dim opera As String = File.ReadAllText("\Windows\Opera9\opera.ini")
        Assert.Contains("UAProf URL=http://uaprof.example/htc/touch-hd/opera-9.70-de.xml", opera)
        Assert.Contains("Custom User-Agent=HTC_Touch_HD Opera/9.70 (Windows NT 5.1; U; de)", opera)
        Assert.True(File.Exists("\Windows\Opera9\plugins\NPFL3ppc.dll"))

        ' Adds a section holding only a UAProf URL to the data file and the combo, to check that a
        ' device without a user agent still gets its URL written.
        File.AppendAllText("\Windows\fixOperaFlash.ini", vbCrLf & "[No UA]" & vbCrLf & "UAProf URL=http://uaprof.example/no-ua.xml" & vbCrLf)
        f.UAProfDevice.Items.Add("No UA")
        f.tabCtrl.SelectedIndex = 1
        f.UAProfDevice.SelectedIndex = f.UAProfDevice.Items.IndexOf("No UA")
        Answer("Yes", "Cancel")
        f.btnFix.PerformClick()
        Assert.Contains("UAProf URL=http://uaprof.example/no-ua.xml", File.ReadAllText("\Windows\Opera9\opera.ini"))
        Assert.Equal(0, Unanswered)
    End Sub

End Class
