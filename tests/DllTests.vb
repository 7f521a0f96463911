''' <summary>
''' Tests the DLL tab through its buttons. Each test starts from empty library files with Mimic
''' Deployment checked, then checks the labels, the combo and the class key that
''' Device.DllRegisterServer writes and Device.DllUnregisterServer deletes.
''' </summary>
Public Class DllTests
    Inherits PhoneTest

    ''' <summary>
    ''' The library files are written before the form starts, so they are on the phone when the
    ''' combo is filled.
    ''' </summary>
    Private Function StartWithLibraries() As fixOperaFlash.mForm
        PutFile(FlashDll, "")
        PutFile(IEActiveXDll, "")
        Dim f = StartForm()
        f.miMimicDeployment.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub RegisterShowsEachLibraryInTurn()
        Dim f = StartWithLibraries()
        Register(f, FlashDll)
        Assert.Equal(FlashDll, f.lblCurrDLL.Text)
        Assert.Equal("7.0.70.0", f.lblDLLVersion.Text)

        Register(f, IEActiveXDll)
        Assert.Equal(IEActiveXDll, f.lblCurrDLL.Text)
        Assert.Equal("unknown", f.lblDLLVersion.Text)
        Assert.False(f.btnRegDLL.Enabled)
    End Sub

    <Fact>
    Public Sub UnregisterEmptiesTheLibraryAndResetsTheCombo()
        Dim f = StartWithLibraries()
        Register(f, FlashDll)
        f.btnUnRegDLL.PerformClick()
        Assert.Equal("", f.lblCurrDLL.Text)
        Assert.Equal(0, f.currDLL.SelectedIndex)
        Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}"))
    End Sub

    <Fact>
    Public Sub SoftResetAnsweredYesReachesThePhone()
        Dim f = StartForm()
        Answer("Yes")
        ' The Yes is queued before the click so the timer can press it in the confirmation dialog.
        ' The output is captured to find the line Device.SoftReset prints.
        Assert.Contains("soft reset", OutputOf(AddressOf f.miReset.PerformClick))
        Assert.Equal(0, Unanswered)
    End Sub

End Class
