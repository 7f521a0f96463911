''' <summary>
''' Main window of a Windows Forms tool that registers or unregisters ActiveX libraries, patches
''' browser settings files and registry keys, and restores, rolls back or uninstalls those changes.
''' On load it closes at once if GetOperaIsRunning reports the browser as running; otherwise it sets
''' defaults and calls RebuildForm, which uses the package version to show either the Deploy button
''' alone or the full tab control. Risky menu actions are guarded by WarningMessage, and the patch
''' and restore buttons also need a Yes answer and a browser that is not running. After most
''' changes, handlers re-query the registered library name and version into labels or call
''' RebuildForm, so the window tracks the real state. State is shared through controls: currDLL,
''' lblCurrDLL and OperaRoot.Text drive which library is acted on and which file is opened.
''' </summary>
Public Class mForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " STEP ONE - Initialize the Form "

    ' This event will occur when the form loads.
    Private Sub mForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Check is Opera running
        If GetOperaIsRunning() Then
            ' Closing from Load means the window is never shown to the user.
            Me.Close()
            ' Exit Sub keeps SetFormDefalts and RebuildForm from running on a form that is already
            ' closing.
            Exit Sub
        End If

        ' Initialize the form
        SetFormDefalts()
        ' RebuildForm runs after the defaults are set, so its view choice starts from a known
        ' state.
        RebuildForm()
    End Sub

#End Region

    ' This event will occur when Register button is clicked.
    Private Sub btnRegDLL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegDLL.Click
        ' Only the two known library names act here; any other combo text registers nothing, but
        ' the labels below still refresh.
        If currDLL.Text = _dll_flash Then
            Try
                flash.DllRegisterServer()
            Catch ex As Exception
                ' A failed registration is reported but not rethrown, so the labels are still
                ' refreshed from the real state.
                Msg(ex.Message)
            End Try
        ElseIf currDLL.Text = _dll_IEActiveX Then
            Try
                IEActiveX.DllRegisterServer()
            Catch ex As Exception
                Msg(ex.Message)
            End Try
        End If
        ' The labels are re-queried rather than copied from currDLL.Text, so a failed registration
        ' shows the library that is actually registered.
        lblCurrDLL.Text = GetCurrDLLName()
        lblDLLVersion.Text = GetCurrDLLVersion()
    End Sub

    ' This event will occur when Unregister button is clicked.
    Private Sub btnUnRegDLL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnRegDLL.Click
        UnregisterActiveXLibraries()
        ' Resetting to index 0 raises SelectedIndexChanged when the index differs, which runs
        ' ManipulateFormObjects.
        currDLL.SelectedIndex = 0
        ' Changing this label's text raises lblCurrDLL_TextChanged, which also calls
        ' ManipulateFormObjects.
        lblCurrDLL.Text = GetCurrDLLName()
        lblDLLVersion.Text = GetCurrDLLVersion()
    End Sub

    ' This event will occur when choosing DLLs from the combo box.
    Private Sub currDLL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles currDLL.SelectedIndexChanged
        ManipulateFormObjects()
    End Sub

    ' This event will occur when the Fix button is clicked.
    Private Sub btnFix_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFix.Click
        ' No is the default button, and AndAlso checks the running browser only after a Yes; if it
        ' is running, nothing is patched.
        If MessageBox.Show("Are you sure you want to patch Opera settings?", "Patch", MessageBoxButtons.YesNo, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes AndAlso Not GetOperaIsRunning() Then
            Cursor.Current = Cursors.WaitCursor
            ' The log box is cleared so the saved log holds only this run's output.
            LogWindow.Text = Nothing
            PrintInformation()
            ' Registry keys are fixed before the INI files are patched, and the backup check
            ' follows the patch so the restore options reflect any new backup files.
            fixRegistryKeys()
            PatchINIFiles()
            BackupFilesExists() ' Check is "axobjects.bup" and "opera.bup" exists
            ' The log is saved only after every patch step has written to LogWindow.
            SaveLogFile()
            ' The wait cursor is restored before SoftReset runs.
            Cursor.Current = Cursors.Default
            SoftReset("Patch", True)
        End If
    End Sub

    ' This event will occur when the Deploy button is clicked.
    Private Sub btnDeploy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeploy.Click
        Deploy()
        RebuildForm()
        ' deleteDeploy copies silentDeploy's visibility from before the next line runs, so on the
        ' first deploy, with silentDeploy hidden, deleteDeploy stays hidden.
        If Not silentDeploy.Checked = True Then
            deleteDeploy.Visible = silentDeploy.Visible
        End If
        ' silentDeploy is shown only after any deploy, so it appears from the second click on.
        silentDeploy.Visible = True
    End Sub

    Public Sub RebuildForm()
        ' The version string decides the view: "not installed" or the bundled cab version keep the
        ' tool's own UI, and any other version triggers a rollback.
        Select Case GetPackageVersion()

            Case "not installed", _cab_FlashLib_version
                ' When nothing is deployed, only the Deploy button is offered and the tabs and
                ' info items are hidden.
                If DLLsAreDeployed() = False Then
                    miPrintInfo.Enabled = False  ' Disable miPrintInfo item
                    miViewINI.Enabled = False  ' Disable miViewINI item
                    tabCtrl.Visible = False
                    btnDeploy.Visible = True
                Else
                    ' The lists are filled before currDLL.Text is set below, so that text can
                    ' match an item.
                    PopulateDLLlist() ' Add available Flash libraries
                    PopulateUAProfList() ' Populate UAProf Device Combobox
                    PopulateLangList() ' Populate UALanguge Combobox

                    lblCurrDLL.Text = GetCurrDLLName() ' Get currenct DLL name
                    ' The combo box is set to match the label; if this changes the selection,
                    ' SelectedIndexChanged runs ManipulateFormObjects.
                    currDLL.Text = lblCurrDLL.Text ' Get currenct DLL name
                    lblDLLVersion.Text = GetCurrDLLVersion() ' Set DLL version beloww combo box

                    GetOperaRootFolder(True) ' Set Opera's root folder
                    BackupFilesExists() ' Check is "axobjects.bup" and "opera.bup" exists

                    btnDeploy.Visible = False
                    miPrintInfo.Enabled = True
                    tabCtrl.Visible = True
                End If
            Case Else
                ' A package of any other version is treated as foreign, and all changes are rolled
                ' back.
                RollbackAllChanges(True)
        End Select
    End Sub

    ''' <summary>
    ''' Enables the plugin controls only while patchOpera is checked, and returns the device combo
    ''' to its first entry each time.
    ''' </summary>
    Private Sub RebuildCheckBoxes()
        enablePligins.Enabled = patchOpera.Checked
        regNPFL3ppc.Enabled = patchOpera.Checked
        ' Resetting to index 0 can change UAProfDevice's text, and then its TextChanged handler
        ' runs ManipulateFormObjects.
        UAProfDevice.SelectedIndex = 0
        UAProfDevice.Enabled = patchOpera.Checked
    End Sub

    ' This event will occur when the Restore button is clicked.
    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        ' Uses the same guard as Patch: No is the default, and the running browser is checked only
        ' after a Yes.
        If MessageBox.Show("Are you sure you want to restore your files?", "Restore", MessageBoxButtons.YesNo, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes AndAlso Not GetOperaIsRunning() Then
            RestoreBackupFiles(False)
            ' The root folder is re-read after the restore so the form reflects the restored
            ' files.
            GetOperaRootFolder(False)
        End If
    End Sub

    ' This event will happen when the Rollback button is clicked.
    Private Sub btnRollback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRollback.Click
        ' Rollback has no confirmation dialog; it is blocked only while the browser runs.
        If Not GetOperaIsRunning() Then
            RollbackAllChanges(False)
        End If
    End Sub

    ' This event will happen when the Tools > Flash version sub-menu item is clicked.
    Private Sub miCheckFlash_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCheckFlash.Click
        ' Process.Start with an address opens it through the shell's default handler.
        Process.Start("http://www.cecity.com/flashVersion.html", "")
    End Sub

    ' This event will happen when the Tools > User Agent string sub-menu item is clicked.
    Private Sub miUAString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miUAString.Click
        Process.Start("http://www.esperance-linux.co.uk/misc/UserAgent.php", "")
    End Sub

    ' This event will happen when the home link is clicked.
    Private Sub linkHome_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start("http://www.home-page.example/download.html", "")
    End Sub

    ' This event will happen when the donate link is clicked.
    Private Sub donate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations%40mail%2eexample&no_shipping=1&no_note=1&tax=0&currency_code=EUR&bn=PP%2dDonationsBF&charset=UTF%2d8", "")
    End Sub

    ' This event will happen when the forum link is clicked.
    Private Sub linkForum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start("http://forum.xda-developers.com/showthread.php?p=4273634", "")
    End Sub

    Private Sub miExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExit.Click
        ' The form closes only when WarningMessage returns True.
        If WarningMessage() Then Me.Close()
    End Sub

    Private Sub miOpera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOpera.Click
        ' Each file viewer builds its path from the current OperaRoot.Text, so editing that box
        ' changes which file is opened.
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_opera))
    End Sub

    Private Sub miOpera1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOpera1.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_opera1))
    End Sub

    Private Sub miAxobjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAxobjects.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_axobjects))
    End Sub

    Private Sub miInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miInput.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_input))
    End Sub

    Private Sub miOverride_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOverride.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_override))
    End Sub

    Private Sub miOverrideDownloaded_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miOverrideDownloaded.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_override_downloaded))
    End Sub

    Private Sub miXmlentities_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miXmlentities.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _ini_xmlentities))
    End Sub

    Private Sub miAxobjectsB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAxobjectsB.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _bup_axobjects))
    End Sub

    Private Sub miOperaB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOperaB.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _bup_opera))
    End Sub

    Private Sub miOpera1B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOpera1B.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _bup_opera1))
    End Sub

    Private Sub miErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miErrors.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _log_errors))
    End Sub
    Private Sub miFixOperaFlash_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miFixOperaFlash.Click
        ShowINIContent(CombinePath(OperaRoot.Text, _log_patch))
    End Sub
    Private Sub patchOpera_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles patchOpera.Click
        RebuildCheckBoxes()
    End Sub

    Private Sub miDefautBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDefautBrowser.Click
        SetOperaAsDefaultBrowser()
    End Sub

    Private Sub miPushInternet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPushInternet.Click
        SetPushInternet()
        SoftReset("Push Internet", True)
    End Sub

    Private Sub miPrintInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrintInfo.Click
        PrintInformation()
    End Sub

    Private Sub SafeMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SafeMode.Click
        ManipulateFormObjects()
    End Sub

    Private Sub miMimicDeployment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miMimicDeployment.Click
        ' The menu item's check mark is toggled here before RebuildForm recomputes the view.
        If Not miMimicDeployment.Checked Then
            miMimicDeployment.Checked = True
        Else
            miMimicDeployment.Checked = False
        End If
        RebuildForm()
    End Sub

    Private Sub miExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExtract.Click
        ' Extract's Boolean result picks the message; both messages use the same information icon.
        If Extract("FlashLib.cab", _cab_FlashLib) Then
            MsgBox("Successfully extracted", vbInformation, "Advanced")
        Else
            MsgBox("Extraction failed", vbInformation, "Advanced")
        End If
    End Sub

    Private Sub miDeploy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDeploy.Click
        If WarningMessage() Then
            ' silentDeploy is cleared before Deploy, so this deploy runs with that option off.
            PrepareFormForUninstall()
            silentDeploy.Checked = False
            Deploy()
            RebuildForm()
        End If
    End Sub

    Private Sub miUninstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUninstall.Click
        If WarningMessage() Then
            PrepareFormForUninstall()
            ' Libraries are unregistered before the package is removed, and RebuildForm then
            ' re-evaluates the package version.
            UnregisterActiveXLibraries()
            UninstallPackage()
            RebuildForm()
        End If
    End Sub

    Private Sub miDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDelete.Click
        If WarningMessage() Then
            ' Same sequence as Uninstall but without UninstallPackage, so the package itself stays
            ' in place.
            PrepareFormForUninstall()
            UnregisterActiveXLibraries()
            RebuildForm()
        End If
    End Sub

    Private Sub miDeletePack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDeletePack.Click
        ' Unlike its sibling items, this action runs without WarningMessage.
        DeleteFlashPackage()
    End Sub

    Private Sub miUnregister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnregister.Click
        If WarningMessage() Then
            UnregisterActiveXLibraries()
            RebuildForm()
        End If
    End Sub

    Private Sub lblCurrDLL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCurrDLL.TextChanged
        ' Any code that sets lblCurrDLL.Text also refreshes the dependent controls through this
        ' handler.
        ManipulateFormObjects()
    End Sub

    Private Sub miReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReset.Click
        If WarningMessage() Then ConfigWrapper.ResetUnit()
    End Sub

    Private Sub miDelUserPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDelUserPrefs.Click
        If WarningMessage() Then DelUserPrefs()
    End Sub

    Private Sub UAProfDevice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UAProfDevice.TextChanged
        ManipulateFormObjects()
    End Sub

    Private Sub OperaRoot_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperaRoot.TextChanged
        ' This runs on every text change, so each keystroke in the root box re-reads the folder.
        GetOperaRootFolder(False)
    End Sub

    Private Sub DiskCache_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiskCache.ValueChanged
        ' For example, a value of 20 gives "20MB Cache", with no space before MB.
        lblCache.Text = DiskCache.Value.ToString + "MB Cache"
    End Sub

    Private Sub MaxTabs_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxTabs.ValueChanged
        ' For example, a value of 8 gives "8 Tabs".
        lblTabs.Text = MaxTabs.Value.ToString + " Tabs"
    End Sub

    Private Sub miCache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCache.Click
        If WarningMessage() Then FlushDirectory()
    End Sub

    Private Sub miFreeRAM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miFreeRAM.Click
        If WarningMessage() Then FreeExtraRAM()
    End Sub

    Private Sub miDebug_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDebug.Click
        ' The debug check mark is toggled by hand, the same way as miMimicDeployment.
        If miDebug.Checked Then
            miDebug.Checked = False
        Else
            miDebug.Checked = True
        End If
    End Sub

    Private Sub miOperaIsRunning_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miOperaIsRunning.Click
        ' This runs with no confirmation and no running-browser check.
        SetOperaIsNotRunning()
    End Sub

End Class
