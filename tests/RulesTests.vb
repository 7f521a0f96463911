Imports fixOperaFlash

''' <summary>
''' Calls the modules' ini, registry and tool functions directly, though several of them read or
''' write controls of the default form.
''' </summary>
Public Class RulesTests
    Inherits PhoneTest

    Private Const Ini As String = "\Windows\rules.ini"

    <Fact>
    Public Sub GetINIValueTakesTheLastMatchOfItsSectionAndSkipsComments()
        ' [S] has two k lines and [T] one. The last match in the section wins and keeps any =
        ' after the first, so the value is b=c. The ;x line counts as a comment, and the section
        ' must be passed with its brackets.
        PutFile(Ini, "[S]" & vbCrLf & "k=1" & vbCrLf & "k=b=c" & vbCrLf & ";x=5" & vbCrLf & vbCrLf & "[T]" & vbCrLf & "k=other" & vbCrLf)
        Assert.Equal("b=c", mINI.GetINIValue("[S]", "k", Ini))
        Assert.Null(mINI.GetINIValue("[S]", "x", Ini))
        Assert.Null(mINI.GetINIValue("S", "k", Ini))
    End Sub

    <Fact>
    Public Sub SetINIValueAddsASectionAndAKeyAfterItsHeader()
        PutFile(Ini, "[A]" & vbCrLf & "a=1" & vbCrLf)
        ' A missing section is appended with its key, while a key for an existing section goes
        ' right after the header, above a=1. A missing file makes SetINIValue return False.
        Assert.True(mINI.SetINIValue("[B]", "k", "v", Ini))
        Assert.True(mINI.SetINIValue("[A]", "n", "2", Ini))
        Assert.Equal("v", mINI.GetINIValue("[B]", "k", Ini))
        Assert.Contains("[A]" & vbCrLf & "n=2" & vbCrLf & "a=1", File.ReadAllText(Ini))
        Assert.False(mINI.SetINIValue("[A]", "n", "2", "\Windows\missing.ini"))
    End Sub

    <Fact>
    Public Sub DisableAndEnableINIKeyCommentItInAndOut()
        PutFile(Ini, "[A]" & vbCrLf & ";key=0" & vbCrLf & "key=1" & vbCrLf & "mykey=2" & vbCrLf)
        ' Only key=1 gets a semicolon; ;key=0 is already commented, and mykey, which merely ends
        ' in key, stays as it is.
        mINI.DisableINIKey("key", Ini)
        Assert.Equal("[A]" & vbCrLf & ";key=0" & vbCrLf & ";key=1" & vbCrLf & "mykey=2" & vbCrLf, File.ReadAllText(Ini))
        Assert.Null(mINI.GetINIValue("[A]", "key", Ini))
        ' After enabling, the last match, key=1, is read back.
        mINI.EnableINIKey("key", Ini)
        Assert.Equal("1", mINI.GetINIValue("[A]", "key", Ini))
    End Sub

    <Fact>
    Public Sub CheckAndCreateINIKeyReplacesAValueAndLeavesACommentedKey()
        Dim other As String = vbCrLf & "[B]" & vbCrLf & "k=1" & vbCrLf & "kk=1" & vbCrLf
        PutFile(Ini, "[A]" & vbCrLf & "k=1" & vbCrLf & ";c=1" & vbCrLf & other)
        ' k is replaced in place in [A], while k and kk in [B] stay. For c, which exists only
        ' commented out, the call still returns True but leaves ;c=1 untouched and adds no line.
        Assert.True(mINI.CheckAndCreateINIKey("[A]", "k", "2", Ini))
        Assert.True(mINI.CheckAndCreateINIKey("[A]", "c", "2", Ini))
        Assert.Equal("[A]" & vbCrLf & "k=2" & vbCrLf & ";c=1" & vbCrLf & other, File.ReadAllText(Ini))
    End Sub

    <Fact>
    Public Sub PrefsValuesAreWrittenReadAndTheirKeysDeleted()
        ' Prefs values go to the registry by section name and are also reported in the form's log
        ' window as #New lines.
        mRegistry.SetPrefsValue("[User Prefs]", "Maximum Allowed Tabs", 5, RegistryValueKind.DWord)
        Assert.Equal(5, mRegistry.GetPrefsValue("[User Prefs]", "Maximum Allowed Tabs"))
        Assert.Contains("#New: Maximum Allowed Tabs=5", fixOperaFlash.My.MyProject.Forms.mForm.LogWindow.Text)

        mRegistry.SetPrefsValue("[User Prefs]", "Turbo Mode", 1, RegistryValueKind.DWord)
        ' Deleting one key of the section leaves its other values in place.
        mRegistry.DeletePrefsKey("[User Prefs]", "Turbo Mode")
        Assert.Null(mRegistry.GetPrefsValue("[User Prefs]", "Turbo Mode"))
        Assert.Equal(5, mRegistry.GetPrefsValue("[User Prefs]", "Maximum Allowed Tabs"))
    End Sub

    <Fact>
    Public Sub DLLsAreDeployedNeedsALibraryAndThePackageOrMimic()
        ' DLLsAreDeployed needs a library file on the phone plus a package version. Version
        ' 1_3_2_0 passes and 1_2_0_0 does not, unless Mimic Deployment is checked.
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "FlashLibPackage", "1_3_2_0")
        Assert.False(mTools.DLLsAreDeployed())
        PutFile(IEActiveXDll, "")
        Assert.True(mTools.DLLsAreDeployed())
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "FlashLibPackage", "1_2_0_0")
        Assert.False(mTools.DLLsAreDeployed())
        fixOperaFlash.My.MyProject.Forms.mForm.miMimicDeployment.Checked = True
        Assert.True(mTools.DLLsAreDeployed())
    End Sub

    <Fact>
    Public Sub GetCurrDLLVersionKeepsEverythingAfterTheSecondUnderscore()
        PutFile(IEActiveXDll, "")
        mTools.PopulateDLLlist()
        Dim f = fixOperaFlash.My.MyProject.Forms.mForm
        f.currDLL.SelectedIndex = f.currDLL.Items.IndexOf(IEActiveXDll)
        ' The text after the second underscore, 10_1_2, becomes 10.1.2. A value without two
        ' underscores gives unknown, and combo index 0 gives Nothing.
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "AdobeFlashLite", "Adobe_FlashLite_10_1_2")
        Assert.Equal("10.1.2", mRegistry.GetCurrDLLVersion())
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "AdobeFlashLite", "FlashLite")
        Assert.Equal("unknown", mRegistry.GetCurrDLLVersion())
        f.currDLL.SelectedIndex = 0
        Assert.Null(mRegistry.GetCurrDLLVersion())
    End Sub

    <Fact>
    Public Sub ManipulateFormObjectsLocksThePatchBoxesInSafeMode()
        PutOpera9()
        Dim f = StartFixTab()
        ' Safe mode starts on and keeps the patch boxes checked but disabled. Turning it off and
        ' calling ManipulateFormObjects enables them.
        Assert.True(f.SafeMode.Checked)
        Assert.True(f.patchOpera.Checked)
        Assert.True(f.regNPFL3ppc.Checked)
        Assert.False(f.patchOpera.Enabled)

        f.SafeMode.Checked = False
        mTools.ManipulateFormObjects()
        Assert.True(f.patchOpera.Enabled)
        Assert.True(f.UALanguage.Enabled)

        ' With safe mode on, selecting index 0 unchecks the opera patch and disables the axobjects
        ' patch and the Register button.
        f.SafeMode.Checked = True
        f.currDLL.SelectedIndex = 0
        Assert.False(f.patchOpera.Checked)
        Assert.False(f.patchAxobjects.Enabled)
        Assert.False(f.btnRegDLL.Enabled)
    End Sub

End Class
