''' <summary>
''' Tests the form's first state: a fresh phone with no package shows only Deploy. Mimic Deployment
''' shows the tabs and fills the FIX tab from the opera.ini that PutOpera9 writes.
''' </summary>
Public Class StartTests
    Inherits PhoneTest

    <Fact>
    Public Sub FreshPhoneShowsOnlyDeploy()
        Dim f = StartForm()
        Assert.True(f.btnDeploy.Visible)
        Assert.False(f.tabCtrl.Visible)
        Assert.False(f.silentDeploy.Visible)
        Assert.Equal("App: " & GetType(fixOperaFlash.mForm).Assembly.GetName().Version.ToString(), f.lblAppVersion.Text)
        Assert.Equal("Pack: not installed", f.lblPackVersion.Text)
    End Sub

    <Fact>
    Public Sub MimicDeploymentShowsTabsAndFillsFixTab()
        PutOpera9()
        Dim f = StartForm()
        f.miMimicDeployment.PerformClick()
        Assert.True(f.tabCtrl.Visible)
        Assert.False(f.btnDeploy.Visible)
        Assert.StartsWith("\Windows\Opera9\", f.OperaRoot.Text)
        Assert.Equal(Drawing.Color.LightGreen, f.OperaRoot.BackColor)
        Assert.Equal("9.70", f.OperaVersion.Text)
        ' Size=6144 shows as 6 and Maximum Allowed Tabs=3 as 3; with no language set anywhere, En
        ' is expected.
        Assert.Equal(6, f.DiskCache.Value)
        Assert.Equal(3, f.MaxTabs.Value)
        Assert.Equal("En", f.UALanguage.Text)
        Assert.True(f.btnFix.Enabled)
    End Sub

End Class
