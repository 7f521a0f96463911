''' <summary>
''' Tests the FIX tab against an install under \Windows\Opera9: the folder check and its colours,
''' the patch of opera.ini and axobjects.ini with backups, and the registry path when no opera.ini
''' exists. It also covers debug mode and restoring from the backups. Every dialog is answered by
''' queued button names, and the form is expected to stay open afterwards.
''' </summary>
Public Class FixTests
    Inherits PhoneTest

    Private Const Root As String = "\Windows\Opera9\"

    ''' <summary>
    ''' Adds a User Agent key and an unknown section, which the fix is expected to comment out. Also
    ''' adds opera1.ini, which should end up a byte-for-byte copy of the patched opera.ini.
    ''' </summary>
    Private Shared Sub PutOperaWithExtras()
        PutOpera9()
        File.AppendAllText(Root & "opera.ini", "[User Agent]" & vbCrLf & "Spoof UserAgent ID=1" & vbCrLf & vbCrLf & "[Extra]" & vbCrLf & "Turbo Mode=1" & vbCrLf)
        PutFile(Root & "opera1.ini", "[Install]" & vbCrLf)
    End Sub

    <Fact>
    Public Sub TypedFolderWithoutIniFilesTurnsRed()
        PutOpera9()
        Dim f = StartFixTab()
        Assert.True(f.btnFix.Enabled)
        ' Setting Text runs the form's folder check: a folder without the ini files turns the box
        ' red and disables Fix.
        f.OperaRoot.Text = "\Windows\Nowhere"
        Assert.Equal(Drawing.Color.Red, f.OperaRoot.BackColor)
        Assert.False(f.btnFix.Enabled)

        ' This opera.ini has no Preference URL, and the version shown is expected to read 9.50.
        PutFile("\Windows\Unversioned\opera.ini", "[User Prefs]" & vbCrLf)
        PutFile("\Windows\Unversioned\axobjects.ini", "[Shockwave Flash]" & vbCrLf)
        f.OperaRoot.Text = "\Windows\Unversioned"
        Assert.Equal(Drawing.Color.LightGreen, f.OperaRoot.BackColor)
        Assert.Equal("9.50", f.OperaVersion.Text)
    End Sub

    <Fact>
    Public Sub FixPatchesTheIniFilesAndKeepsTheFirstBackups()
        PutOperaWithExtras()
        Dim original As String = File.ReadAllText(Root & "opera.ini")
        Dim f = StartFixTab()

        ' Each fix asks Yes and then shows a dialog answered Cancel. The fix runs twice, the
        ' second time after switching back to tab 1, so the backups checked below must still hold
        ' the first, unpatched files.
        Answer("Yes", "Cancel")
        f.btnFix.PerformClick()
        f.tabCtrl.SelectedIndex = 1
        Answer("Yes", "Cancel")
        f.btnFix.PerformClick()

        Dim axobjects As String = File.ReadAllText(Root & "axobjects.ini")
        Assert.Contains("Allow=Url|Embed|Object|Scripts", axobjects)
        Assert.Contains("CLSID={EB8B5B8E-EDB9-4180-9E2E-F8F1632DC171} #FlashLite", axobjects)
        Dim opera As String = File.ReadAllText(Root & "opera.ini")
        Assert.Contains("User JavaScript=1", opera)
        Assert.Contains("Browser JavaScript=2", opera)
        Assert.Contains("UAProf URL Enabled=0", opera)
        Assert.Contains("[fixOperaFlash]" & vbCrLf & "Version=" & fixOperaFlash.mTools.AppVersion(), opera)
        Assert.Contains(";Spoof UserAgent ID=1", opera)
        Assert.Contains(";Turbo Mode=1", opera)
        Assert.Equal(New Byte() {&HEF, &HBB, &HBF}, File.ReadAllBytes(Root & "opera.ini").Take(3).ToArray())
        Assert.Equal(File.ReadAllBytes(Root & "opera.ini"), File.ReadAllBytes(Root & "opera1.ini"))
        ' opera.bup must equal the text from before both fixes, so the second fix did not
        ' overwrite the first backup.
        Assert.Equal(original, File.ReadAllText(Root & "opera.bup"))
        Assert.Equal("[Install]" & vbCrLf, File.ReadAllText(Root & "opera1.bup"))
        Assert.Contains("[FILES]", File.ReadAllText(Root & "fixOperaFlash.log"))
        Assert.False(f.IsDisposed)
        Assert.Equal(0, Unanswered)
    End Sub

    <Fact>
    Public Sub FixOnIniLessOperaWritesThePrefsRegistry()
        PutFile(Root & "axobjects.ini", "[Shockwave Flash]" & vbCrLf)
        ' Only axobjects.ini exists, so the version comes from this registry Preference URL and
        ' the ini label is expected to read registry.
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Opera\Prefs\Install", "Preference URL", "http://prefs.example/update?product=opera&version=9.70")
        Dim f = StartFixTab()
        Assert.Equal("registry", f.lblINIname2.Text)

        Answer("Yes", "Cancel")
        f.btnFix.PerformClick()

        ' Each ini section becomes a subkey under Prefs, and the values are expected to be stored
        ' as integers.
        Assert.Equal(1, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Opera\Prefs\User Prefs", "User JavaScript", Nothing))
        Assert.Equal(2, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Opera\Prefs\User Prefs", "Browser JavaScript", Nothing))
        Assert.Equal(1, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Opera\Prefs\Install", "Browser First Time Launch", Nothing))
        Assert.Equal(fixOperaFlash.mTools.AppVersion(), Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Opera\Prefs\fixOperaFlash", "Version", Nothing))
        Assert.False(File.Exists(Root & "opera.ini"))
    End Sub

    <Fact>
    Public Sub DebugModeMakesFixWriteTheConsoleErrorLog()
        PutOpera9()
        Dim f = StartFixTab()
        ' Debug mode, switched on before the fix, makes it add the console-log keys to opera.ini.
        f.miDebug.PerformClick()
        Answer("Yes", "Cancel")
        f.btnFix.PerformClick()
        Dim opera As String = File.ReadAllText(Root & "opera.ini")
        Assert.Contains("Console Error Log Enabled=1", opera)
        Assert.Contains("Max Console Messages=256", opera)
    End Sub

    <Fact>
    Public Sub RestorePutsTheBackupsBack()
        PutOpera9()
        ' The backup's Preference URL ends in 9.50 and holds extra = signs. After the restore, the
        ' version read from opera.ini must change from 9.70 to 9.50.
        PutFile(Root & "opera.bup", "[Install]" & vbCrLf & "Preference URL=a=b=9.50" & vbCrLf)
        PutFile(Root & "axobjects.bup", "[Shockwave Flash]" & vbCrLf & "Allow=Url" & vbCrLf)
        Dim f = StartFixTab()
        Assert.True(f.btnRestore.Enabled)

        Answer("Yes")
        f.btnRestore.PerformClick()

        Assert.Equal(File.ReadAllText(Root & "opera.bup"), File.ReadAllText(Root & "opera.ini"))
        Assert.Equal(File.ReadAllText(Root & "axobjects.bup"), File.ReadAllText(Root & "axobjects.ini"))
        Assert.Equal("9.50", f.OperaVersion.Text)
    End Sub

End Class
