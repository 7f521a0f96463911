''' <summary>
''' Tests the menu items: viewing files and the information report in the log window, the exit
''' confirmation, two registry toggles and two registry tools. It also covers flushing the cache and
''' the warning shown when the registry marks the browser as running. Each confirmation is queued
''' through Answer before the click that opens it.
''' </summary>
Public Class MenuTests
    Inherits PhoneTest

    Private Const Root As String = "\Windows\Opera9\"

    <Fact>
    Public Sub ViewShowsTheFileAndAMissingOneAnError()
        PutOpera9()
        Dim f = StartFixTab()
        ' Viewing a file copies its text into the log window and switches to tab 2.
        f.miOpera.PerformClick()
        Assert.Equal(File.ReadAllText(Root & "opera.ini"), f.LogWindow.Text)
        Assert.Equal(2, f.tabCtrl.SelectedIndex)

        ' This item names a file not put on this phone, so the log is expected to start with the
        ' #Err: marker.
        f.miInput.PerformClick()
        Assert.StartsWith("#Err:", f.LogWindow.Text)
    End Sub

    <Fact>
    Public Sub InformationListsItsSections()
        PutOpera9()
        Dim f = StartFixTab()
        f.miPrintInfo.PerformClick()
        For Each section As String In {"[GENERAL]", "[SECURITY]", "[REGISTRY]", "[USER PREFS]", "[DISK CACHE]", "[USER AGENT]"}
            Assert.Contains(section, f.LogWindow.Text)
        Next
        ' Size=6144 comes from the Disk Cache section of the opera.ini that PutOpera9 writes, so
        ' the report is expected to copy that section's keys.
        Assert.Contains("Size=6144", f.LogWindow.Text)
    End Sub

    <Fact>
    Public Sub ExitAnsweredNoKeepsTheWindow()
        Dim f = StartForm()
        ' Answering No must leave the form open and visible; only the later Yes disposes it.
        Answer("No")
        f.miExit.PerformClick()
        Assert.False(f.IsDisposed)
        Assert.True(f.Visible)
        Answer("Yes")
        f.miExit.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub PushInternetTogglesAndReadsBack()
        Dim f = StartForm()
        ' The registry is cleaned before each test, yet the item starts checked. Each click's
        ' dialog is answered Cancel, which must not close the form.
        Assert.True(f.miPushInternet.Checked)
        Answer("Cancel")
        f.miPushInternet.PerformClick()
        Assert.False(f.miPushInternet.Checked)
        ' Unchecking writes Flags 4; checking again writes Enable 1 under a second key.
        Assert.Equal(4, Registry.GetValue("HKEY_LOCAL_MACHINE\Services\PushInternetEngine", "Flags", Nothing))

        Answer("Cancel")
        f.miPushInternet.PerformClick()
        Assert.True(f.miPushInternet.Checked)
        Assert.Equal(1, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\HTC\PushInternetEngine", "Enable", Nothing))
        Assert.False(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub DefaultBrowserTogglesAndReadsBack()
        Dim f = StartForm()
        ' No answer is queued here, so the toggle is expected to run without a confirmation
        ' dialog.
        f.miDefautBrowser.PerformClick()
        Assert.True(f.miDefautBrowser.Checked)
        Assert.Equal(0, Registry.GetValue("HKEY_CURRENT_USER\Software\HTC\Manila", "DefaultBrowserIsIE", Nothing))
        f.miDefautBrowser.PerformClick()
        Assert.False(f.miDefautBrowser.Checked)
        Assert.Equal("Internet Explorer", Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Shell\Rai\:DEFBROWSER", "0", Nothing))
    End Sub

    <Fact>
    Public Sub RegistryToolsFreeRamAndDeleteUserPrefs()
        ' Seeds a nonzero shared memory size and a User Prefs key, so both tools have something to
        ' change.
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\ResProxy", "ShareMemSize", 4096)
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\SIE\AutoVer\Opera\User Prefs", "UAProf URL", "http://uaprof.example/old.xml")
        Dim f = StartForm()
        Answer("Yes")
        f.miFreeRAM.PerformClick()
        Answer("Yes")
        f.miDelUserPrefs.PerformClick()
        Assert.Equal(0, Registry.GetValue("HKEY_LOCAL_MACHINE\Software\HTC\ResProxy", "ShareMemSize", Nothing))
        Assert.Null(Registry.LocalMachine.OpenSubKey("Software\SIE\AutoVer\Opera\User Prefs"))
    End Sub

    <Fact>
    Public Sub FlushCacheEmptiesTheRootCacheOrTheNamedOne()
        PutOpera9()
        PutFile(Root & "cache\page.dat", "x")
        Dim f = StartFixTab()
        Answer("Yes")
        f.miCache.PerformClick()
        ' With no Cache Directory4 key in opera.ini, the cache folder under the root is the one
        ' emptied.
        Assert.Empty(Directory.GetFiles(Root & "cache"))

        PutFile(Root & "cache\page.dat", "x")
        PutFile("\Windows\OperaCache\page.dat", "x")
        ' Once opera.ini names Cache Directory4, only that folder is emptied and the root cache
        ' keeps its file.
        File.AppendAllText(Root & "opera.ini", vbCrLf & "[User Prefs]" & vbCrLf & "Cache Directory4=\Windows\OperaCache" & vbCrLf)
        Answer("Yes")
        f.miCache.PerformClick()
        Assert.Empty(Directory.GetFiles("\Windows\OperaCache"))
        Assert.NotEmpty(Directory.GetFiles(Root & "cache"))
    End Sub

    <Theory>
    <InlineData("No", True)>
    <InlineData("Yes", False)>
    Public Sub OperaMarkedRunningAsksFirst(ByVal answer As String, ByVal closes As Boolean)
        ' IsRunning 1 makes the form warn while loading. Per the test data, answering No closes
        ' the form and Yes keeps it.
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Opera\Info", "IsRunning", 1)
        Me.Answer(answer)
        Dim f = fixOperaFlash.My.MyProject.Forms.mForm
        ' Mono's X11 menu code throws once the form has closed itself in Load (see the README).
        Dim thrown As Exception = Record.Exception(AddressOf f.Show)
        ' Exactly one dialog, captioned Warning, must have been answered.
        Assert.Equal({"Warning"}, Captions)
        Assert.Equal(closes, f.IsDisposed)
        If Not closes Then Assert.Null(thrown)
    End Sub

End Class
