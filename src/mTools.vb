' Holds the shared helpers behind one form (mForm): they find browser profile folders that contain
' the required INI files, load their settings into the form's controls, and patch those settings
' either in the INI files or, when only registry preferences exist, in the registry. The module
' also unpacks an embedded library package and hands it to wceload, registers or unregisters the
' ActiveX libraries, and rolls all of this back from backup copies. State passes through the form
' itself: the root folder box's back colour marks a validated folder, and the patchOpera check
' box's colour chooses between INI and registry patching. Progress is reported to two text areas,
' LogWindow through Msg and lblDeploy through DeployOutput.
Option Explicit On
Option Strict Off

Imports System.IO
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Runtime.InteropServices

Module mTools

#Region "Constants and Enumerators"

    ' Library path and version
    Public Const _cab_FlashLib_version As String = "1.3.2.0"
    ''' <summary>
    ''' Extract writes the embedded package here, and Deploy passes the same path to wceload.
    ''' </summary>
    Public Const _cab_FlashLib As String = "\Windows\FlashLib.cab" 'The location where the FlashLib library package is deployed
    ''' <summary>
    ''' These absolute library paths are the entries PopulateDLLlist offers, the files Deploy
    ''' unregisters before installing, and the values ManipulateFormObjects compares with the
    ''' selected entry.
    ''' </summary>
    Public Const _dll_flash As String = "\Windows\Macromedia\flash.dll"
    Public Const _dll_IEActiveX As String = "\Windows\IEActiveX.dll"
    ''' <summary>
    ''' A bare file name. It is joined to the root's plugins folder by CheckAndCreatePluginsDIR and
    ''' PatchINIFiles, and it is also the suffix that GetResourceStream matches against the embedded
    ''' resources.
    ''' </summary>
    Public Const _dll_NPFL3ppc As String = "NPFL3ppc.dll"
    ''' <summary>
    ''' Both log names are relative and are joined to the selected root folder. SaveLogFile writes
    ''' the patch log, and the error log path goes into the browser's console logging settings.
    ''' </summary>
    Public Const _log_patch As String = "fixOperaFlash.log"
    Public Const _log_errors As String = "errors.log"

    ' Backup filenames
    Public Const _bup_opera As String = "opera.bup"
    ''' <summary>
    ''' Each backup name is joined to the root folder and paired with the INI of the same stem.
    ''' CreateBackUpFile writes these pairs and RestoreBackupFiles reads them back.
    ''' </summary>
    Public Const _bup_opera1 As String = "opera1.bup"
    Public Const _bup_axobjects As String = "axobjects.bup"

    ' Registry keys (and values)
    Public Const _reg_prefs As String = "HKEY_LOCAL_MACHINE\Software\Opera\Prefs\" 'Prepend the section headers with the Preferences location

    ' INI filenames
    Public Const _ini_fixOperaFlash As String = "\Windows\fixOperaFlash.ini"
    ''' <summary>
    ''' These names are relative to the selected root folder. _ini_fixOperaFlash is the exception,
    ''' being an absolute path.
    ''' </summary>
    Public Const _ini_opera As String = "opera.ini"
    Public Const _ini_opera1 As String = "opera1.ini"
    Public Const _ini_axobjects As String = "axobjects.ini"
    Public Const _ini_input As String = "input.ini"
    Public Const _ini_override As String = "override.ini"
    Public Const _ini_override_downloaded As String = "override_downloaded.ini"
    Public Const _ini_xmlentities As String = "xmlentities.ini"

    ' Shortcuts
    Public Const _shortcut_Opera9 As String = "\Windows\Opera9.exe"
    Public Const _shortcut_OperaL As String = "\Windows\OperaL.exe"

    ' Dirs
    Public Const _dir_plugins As String = "plugins"
    Public Const _dir_cache As String = "cache"

    ' Play modes
    Public Const _name_wmedia As String = "Windows Media Player"
    Public Const _name_stream As String = "Streaming Player"
    ''' <summary>
    ''' PopulatePlayModes lists each display name only when the executable beside it exists.
    ''' </summary>
    Public Const _play_wmedia As String = "\Windows\WMPlayer.exe"
    Public Const _play_stream As String = "\Windows\StreamingPlayer.exe"

    ' Flags
    Public Const _new_line As String = vbNewLine
    Public Const _separator As Char = "="c
    Public Const _comment As Char = ";"c
    ''' <summary>
    ''' Assigning _null to a Text property clears the control. It is also the default passed to the
    ''' registry lookup in CriticalINIFilesExists, so a lookup that finds nothing compares equal to
    ''' it.
    ''' </summary>
    Public Const _null As String = Nothing

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Fills the form at start-up. Version labels come first because the deploy log at the end
    ''' copies their final text, and the root folder list is filled before the fixed combo indexes
    ''' are set.
    ''' </summary>
    Sub SetFormDefalts()
        ' Appends to the designer's label text, so calling this twice would repeat the version.
        mForm.lblAppVersion.Text &= AppVersion()
        mForm.lblPackVersion.Text &= GetPackageVersion()

        ' Registry
        mForm.miDefautBrowser.Checked = GetOperaIsDefaultBrowser()
        mForm.miPushInternet.Checked = GetPushInternetState()

        ' Load dynamic objects
        PopulateRootFolders()
        PopulatePlayModes()

        ' Set indexes
        mForm.OperaVersion.SelectedIndex = 0
        mForm.PlayMode.SelectedIndex = 0

        'Filling "Deploment tab's log textbox", in default mode
        DeployOutput(Nothing, True)
        DeployOutput(mForm.lblAppVersion.Text, False)
        DeployOutput(mForm.lblPackVersion.Text, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the root folder combo from fixed candidate folders plus the program's own folder
    ''' and its profile subfolder. Only folders that hold the critical INI files are kept.
    ''' </summary>
    Sub PopulateRootFolders()
        mForm.OperaRoot.Items.Clear()
        ' Takes the folder of the running module and guarantees a trailing separator, so the two
        ' currDir entries have the same form as the fixed ones.
        Dim currDir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName) & IO.Path.DirectorySeparatorChar
        Dim opFolders() As String = { _
                "\Windows\Opera9\", _
                "\Windows\Opera9\profile\", _
                "\Application Data\Opera9\", _
                "\Application Data\Opera9\profile\", _
                "\Program Files\Opera9\", _
                "\Program Files\Opera9\profile\", _
                "\Program Files\Opera Mobile\", _
                "\Program Files\Opera Mobile\profile\", _
                currDir, _
                currDir & "profile\"}
        Dim currFolder As String

        ' CriticalINIFilesExists recolours patchAxobjects and patchOpera and relabels lblINIname2
        ' on every call. After this loop those controls therefore describe the last candidate
        ' checked, not necessarily a listed folder.
        For Each currFolder In opFolders
            ' The Contains test stops a duplicate entry when the program runs from one of the
            ' fixed candidate folders.
            If CriticalINIFilesExists(currFolder) And Not mForm.OperaRoot.Items.Contains(currFolder) Then
                mForm.OperaRoot.Items.Add(currFolder)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists every section header of the tool's own INI as a device, except the Settings section,
    ''' and then tries to preselect the device whose UAProf URL matches the registry.
    ''' </summary>
    Friend Sub PopulateUAProfList()
        If IO.File.Exists(_ini_fixOperaFlash) Then

            Dim currLine As String = Nothing
            Dim currDevice As String = Nothing

            mForm.UAProfDevice.Items.Clear()
            ' The empty first item means no device. PatchINIFiles treats SelectedIndex 0 as
            ' keep-current-values.
            mForm.UAProfDevice.Items.Add("")

            Try
                Dim sr As IO.StreamReader = IO.File.OpenText(_ini_fixOperaFlash)

                Do While sr.Peek() >= 0
                    currLine = sr.ReadLine()

                    ' Only lines that both start with "[" and end with "]" count as headers. For
                    ' example, "[Device A]" splits on "[" to "Device A]" and then on "]" to
                    ' "Device A".
                    If currLine.StartsWith("[") And currLine.EndsWith("]") Then
                        currDevice = (currLine.Split("["c))(1)
                        currDevice = (currDevice.Split("]"c))(0)

                        ' The comparison is case-sensitive, so a "[settings]" header would still
                        ' be listed as a device.
                        If Not currDevice = "Settings" Then
                            mForm.UAProfDevice.Items.Add(currDevice)
                        End If
                    End If
                Loop

                sr.Close()

                ' ChooseUAProfDevice runs only after the reader is closed and the list is
                ' complete. Any exception is logged and leaves the list partly filled.
                ChooseUAProfDevice()

            Catch ex As Exception
                Msg("#Dev:" & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the language combo from the comma-separated UALang setting, falling back to a single
    ''' "En" entry when the tool's INI is missing or the lookup throws.
    ''' </summary>
    Friend Sub PopulateLangList()
        If IO.File.Exists(_ini_fixOperaFlash) Then

            Dim langList As String()
            Dim currLang As String

            Try
                ' For example, "En,De" gives the two items "En" and "De". Split keeps empty
                ' pieces, so "En,,De" adds an empty item between them.
                langList = GetSettingsINIValue("UALang").Split(","c)
                For Each currLang In langList
                    If Not currLang Is Nothing Then
                        mForm.UALanguage.Items.Add(currLang)
                    End If
                Next

                If mForm.UALanguage.Items.Count > 0 Then
                    ' Sets the text to "En" whether or not "En" is among the loaded items.
                    mForm.UALanguage.Text = "En"
                End If

            Catch ex As Exception
                mForm.UALanguage.Items.Add("En")
                mForm.UALanguage.Text = "En"
            End Try
        Else
            mForm.UALanguage.Items.Add("En")
            mForm.UALanguage.Text = "En"
        End If
    End Sub

    ''' <summary>
    ''' Adds a play mode only for a player executable that exists, so the combo can hold zero, one
    ''' or two entries.
    ''' </summary>
    Sub PopulatePlayModes()
        If IO.File.Exists(_play_wmedia) Then
            mForm.PlayMode.Items.Add(_name_wmedia)
        End If
        If IO.File.Exists(_play_stream) Then
            mForm.PlayMode.Items.Add(_name_stream)
        End If
    End Sub

    ''' <summary>
    ''' Returns the full four-part assembly version, which PatchINIFiles and the registry branch
    ''' also store under the [fixOperaFlash] section.
    ''' </summary>
    Function AppVersion() As String
        Return Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Function

    ''' <summary>
    ''' Selects the version combo entry that matches the version read from the root's opera.ini,
    ''' using the registry preferences when the INI read fails. A version not in the list falls back
    ''' to the first entry.
    ''' </summary>
    Sub SetOperaVersion()
        Dim currVersion As String = Nothing

        Try
            ' The third "="-separated field is taken. For example, "x=y=9.50" yields "9.50". Fewer
            ' than two "=" signs raise IndexOutOfRange, which sends control to the registry
            ' fallback.
            currVersion = (GetINIValue("[Install]", "Preference URL", CombinePath(mForm.OperaRoot.Text, _ini_opera))).Split("="c)(2)

            If mForm.OperaVersion.Items.Contains(currVersion) Then
                mForm.OperaVersion.Text = currVersion
            Else
                mForm.OperaVersion.SelectedIndex = 0
            End If

        Catch ex As Exception

            ' The default "9.50" is a version already and is not split.
            currVersion = GetPrefsValue("[Install]", "Preference URL", "9.50")
            If currVersion.Contains("=") Then currVersion = currVersion.Split("="c)(2)

            If mForm.OperaVersion.Items.Contains(currVersion) Then
                mForm.OperaVersion.Text = currVersion
            Else
                mForm.OperaVersion.SelectedIndex = 0
            End If
        End Try
    End Sub

#End Region

#Region "Browser Functions"

    ''' <summary>
    ''' Clears LogWindow and writes a sectioned report of the tool, library, registry and opera.ini
    ''' settings, then switches to the third tab so the report is visible.
    ''' </summary>
    Sub PrintInformation()

        Dim currOIniFile As String = CombinePath(mForm.OperaRoot.Text, _ini_opera)
        Dim tmpDirectory As Object = Nothing
        Dim tmpString As String = "?"

        mForm.LogWindow.Text = Nothing

        Msg("[GENERAL]")
        Msg("fixOperaFlash " & mForm.lblAppVersion.Text)
        Msg("fixOperaFlash " & mForm.lblPackVersion.Text)

        Msg("Destination= " & mForm.lblINIname2.Text)
        Msg("Opera OEM= " & GetOperaVersion())
        Msg("Opera v" & mForm.OperaVersion.Text & " path= " & mForm.OperaRoot.Text)

        ' Every other listed root is reported with its own version, read the same way as in
        ' SetOperaVersion. A folder whose value cannot be split is shown as "X.XX".
        For Each tmpDirectory In mForm.OperaRoot.Items
            If tmpDirectory <> mForm.OperaRoot.Text Then

                Try
                    tmpString = (GetINIValue("[Install]", "Preference URL", CombinePath(tmpDirectory, _ini_opera))).Split("="c)(2)
                Catch ex As Exception
                    tmpString = "X.XX"
                End Try

                Msg("Extra v" & tmpString & " path= " + tmpDirectory)
            End If
        Next

        Msg("ActiveX library= " & mForm.lblCurrDLL.Text)
        Msg("ActiveX version= " & mForm.lblDLLVersion.Text)
        Msg("UAProf Device= " & mForm.UAProfDevice.Text)
        Msg("Safe mode= " & mForm.SafeMode.Checked.ToString)
        Msg(Nothing)

        Msg("[SECURITY]")
        Msg("RunActiveXControls=" & GetRunActiveXControlsKey())
        Msg("RunScripts=" & GetRunScriptsKey())
        Msg(Nothing)

        Msg("[REGISTRY]")
        Msg("Custom User-Agent=" & GetCustomUA())
        Msg("UAProf URL=" & GetRegUAProf())
        Msg("Browser Javascript=" & GetBrowserJavascript.ToString)
        Msg(Nothing)

        Msg("[USER PREFS]")
        Msg("Custom User-Agent=" & GetINIValue("[User Prefs]", "Custom User-Agent", currOIniFile))
        Msg("UAProf URL=" & GetINIValue("[User Prefs]", "UAProf URL", currOIniFile))
        Msg("UAProf URL Enabled=" & GetINIValue("[User Prefs]", "UAProf URL Enabled", currOIniFile))
        Msg("User JavaScript=" & GetINIValue("[User Prefs]", "User JavaScript", currOIniFile))
        Msg("Always load User JavaScript=" & GetINIValue("[User Prefs]", "Always load User JavaScript", currOIniFile))
        Msg("Browser JavaScript=" & GetINIValue("[User Prefs]", "Browser JavaScript", currOIniFile))
        Msg(Nothing)

        Msg("[DISK CACHE]")
        Msg("Size=" & GetINIValue("[Disk Cache]", "Size", currOIniFile))
        Msg(Nothing)

        Msg("[USER AGENT]")
        Msg("Spoof UserAgent ID=" & GetINIValue("[User Agent]", "Spoof UserAgent ID", currOIniFile))
        Msg(Nothing)

        ' Tab index 2 is the log tab that ShowINIContent also selects.
        mForm.tabCtrl.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' Each call appends one line, so Msg(Nothing) adds a blank separator line.
    ''' </summary>
    Sub Msg(ByVal txt As String)
        mForm.LogWindow.Text &= txt & _new_line
    End Sub

    ''' <summary>
    ''' Path.Combine returns path2 unchanged when path2 is rooted. FlushDirectory relies on this
    ''' when it passes full file paths.
    ''' </summary>
    Function CombinePath(ByVal path1 As String, ByVal path2 As String) As String
        Return Path.Combine(path1, path2)
    End Function

    ''' <summary>
    ''' Rebuilds the library combo with an empty first entry followed by each ActiveX library file
    ''' that exists. ManipulateFormObjects treats an empty selection as nothing chosen.
    ''' </summary>
    Sub PopulateDLLlist()
        mForm.currDLL.Items.Clear()
        mForm.currDLL.Items.Add("")

        If File.Exists(_dll_flash) Then
            mForm.currDLL.Items.Add(_dll_flash)
        End If

        If File.Exists(_dll_IEActiveX) Then
            mForm.currDLL.Items.Add(_dll_IEActiveX)
        End If
    End Sub

    ''' <summary>
    ''' And binds tighter than Or, so this reads (a library exists And the package version matches)
    ''' Or mimic deployment is checked. With mimic checked, the result is True even when no library
    ''' exists.
    ''' </summary>
    Function DLLsAreDeployed() As Boolean
        If (File.Exists(_dll_flash) Or File.Exists(_dll_IEActiveX)) _
                    And _
                GetPackageVersion() = _cab_FlashLib_version _
                Or _
                mForm.miMimicDeployment.Checked Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ensures the root's plugins folder exists, then keeps the plugin DLL in step with the
    ''' regNPFL3ppc box: it extracts the DLL when the box is checked and missing, and deletes it
    ''' when unchecked and present. Failures are logged, not thrown.
    ''' </summary>
    Sub CheckAndCreatePluginsDIR()
        Dim currPlgDir As String = CombinePath(mForm.OperaRoot.Text, _dir_plugins)
        Dim currPlgLib As String = CombinePath(currPlgDir, _dll_NPFL3ppc)

        ' Create plugins directory
        If Not Directory.Exists(currPlgDir) Then
            Try
                Directory.CreateDirectory(currPlgDir)
                Msg("#Plg: Directory created.")
            Catch ex As Exception
                Msg(ex.Message)
            End Try
        End If

        If mForm.regNPFL3ppc.Checked Then
            If Not File.Exists(currPlgLib) Then
                Try
                    ' Extract reports through lblDeploy and clears it first. Its Boolean result is
                    ' not checked here, so "successfuly" is logged even when the resource was
                    ' missing.
                    Extract(_dll_NPFL3ppc, currPlgLib)
                    Msg("#Ext: successfuly NPFL3ppc.dll")
                Catch ex As Exception
                    Msg(ex.Message)
                End Try
            Else
                Msg("#Fnd: " & currPlgLib)
            End If
        Else
            If File.Exists(currPlgLib) Then
                Try
                    File.Delete(currPlgLib)
                    Msg("#Del: successfuly NPFL3ppc.dll")
                Catch ex As Exception
                    Msg(ex.Message)
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Browser Settings Functions"

    ''' <summary>
    ''' Shows the root's disk cache size in the control in units of 1024, falling back to the
    ''' registry preference, or 4096 when that is absent too.
    ''' </summary>
    Friend Sub SetDiskCache()
        Dim tmpValue As Int32 = 0

        Try
            Dim currINI As String = CombinePath(mForm.OperaRoot.Text, _ini_opera)
            tmpValue = CInt(GetINIValue("[Disk Cache]", "Size", currINI))
            ' CInt rounds halves to even. For example, 4096 shows as 4, 1536 as 2 and 2560 as 2.
            ' PatchINIFiles multiplies by 1024 again when writing.
            mForm.DiskCache.Value = CInt(tmpValue / 1024)

        Catch ex As Exception
            tmpValue = CInt(GetPrefsValue("[Disk Cache]", "Size", 4096))
            mForm.DiskCache.Value = CInt(tmpValue / 1024)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the tab limit from opera.ini. A missing or non-numeric value throws in CInt, and the
    ''' registry preference is used instead, with 2 as its default.
    ''' </summary>
    Friend Sub SetMaxTabs()
        Try
            Dim currINI As String = CombinePath(mForm.OperaRoot.Text, _ini_opera)
            mForm.MaxTabs.Value = CInt(GetINIValue("[User Prefs]", "Maximum Allowed Tabs", currINI))
        Catch ex As Exception
            mForm.MaxTabs.Value = CInt(GetPrefsValue("[User Prefs]", "Maximum Allowed Tabs", 2))
        End Try
    End Sub

    ''' <summary>
    ''' Ticks the debug menu item when the console error log is enabled, reading opera.ini first and
    ''' the registry preference on any failure.
    ''' </summary>
    Friend Sub SetDebugMode()
        Dim retVal As String = Nothing

        Try
            Dim currINI As String = CombinePath(mForm.OperaRoot.Text, _ini_opera)
            retVal = GetINIValue("[User Prefs]", "Console Error Log Enabled", currINI)

            ' Or evaluates both sides. A non-numeric string fails the numeric comparison with 0,
            ' which routes to the registry read in the Catch block.
            If retVal Is Nothing Or retVal = 0 Then
                mForm.miDebug.Checked = False
            Else
                mForm.miDebug.Checked = True
            End If

        Catch ex As Exception
            ' Nothing in the registry falls back to 0, which leaves the item unchecked.
            retVal = GetPrefsValue("[User Prefs]", "Console Error Log Enabled", 0)

            If retVal = 0 Then
                mForm.miDebug.Checked = False
            Else
                mForm.miDebug.Checked = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validates the typed root folder, optionally replacing it with the first listed folder that
    ''' passes, then turns the form's controls on or off to match. When valid, it also reloads the
    ''' version, cache, tab and debug settings from that folder.
    ''' </summary>
    Sub GetOperaRootFolder(ByVal CheckAllItems As Boolean)
        Dim ItemIsOk As Boolean = False
        Dim newValue As String = mForm.OperaRoot.Text

        ' If not, try to add it
        If Not newValue.EndsWith(Path.DirectorySeparatorChar) Then
            newValue &= Path.DirectorySeparatorChar
        End If

        ' Each CriticalINIFilesExists call recolours patchAxobjects and patchOpera, so the colours
        ' PatchINIFiles reads later describe the folder checked last.
        If Not CriticalINIFilesExists(newValue) Then
            If CheckAllItems Then
                ItemIsOk = False

                ' Stops at the first passing item, which becomes the new text. If none passes,
                ' ItemIsOk stays False and the red state below is applied.
                For Each currItem As Object In mForm.OperaRoot.Items
                    ItemIsOk = False
                    If CriticalINIFilesExists(currItem) Then
                        ItemIsOk = True
                        newValue = currItem
                        Exit For
                    Else
                        ItemIsOk = False
                    End If
                Next
            End If
        Else
            ItemIsOk = True
        End If

        If ItemIsOk Then

            ' LightGreen is the validity flag that PatchINIFiles tests before doing any patching,
            ' so this colour has to stay in step with that check.
            mForm.OperaRoot.BackColor = Color.LightGreen
            mForm.OperaRoot.Text = newValue
            mForm.btnFix.Enabled = True
            mForm.btnRestore.Enabled = True
            mForm.miPrintInfo.Enabled = True
            mForm.miViewINI.Enabled = True
            mForm.UAProfDevice.Enabled = True
            ' These readers use OperaRoot.Text, so they must run after the normalised folder has
            ' been written back to the text.
            SetOperaVersion()
            SetDiskCache()
            SetMaxTabs()
            SetDebugMode()
        Else
            mForm.OperaRoot.BackColor = Color.Red
            mForm.btnFix.Enabled = False
            mForm.btnRestore.Enabled = False
            mForm.miViewINI.Enabled = False
            mForm.miPrintInfo.Enabled = False
            mForm.UAProfDevice.Enabled = False
        End If

        'If the Opera directory has backup files, make sure "restore" button is enabled
        BackupFilesExists()
    End Sub

    ''' <summary>
    ''' Tries each listed device in turn and stops at the first whose UAProf URL equals the registry
    ''' value, ignoring case. If none matches, the empty first item is selected.
    ''' </summary>
    Private Sub ChooseUAProfDevice()
        Dim UAProfURL As String = GetRegUAProf()
        Dim retVal As String = Nothing

        If Not (UAProfURL = Nothing) Or Not (UAProfURL = "") Then

            ' The device text is set before each GetSpecificINIValue call. On a match the method
            ' returns with that device still shown.
            For Each regProfilOption As Object In mForm.UAProfDevice.Items

                If regProfilOption <> "" Then
                    mForm.UAProfDevice.Text = regProfilOption
                    retVal = GetSpecificINIValue("UAProf URL")

                    If retVal?.ToLower = UAProfURL.ToLower Then
                        Exit Sub
                    End If
                End If
            Next
        End If

        'Select first available item if UAProf URL is not found 
        mForm.UAProfDevice.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reports UTF8 when the first bytes match one of the four listed leading-byte patterns and
    ''' ASCII otherwise. Non-seekable streams also give ASCII. The stream is opened read-only and
    ''' closed before returning.
    ''' </summary>
    Private Function GetFileEncoding(ByVal filePath As String)
        Dim encRet As Text.Encoding = Nothing
        Dim fs As FileStream = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)

        If fs.CanSeek Then

            Dim bom(3) As Byte 'We actually need only 2, but here must be 4 because of UTF32-coded files
            ' A file shorter than four bytes leaves the unread bytes at zero, and those zeros take
            ' part in the comparison below.
            fs.Read(bom, 0, 4)

            ' And binds tighter than Or, so the first line is one three-byte test and each later
            ' line is a separate alternative.
            If bom(0) = &HEF And bom(1) = &HBB And bom(2) = &HBF Or _
                (bom(0) = &HFF And bom(1) = &HFE) Or _
                (bom(0) = &HFE And bom(1) = &HFF) Or _
                (bom(0) = 0 And bom(1) = 0 And _
                 bom(2) = &HFE And bom(3) = &HFF) Then

                encRet = Text.Encoding.UTF8
            Else

                encRet = Text.Encoding.ASCII
            End If

            fs.Seek(0, SeekOrigin.Begin)
        Else

            encRet = Text.Encoding.ASCII
        End If

        fs.Close()

        Return encRet
    End Function

    ''' <summary>
    ''' Rewrites a file as UTF-8 when GetFileEncoding does not report UTF8. Encoding.UTF8 writes its
    ''' preamble, so a later GetFileEncoding call on the rewritten file reports UTF8.
    ''' </summary>
    Private Sub SetUTF8Encoding(ByVal currFile As String)

        ' Rewrite the file if it's not in UTF8 encoding
        If GetFileEncoding(currFile) IsNot Text.Encoding.UTF8 Then
            Dim sr As StreamReader = New StreamReader(currFile, Text.Encoding.ASCII)
            Dim ch As Char() = sr.ReadToEnd().ToCharArray()
            sr.Close()

            Dim sw As StreamWriter = New StreamWriter(currFile, False, Text.Encoding.UTF8)
            sw.Write(ch)
            sw.Close()
        End If
    End Sub

#End Region

#Region "Browser Settings Patching"

    ''' <summary>
    ''' Patches the selected root in a fixed order: axobjects.ini, then opera.ini, then opera1.ini
    ''' replaced by a copy of the patched opera.ini. When patchOpera is Snow, the same preferences
    ''' are written to the registry instead. A red root folder only logs an error.
    ''' </summary>
    Friend Sub PatchINIFiles()
        Msg("[FILES]")

        Dim currFile As String = Nothing
        Dim currBUP As String = Nothing
        Dim AllowPlugins As String = Nothing
        Dim NPFL3ppc As String = Nothing
        Dim MaxTabs As Int32 = 0
        Dim DiskCache As Int32 = 0
        Dim UAProfURL As String = Nothing
        Dim CustomUA As String = Nothing

        ' The disk cache control holds units of 1024. For example, 4 becomes 4096, the inverse of
        ' SetDiskCache.
        DiskCache = mForm.DiskCache.Value * 1024
        MaxTabs = mForm.MaxTabs.Value

        ' Patching the opera.ini file
        If mForm.OperaRoot.BackColor = Color.LightGreen Then

            ' Start patching "axobjects"
            currFile = CombinePath(mForm.OperaRoot.Text, _ini_axobjects)
            currBUP = CombinePath(mForm.OperaRoot.Text, _bup_axobjects)
            ' UnlockFile returns False for a missing file, so a missing or unlockable
            ' axobjects.ini is skipped and logged as "#Skp".
            If mForm.patchAxobjects.Checked And UnlockFile(currFile) Then

                ' CreateBackUpFile never overwrites an existing backup, so repeated patch runs
                ' keep the copy made before the first patch.
                CreateBackUpFile(currFile, currBUP)
                Msg("#Pch: " & currFile)
                Msg("#Old: " & GetFileEncoding(currFile).ToString)
                ' Each key goes into the [Shockwave Flash] section of axobjects.ini. The encoding
                ' is logged before and after to show whether the writes changed it.
                SetINIValue("[Shockwave Flash]", "Allow", "Url|Embed|Object|Scripts", currFile)
                SetINIValue("[Shockwave Flash]", "FileOpenName", "Adobe Flash movie (*.swf)|FutureSplash movie (*.spl)|Adobe Flash Paper (*.mfp)", currFile)
                SetINIValue("[Shockwave Flash]", "MIMEType ", " application/x-shockwave-flash|application/futuresplash", currFile)
                SetINIValue("[Shockwave Flash]", "FileExtents", "swf|spl", currFile)
                SetINIValue("[Shockwave Flash]", "Description", "Macromedia Flash Player 7.0", currFile)
                SetINIValue("[Shockwave Flash]", "Alias", "{D27CDB6E-AE6D-11cf-96B8-444553540000} #Flash (desktop)", currFile)
                SetINIValue("[Shockwave Flash]", "CLSID", "{EB8B5B8E-EDB9-4180-9E2E-F8F1632DC171} #FlashLite", currFile)
                Msg("#New: " & GetFileEncoding(currFile).ToString)
                Msg("#Pch: done" & _new_line)

            Else

                Msg("#Skp: " & currFile & _new_line)

            End If
            ' End patch "axobjects".

            ' Start patch "opera.ini"
            currFile = CombinePath(mForm.OperaRoot.Text, _ini_opera)
            currBUP = CombinePath(mForm.OperaRoot.Text, _bup_opera)
            ' White means an opera.ini exists in the root (set by CriticalINIFilesExists). Snow,
            ' handled by the ElseIf branch, means only registry preferences were found.
            If mForm.patchOpera.Checked And mForm.patchOpera.BackColor = Color.White Then

                ' Choose UAProf URL from the selected device, otherwise keep the current one
                If mForm.UAProfDevice.SelectedIndex > 0 Then
                    ' A chosen device supplies both the UAProf URL and the user agent from the
                    ' tool's INI.
                    UAProfURL = GetSpecificINIValue("UAProf URL")
                    CustomUA = GetSpecificINIValue("Custom User-Agent")
                Else
                    ' With no device chosen, the registry value is preferred and the INI value is
                    ' used only when the registry gives Nothing.
                    UAProfURL = GetRegUAProf()
                    If UAProfURL Is Nothing Then
                        UAProfURL = GetINIValue("[User Prefs]", "UAProf URL", currFile)
                    End If

                    CustomUA = GetCustomUA()
                    If CustomUA Is Nothing Then
                        CustomUA = GetINIValue("[User Prefs]", "Custom User-Agent", currFile)
                    End If
                End If

                If mForm.enablePligins.Checked Then
                    AllowPlugins = "1"
                Else
                    AllowPlugins = "0"
                End If

                ' The backup is taken before any write, so the .bup holds the unpatched file.
                If mForm.patchOpera.Checked And UnlockFile(currFile) Then

                    CreateBackUpFile(currFile, currBUP)

                    Msg("#Pch: " & currFile)
                    Msg("#Old: " & GetFileEncoding(currFile).ToString)

                    ' The user agent is written only together with a UAProf URL. Without one, only
                    ' the enabled flag is cleared and the existing URL stays.
                    If Not UAProfURL Is Nothing Then
                        SetINIValue("[User Prefs]", "UAProf URL", UAProfURL, currFile)
                        SetINIValue("[User Prefs]", "Custom User-Agent", CustomUA, currFile)
                        SetINIValue("[User Prefs]", "UAProf URL Enabled", "1", currFile)
                    Else
                        SetINIValue("[User Prefs]", "UAProf URL Enabled", "0", currFile)
                    End If

                    SetINIValue("[User Prefs]", "User JavaScript", "1", currFile)
                    SetINIValue("[User Prefs]", "Browser JavaScript", "2", currFile)
                    SetINIValue("[Extensions]", "Plugins", AllowPlugins, currFile)

                    ' Writes happen only on change. For disk cache, this also keeps FlushDirectory
                    ' from emptying the cache when the size is unchanged.
                    If Not GetINIValue("[User Prefs]", "Maximum Allowed Tabs", currFile) = MaxTabs.ToString Then
                        SetINIValue("[User Prefs]", "Maximum Allowed Tabs", MaxTabs.ToString, currFile)
                    End If

                    If Not GetINIValue("[Disk Cache]", "Size", currFile) = DiskCache.ToString Then
                        SetINIValue("[Disk Cache]", "Size", DiskCache.ToString, currFile)
                        ' FlushDirectory reads the cache location from the opera.ini just written.
                        FlushDirectory()
                    End If

                    ' Records the chosen device and the tool version in the patched file's
                    ' [fixOperaFlash] section.
                    SetINIValue("[fixOperaFlash]", "Device", mForm.UAProfDevice.Text, currFile)
                    SetINIValue("[fixOperaFlash]", "Version", AppVersion(), currFile)

                    ' Makes sure the plugin DLL state matches regNPFL3ppc before its path is
                    ' written or removed.
                    CheckAndCreatePluginsDIR()
                    If mForm.regNPFL3ppc.Checked Then
                        Dim _path As String = CombinePath(mForm.OperaRoot.Text, _dir_plugins)
                        NPFL3ppc = CombinePath(_path, _dll_NPFL3ppc)
                        SetINIValue("[User Prefs]", "NS Plugin Path", NPFL3ppc, currFile)
                    Else
                        DisableINIKey("NS Plugin Path", currFile)
                    End If

                    If mForm.miDebug.Checked Then
                        ' Set errors logging path
                        Dim LogPath As String = CombinePath(mForm.OperaRoot.Text, _log_errors)
                        SetINIValue("[User Prefs]", "Console Error Log", LogPath, currFile)
                        SetINIValue("[User Prefs]", "Console Error Log Enabled", "1", currFile)
                        SetINIValue("[User Prefs]", "Console Error Log Filter", "", currFile)
                        SetINIValue("[User Prefs]", "Max Console Messages", "256", currFile)
                    Else
                        ' Disable errors logging
                        DisableINIKey("Console Error Log", currFile)
                        DisableINIKey("Console Error Log Enabled", currFile)
                        DisableINIKey("Console Error Log Filter", currFile)
                        DisableINIKey("Max Console Messages", currFile)
                    End If

                    ' Disable settings that are not essential
                    DisableINIKey("Spoof UserAgent ID", currFile)
                    DisableINIKey("UA Post Platform", currFile)
                    DisableINIKey("URL Type", currFile)
                    DisableINIKey("Turbo Mode", currFile)

                    ' Set on every patch run, in both the INI and the registry branches.
                    SetINIValue("[Install]", "Browser First Time Launch", "1", currFile)

                    ' Make sure the file is saved in UTF-8 encoding
                    SetUTF8Encoding(currFile)

                    Msg("#New: " & GetFileEncoding(currFile).ToString)
                    Msg("#Pch: done" & _new_line)
                Else
                    Msg("#Skp: " & currFile & _new_line)
                End If

                ' Backup and replace "opera1.ini" file so it can be compatible with the main "opera.ini"
                Dim patchedINI As String = currFile
                ' opera1.ini is only replaced, never patched itself, and only when it already
                ' exists, because UnlockFile is False for a missing file.
                currFile = CombinePath(mForm.OperaRoot.Text, _ini_opera1)
                currBUP = CombinePath(mForm.OperaRoot.Text, _bup_opera1)
                If mForm.patchOpera.Checked And UnlockFile(currFile) Then

                    CreateBackUpFile(currFile, currBUP)
                    Msg("#Pch: " & currFile)
                    Msg("#Old: " & GetFileEncoding(currFile).ToString)
                    ' ReplaceFile copies opera.ini whether or not its own patch step ran, so a
                    ' skipped opera.ini is still copied over opera1.ini.
                    ReplaceFile(patchedINI, currFile)
                    Msg("#New: " & GetFileEncoding(currFile).ToString)
                    Msg("#Pch: done" & _new_line)
                Else
                    Msg("#Skp: " & currFile & _new_line)
                End If
            ElseIf mForm.patchOpera.Checked And mForm.patchOpera.BackColor = Color.Snow Then

                ' If there is no "opera.ini" but the registry keys in HKEY_LOCAL_MACHINE\Software\Opera\Prefs
                If mForm.UAProfDevice.SelectedIndex > 0 Then
                    ' Without a device, UAProfURL stays Nothing, so the registry branch only
                    ' clears the UAProf enabled flag and never reads current values.
                    UAProfURL = GetSpecificINIValue("UAProf URL")
                    CustomUA = GetSpecificINIValue("Custom User-Agent")
                End If

                If mForm.enablePligins.Checked Then
                    AllowPlugins = "1"
                Else
                    AllowPlugins = "0"
                End If

                'Write data to the registry
                Msg("[REGISTRY]")
                ' Registry numbers go in as DWord values and text as String values, mirroring the
                ' INI keys written in the branch above.
                If Not UAProfURL Is Nothing Then
                    SetPrefsValue("[User Prefs]", _
                                  "UAProf URL", _
                                  UAProfURL, _
                                  RegistryValueKind.String)
                    SetPrefsValue("[User Prefs]", _
                                  "Custom User-Agent", _
                                  CustomUA, _
                                  RegistryValueKind.String)
                    SetPrefsValue("[User Prefs]", _
                                  "UAProf URL Enabled", _
                                  1, _
                                  RegistryValueKind.DWord)
                Else
                    SetPrefsValue("[User Prefs]", _
                                  "UAProf URL Enabled", _
                                  0, _
                                  RegistryValueKind.DWord)
                End If

                SetPrefsValue("[User Prefs]", _
                              "User JavaScript", _
                              1, _
                              RegistryValueKind.DWord)
                SetPrefsValue("[User Prefs]", _
                              "Browser JavaScript", _
                              2, _
                              RegistryValueKind.DWord)
                SetPrefsValue("[Extensions]", _
                              "Plugins", _
                              CInt(AllowPlugins), _
                              RegistryValueKind.DWord)

                ' GetPrefsValue's default "0" makes a missing value count as changed for any
                ' nonzero tab limit.
                If GetPrefsValue("[User Prefs]", "Maximum Allowed Tabs", "0") <> MaxTabs.ToString Then
                    SetPrefsValue("[User Prefs]", _
                                  "Maximum Allowed Tabs", _
                                  MaxTabs, _
                                  RegistryValueKind.DWord)
                End If

                ' As in the INI branch, the cache is flushed only when the stored size changes.
                If GetPrefsValue("[Disk Cache]", "Size", "0") <> DiskCache.ToString Then
                    SetPrefsValue("[Disk Cache]", _
                                  "Size", _
                                  DiskCache, _
                                  RegistryValueKind.DWord)
                    FlushDirectory()
                End If

                SetPrefsValue("[fixOperaFlash]", _
                              "Device", _
                              mForm.UAProfDevice.Text, _
                              RegistryValueKind.String)
                SetPrefsValue("[fixOperaFlash]", _
                              "Version", _
                              AppVersion(), _
                              RegistryValueKind.String)

                ' The registry branch still uses the root folder for the plugins directory and the
                ' error log path.
                CheckAndCreatePluginsDIR()
                If mForm.regNPFL3ppc.Checked Then
                    Dim _path As String = CombinePath(mForm.OperaRoot.Text, _dir_plugins)
                    NPFL3ppc = CombinePath(_path, _dll_NPFL3ppc)
                    SetPrefsValue("[User Prefs]", _
                                  "NS Plugin Path", _
                                  NPFL3ppc, _
                                  RegistryValueKind.String)
                Else
                    DeletePrefsKey("[User Prefs]", "NS Plugin Path")
                End If

                If mForm.miDebug.Checked Then
                    ' Set errors logging path
                    Dim LogPath As String = CombinePath(mForm.OperaRoot.Text, _log_errors)
                    SetPrefsValue("[User Prefs]", _
                                  "Console Error Log", _
                                  LogPath, _
                                  RegistryValueKind.String)
                    SetPrefsValue("[User Prefs]", _
                                  "Console Error Log Enabled", _
                                  1, _
                                  RegistryValueKind.DWord)
                    SetPrefsValue("[User Prefs]", _
                                  "Console Error Log Filter", _
                                  "", _
                                  RegistryValueKind.String)
                    SetPrefsValue("[User Prefs]", _
                                  "Max Console Messages", _
                                  256, _
                                  RegistryValueKind.DWord)
                Else
                    ' Disable errors logging
                    DeletePrefsKey("[User Prefs]", "Console Error Log")
                    DeletePrefsKey("[User Prefs]", "Console Error Log Enabled")
                    DeletePrefsKey("[User Prefs]", "Console Error Log Filter")
                    DeletePrefsKey("[User Prefs]", "Max Console Messages")
                End If

                ' Delete settings that aren't essential
                DeletePrefsKey("[User Prefs]", "Turbo Mode")
                ' The registry branch deletes two [Network] values that the INI branch never
                ' touches.
                DeletePrefsKey("[User Prefs]", "URL Type")
                DeletePrefsKey("[User Agent]", "Spoof UserAgent ID")
                DeletePrefsKey("[Network]", "UA User Agent Platform")
                DeletePrefsKey("[Network]", "UA Post Platform")

                SetPrefsValue("[Install]", _
                              "Browser First Time Launch", _
                              1, _
                              RegistryValueKind.DWord)

                ' No file encoding lines are logged here because no file was written.
                Msg("#Pch: done" & _new_line)
            End If
        Else
            ' Reached when GetOperaRootFolder left the root unvalidated.
            Msg("#Err: check Opera's root folder")
        End If
    End Sub

#End Region

#Region "Flash Package deployment"

    ''' <summary>
    ''' Returns the first manifest resource whose name ends with ResourceName, or Nothing when none
    ''' matches. Suffix matching lets callers omit the resource name's prefix.
    ''' </summary>
    Private Function GetResourceStream(ByVal ResourceName As String) As IO.Stream
        Dim thisExe As Assembly
        thisExe = Assembly.GetExecutingAssembly()

        Dim file_s As IO.Stream = Nothing
        For Each currName As String In thisExe.GetManifestResourceNames()
            If currName.EndsWith(ResourceName) Then
                file_s = thisExe.GetManifestResourceStream(currName)
                Exit For
            End If
        Next
        Return file_s
    End Function

    ''' <summary>
    ''' Appends one line to the deploy label, clearing it first when cls is True, and repaints at
    ''' once so progress shows during long steps.
    ''' </summary>
    Private Sub DeployOutput(ByVal msg As String, ByVal cls As Boolean)
        If cls Then
            mForm.lblDeploy.Text = _null
        End If
        mForm.lblDeploy.Text &= msg & _new_line
        mForm.lblDeploy.Refresh()
    End Sub

    ''' <summary>
    ''' Copies an embedded resource to destination, creating the folder and replacing any existing
    ''' file. It returns True only when the full copy finished. Every outcome is written to
    ''' lblDeploy, which is cleared at the start.
    ''' </summary>
    Friend Function Extract(ByVal resourse As String, ByVal destination As String) As Boolean
        DeployOutput(Nothing, True)
        Dim deployPath As String = Path.GetDirectoryName(destination)

        Dim resourceStream As IO.Stream = GetResourceStream(resourse)
        ' A missing resource is reported as "CRC error", the same text Deploy shows when
        ' extraction fails.
        If Not IsNothing(resourceStream) Then
            ' Make the directory if it doesn't exist
            If Not Directory.Exists(deployPath) Then
                Try
                    Directory.CreateDirectory(deployPath)
                    DeployOutput("Directory created", False)
                Catch ex As Exception
                    DeployOutput("Dir creation failed", False)
                    Return False
                End Try
            Else
                DeployOutput("Directory exists", False)
            End If

            ' Re-checked because the Else branch above only reported an existing folder without
            ' confirming it.
            If Directory.Exists(deployPath) Then
                If File.Exists(destination) Then
                    ' File.Delete is not inside the Try block, so a locked old package throws to
                    ' the caller.
                    File.Delete(destination)
                    DeployOutput("Old package deleted", False)
                End If

                Dim fs As New IO.FileStream(destination, IO.FileMode.OpenOrCreate)
                ' VB array bounds are inclusive, so this buffer holds 32769 bytes. Read may return
                ' fewer bytes, and only the count returned is written.
                Dim buf(32768) As Byte
                Dim size As Int32
                Try
                    ' Stops when Read returns 0 at the end of the stream. The Finally block closes
                    ' the file on both success and failure.
                    Do
                        size = resourceStream.Read(buf, 0, buf.Length)
                        If size > 0 Then fs.Write(buf, 0, size)
                    Loop Until size <= 0
                Catch ex As Exception
                    DeployOutput(ex.Message, False)
                    Return False
                Finally
                    fs.Close()
                End Try

                DeployOutput("Package extracted", False)
                Return True
            Else
                Return False
            End If
        Else
            ' Embedded resource not found
            DeployOutput("CRC error", False)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Extracts the package, builds the wceload arguments from the form's options, unregisters any
    ''' present ActiveX library, runs wceload and waits for it, then refreshes the package version
    ''' label.
    ''' </summary>
    Friend Sub Deploy()
        Dim extracted As Boolean = Extract("FlashLib.cab", _cab_FlashLib)
        Dim switch As String = Nothing

        If mForm.deleteDeploy.Checked Then
            ' For example, with delete and silent both checked the final arguments read: /delete 1
            ' "\Windows\FlashLib.cab" /silent.
            switch = "/delete 1 "
        Else
            switch = "/delete 0 "
        End If

        ' The file Extract wrote to, quoted so wceload reads it as one argument.
        switch &= """" & _cab_FlashLib & """"

        If mForm.silentDeploy.Checked Then
            switch &= " /silent"
        End If

        ' Unregistration happens even when extraction failed, before the extracted result is
        ' checked.
        If File.Exists(_dll_flash) Then
            Library.flash.DllUnregisterServer()
            UnlockFile(_dll_flash)
        End If
        If File.Exists(_dll_IEActiveX) Then
            Library.IEActiveX.DllUnregisterServer()
            UnlockFile(_dll_IEActiveX)
        End If

        If extracted Then
            DeployOutput("Installing...", False)

            Try
                Dim procInfo As New ProcessStartInfo("wceload.exe", switch)
                Dim proc As New Process()

                proc.StartInfo = procInfo
                proc.Start()
                ' Blocks the UI thread until the installer exits, so the version label below
                ' reflects the installed package.
                proc.WaitForExit()

                ' Delete unchecked tells the user where the package was left for manual install.
                ' Delete checked without silent shows "Unknown error". Delete and silent both
                ' checked add nothing.
                If Not mForm.deleteDeploy.Checked Then
                    DeployOutput("Manually install", False)
                    DeployOutput(_cab_FlashLib, False)
                ElseIf Not mForm.silentDeploy.Checked Then
                    DeployOutput("Unknown error", False)
                End If

            Catch ex As Exception
                DeployOutput(ex.Message, False)
            End Try

        Else
            DeployOutput("CRC error", False)
        End If

        'Also update the package version on the form
        mForm.lblPackVersion.Text = "Pack: " & GetPackageVersion()
    End Sub

#End Region

#Region "Flash Library Functions"

    ''' <summary>
    ''' Sets button and checkbox states from the library selection. An empty selection disables both
    ''' buttons. A selection equal to lblCurrDLL allows unregistering and sets the patch boxes per
    ''' library. Any other selection allows registering only. Safe mode locks the boxes it sets.
    ''' </summary>
    Friend Sub ManipulateFormObjects()
        ' With nothing selected, the boxes change only in safe mode, where they are all cleared
        ' and locked.
        If mForm.currDLL.Text.Length = 0 Then

            mForm.btnRegDLL.Enabled = False
            mForm.btnUnRegDLL.Enabled = False

            If mForm.SafeMode.Checked Then
                mForm.patchAxobjects.Checked = False
                mForm.patchOpera.Checked = False
                mForm.enablePligins.Checked = False
                mForm.regNPFL3ppc.Checked = False
                mForm.patchAxobjects.Enabled = False
                mForm.patchOpera.Enabled = False
                mForm.enablePligins.Enabled = False
                mForm.regNPFL3ppc.Enabled = False
                mForm.OperaVersion.Enabled = False
                mForm.UALanguage.Enabled = False
            End If

        ElseIf mForm.lblCurrDLL.Text = mForm.currDLL.Text Then

            ' The selection equals lblCurrDLL, so the unregister button is enabled and the
            ' register button disabled.
            mForm.btnRegDLL.Enabled = False
            mForm.btnUnRegDLL.Enabled = True

            ' Both libraries tick the same three patch boxes. They differ only in regNPFL3ppc,
            ' which is cleared here and ticked for flash.dll.
            If mForm.currDLL.Text = _dll_IEActiveX Then
                If mForm.SafeMode.Checked Then
                    mForm.patchAxobjects.Checked = True
                    mForm.patchOpera.Checked = True
                    mForm.enablePligins.Checked = True
                    mForm.regNPFL3ppc.Checked = False
                    mForm.patchAxobjects.Enabled = False
                    mForm.patchOpera.Enabled = False
                    mForm.enablePligins.Enabled = False
                    mForm.regNPFL3ppc.Enabled = False
                    mForm.OperaVersion.Enabled = False
                    mForm.UALanguage.Enabled = False
                Else
                    mForm.patchAxobjects.Checked = True
                    mForm.patchOpera.Checked = True
                    mForm.enablePligins.Checked = True
                    mForm.regNPFL3ppc.Checked = False
                    mForm.patchAxobjects.Enabled = True
                    mForm.patchOpera.Enabled = True
                    mForm.enablePligins.Enabled = True
                    mForm.regNPFL3ppc.Enabled = True
                    mForm.OperaVersion.Enabled = True
                    mForm.UALanguage.Enabled = True
                End If
            ElseIf mForm.currDLL.Text = _dll_flash Then
                If mForm.SafeMode.Checked Then
                    mForm.patchAxobjects.Checked = True
                    mForm.patchOpera.Checked = True
                    mForm.enablePligins.Checked = True
                    mForm.regNPFL3ppc.Checked = True
                    mForm.patchAxobjects.Enabled = False
                    mForm.patchOpera.Enabled = False
                    mForm.enablePligins.Enabled = False
                    mForm.regNPFL3ppc.Enabled = False
                    mForm.OperaVersion.Enabled = False
                    mForm.UALanguage.Enabled = False
                Else
                    mForm.patchAxobjects.Checked = True
                    mForm.patchOpera.Checked = True
                    mForm.enablePligins.Checked = True
                    mForm.regNPFL3ppc.Checked = True
                    mForm.patchAxobjects.Enabled = True
                    mForm.patchOpera.Enabled = True
                    mForm.enablePligins.Enabled = True
                    mForm.regNPFL3ppc.Enabled = True
                    mForm.OperaVersion.Enabled = True
                    mForm.UALanguage.Enabled = True
                End If
            End If
        Else

            ' In this branch no checkbox or combo state changes, only the two buttons.
            mForm.btnRegDLL.Enabled = True
            mForm.btnUnRegDLL.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Returns True only for Yes. The default button is No, so a hasty confirm declines.
    ''' </summary>
    Friend Function WarningMessage() As Boolean
        Dim retVal As Windows.Forms.DialogResult

        retVal = MessageBox.Show("Do you want to proceed?", _
                                 "Warning", _
                                 MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Stop, _
                                 MessageBoxDefaultButton.Button2)

        If retVal = Windows.Forms.DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes every file directly inside the browser cache folder, taken from opera.ini's "Cache
    ''' Directory4" or else root\cache. Subfolders are left alone, and each locked file is logged
    ''' and skipped.
    ''' </summary>
    Sub FlushDirectory()
        Dim tmp_Folder As String = Nothing
        Dim currINI As String = CombinePath(mForm.OperaRoot.Text, _ini_opera)
        ' An unreadable or missing opera.ini in the registry branch leads to the default
        ' root\cache folder when the value comes back as Nothing.
        Dim currDRC As String = GetINIValue("[User Prefs]", "Cache Directory4", currINI)

        ' Getting the opera's cache directory
        If currDRC Is Nothing Then
            tmp_Folder = CombinePath(mForm.OperaRoot.Text, _dir_cache)
        Else
            tmp_Folder = currDRC
        End If

        ' Emptying the folder
        If Directory.Exists(tmp_Folder) Then

            Cursor.Current = Cursors.WaitCursor
            Dim tmp_File As String

            ' GetFiles returns full paths, and CombinePath returns a rooted second argument
            ' unchanged, so each delete uses the file's own path.
            For Each tmp_File In Directory.GetFiles(tmp_Folder)
                Try
                    File.Delete(CombinePath(tmp_Folder, tmp_File))
                Catch ex As Exception
                    Msg("#Lck: " & tmp_File)
                End Try
            Next
            Cursor.Current = Cursors.Default

            Msg("#Cls: " & tmp_Folder)
        End If
    End Sub

    ''' <summary>
    ''' Removes the extracted package file and reports the result in a message box titled with the
    ''' file name.
    ''' </summary>
    Sub DeleteFlashPackage()
        If File.Exists(_cab_FlashLib) Then
            Try
                File.Delete(_cab_FlashLib)
                MsgBox("Done.")
            Catch ex As Exception
                MessageBox.Show(ex.Message,
                                Path.GetFileName(_cab_FlashLib))
            End Try
        Else
            MessageBox.Show("File not found.",
                            Path.GetFileName(_cab_FlashLib))
        End If
    End Sub

    ''' <summary>
    ''' Clears all attributes, such as read-only, so later writes succeed. It returns False when the
    ''' file is missing or the attributes cannot be set, and callers use that to skip the file.
    ''' </summary>
    Function UnlockFile(ByVal pFile As String) As Boolean
        If File.Exists(pFile) Then
            Try
                Dim fInfo As New FileInfo(pFile)
                fInfo.Attributes = FileAttributes.Normal
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unregisters and deletes each listed ActiveX library that exists, then rebuilds the list so
    ''' removed files drop out. The silent argument is not read.
    ''' </summary>
    Friend Sub DeleteActiveXFiles(ByVal silent As Boolean)
        Try
            For Each ActiveXDLL As Object In mForm.currDLL.Items
                If File.Exists(ActiveXDLL) Then

                    Try
                        ' And evaluates UnlockFile even when the name does not match, so every
                        ' existing listed file has its attributes cleared.
                        If ActiveXDLL = _dll_flash And UnlockFile(ActiveXDLL) Then
                            Library.flash.DllUnregisterServer()
                            File.Delete(ActiveXDLL)
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message,
                                        Path.GetFileName(ActiveXDLL))
                    End Try

                    Try
                        If ActiveXDLL = _dll_IEActiveX And UnlockFile(ActiveXDLL) Then
                            Library.IEActiveX.DllUnregisterServer()
                            File.Delete(ActiveXDLL)
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message,
                                        Path.GetFileName(ActiveXDLL))
                    End Try

                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        PopulateDLLlist()
    End Sub

    ''' <summary>
    ''' Enables the restore button when any backup exists in the root, and each per-file restore
    ''' menu item only for its own backup.
    ''' </summary>
    Sub BackupFilesExists()
        Dim hasAxobjects As Boolean = File.Exists(CombinePath(mForm.OperaRoot.Text, _bup_axobjects))
        Dim hasOpera As Boolean = File.Exists(CombinePath(mForm.OperaRoot.Text, _bup_opera))
        Dim hasOpera1 As Boolean = File.Exists(CombinePath(mForm.OperaRoot.Text, _bup_opera1))

        'The "Restore Settings" button will be enabled as long as one backup file is present.
        If hasAxobjects Or hasOpera Or hasOpera1 Then
            mForm.btnRestore.Enabled = True
        Else
            mForm.btnRestore.Enabled = False
        End If

        'Same of above goes for the same itesms on the "Advanced" menu
        mForm.miAxobjectsB.Enabled = hasAxobjects
        mForm.miOperaB.Enabled = hasOpera
        mForm.miOpera1B.Enabled = hasOpera1
    End Sub

    ''' <summary>
    ''' Returns True when the path holds axobjects.ini and either opera.ini or registry preferences.
    ''' It also sets patchAxobjects and patchOpera colours and lblINIname2 for that path: red for
    ''' missing, White for an INI, Snow for registry only.
    ''' </summary>
    Function CriticalINIFilesExists(ByVal pPath As String) As Boolean
        Dim axobjExists As Boolean = False
        Dim operaExists As Boolean = False
        Dim allExist As Boolean = False

        If Not File.Exists(CombinePath(pPath, _ini_axobjects)) Then
            ' The colour is the only availability signal. PatchINIFiles reads it later, along with
            ' the check state.
            mForm.patchAxobjects.BackColor = Color.Red
            axobjExists = False
        Else
            mForm.patchAxobjects.BackColor = Color.White
            axobjExists = True
        End If

        '(No "opera.ini" or regky under HKEY_LOCAL_MACHINE\Software\Opera\Prefs)?
        If Not File.Exists(CombinePath(pPath, _ini_opera)) Then

            'Is this an "opera.ini"-less version of Opera (ex: Opera14judoT500r13)?
            If GetPrefsValue("[Install]", "Preference URL", _null) = _null Then

                'Neither the INI file nor the registry data was found,
                'so mark "patchOpera" as unavailable
                mForm.patchOpera.BackColor = Color.Red
                mForm.lblINIname2.Text = _ini_opera
                operaExists = False
            Else

                'There is a valid version of Opera but isn't equiped with INI files,
                'so the registry is patched instead of the INI files
                mForm.patchOpera.BackColor = Color.Snow
                ' Snow makes PatchINIFiles write the registry instead of opera.ini, and the
                ' destination label reads "registry".
                mForm.lblINIname2.Text = "registry"
                operaExists = True
            End If
        Else
            mForm.patchOpera.BackColor = Color.White
            mForm.lblINIname2.Text = _ini_opera
            operaExists = True
        End If

        ' Both files are needed for a valid root, so a folder with opera.ini but no axobjects.ini
        ' is rejected.
        If axobjExists And operaExists Then
            allExist = True
        Else
            allExist = False
        End If

        Return allExist
    End Function

    ''' <summary>
    ''' Copies pFromFile to pToFile only when the source exists and no backup exists yet, so the
    ''' earliest backup is never replaced. Errors are logged.
    ''' </summary>
    Private Sub CreateBackUpFile(ByVal pFromFile As String, _
                                 ByVal pToFile As String)
        If File.Exists(pFromFile) And Not File.Exists(pToFile) Then
            Try
                File.Copy(pFromFile, pToFile)
                Msg("#Bck: backup created")
            Catch ex As Exception
                Msg("#Bck: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes and recopies the target only when both files exist, so a missing opera1.ini is never
    ''' created here.
    ''' </summary>
    Private Sub ReplaceFile(ByVal pFromFile As String, _
                            ByVal pToFile As String)
        If File.Exists(pFromFile) And File.Exists(pToFile) Then
            Try
                File.Delete(pToFile)
                File.Copy(pFromFile, pToFile)
                Msg("#Rep: file recreated")
            Catch ex As Exception
                Msg("#Rep: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies each existing backup over its INI in the current root, for the fixed pairs axobjects,
    ''' opera and opera1. Backups are copied, not moved, so a restore can be repeated. When silent,
    ''' nothing is logged.
    ''' </summary>
    Friend Sub RestoreBackupFiles(ByVal silent As Boolean)
        Dim fileBundle(,) As String = { _
                {CombinePath(mForm.OperaRoot.Text, _bup_axobjects), _
                    CombinePath(mForm.OperaRoot.Text, _ini_axobjects)}, _
                {CombinePath(mForm.OperaRoot.Text, _bup_opera), _
                    CombinePath(mForm.OperaRoot.Text, _ini_opera)}, _
                {CombinePath(mForm.OperaRoot.Text, _bup_opera1), _
                    CombinePath(mForm.OperaRoot.Text, _ini_opera1)}}

        If Not silent Then
            mForm.LogWindow.Text = _null
        End If
        For i As Integer = 0 To 2
            If File.Exists(fileBundle(i, 0)) Then
                Try
                    ' File.Delete does not throw for a missing target, so a restore also recreates
                    ' an INI that was removed.
                    File.Delete(fileBundle(i, 1))
                    File.Copy(fileBundle(i, 0), _
                              fileBundle(i, 1))
                    If Not silent Then
                        Msg("#Res: " & fileBundle(i, 1))
                        Msg("Done.")
                        Msg("")
                    End If
                Catch ex As Exception
                    If Not silent Then
                        Msg("#Err: " & fileBundle(i, 1))
                        Msg("")
                    End If
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces LogWindow's text with the file's content and switches to the log tab. A read error
    ''' is logged in its place.
    ''' </summary>
    Friend Sub ShowINIContent(ByVal pFile As String)
        mForm.LogWindow.Text = _null

        Try
            Dim sr As StreamReader = File.OpenText(pFile)
            Dim tmpData As String = sr.ReadToEnd
            sr.Close()
            mForm.LogWindow.Text = tmpData
            mForm.tabCtrl.SelectedIndex = 2
        Catch ex As Exception
            Msg("#Err: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the log in the root with LogWindow's current text. The "#Log: created" line is
    ''' added after the write, so it appears on screen but not in the file.
    ''' </summary>
    Friend Sub SaveLogFile()
        Msg("[LOG]")
        Try
            Dim logName As String = CombinePath(mForm.OperaRoot.Text, _log_patch)
            Msg("#Log: " & logName)

            Dim sw As StreamWriter = File.CreateText(logName)
            sw.Write(mForm.LogWindow.Text)
            sw.Close()

            Msg("#Log: created")
        Catch ex As Exception
            Msg("#Log: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a soft reset, titled with sender. OK calls ResetUnit. Cancel closes the form when
    ''' allowCancel is False, and otherwise only dismisses the dialog.
    ''' </summary>
    Friend Sub SoftReset(ByVal sender As String, ByVal allowCancel As Boolean)
        Dim txt As String = Nothing

        If Not allowCancel Then
            txt = "Soft reset is required! Select OK to restart or Cancel to close this tool."
        Else
            txt = "Soft reset is required! Select OK to restart or Cancel to close this dialog."
        End If

        Dim result As Windows.Forms.DialogResult = _
            MessageBox.Show(txt, _
                            sender, _
                            MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1)

        If result = Windows.Forms.DialogResult.OK Then
            mConfigLib.ConfigWrapper.ResetUnit()
        ElseIf Not allowCancel Then
            mForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears the deploy log, forces silent delete-after-install and hides the deploy controls and
    ''' tabs, so the uninstall sequence cannot be changed while it runs.
    ''' </summary>
    Friend Sub PrepareFormForUninstall()
        DeployOutput(Nothing, True)
        mForm.silentDeploy.Checked = True
        mForm.silentDeploy.Visible = False
        mForm.deleteDeploy.Checked = True
        mForm.deleteDeploy.Visible = False
        mForm.btnDeploy.Visible = False
        mForm.tabCtrl.Visible = False
        mForm.Refresh()
    End Sub

    ''' <summary>
    ''' Unregisters each listed library by name, then calls FullyUnregisterActiveX. Any exception
    ''' stops the rest and is shown in a message box.
    ''' </summary>
    Friend Sub UnregisterActiveXLibraries()
        Try
            Dim currENTRY As Object

            For Each currENTRY In mForm.currDLL.Items
                If currENTRY = _dll_flash Then
                    Library.flash.DllUnregisterServer()
                End If

                If currENTRY = _dll_IEActiveX Then
                    Library.IEActiveX.DllUnregisterServer()
                End If
            Next

            FullyUnregisterActiveX()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the uninstall provisioning document to ConfigWrapper.ProcessXml. Any result other than
    ''' "0" is logged and stops before SetNotInstalledPackage is called.
    ''' </summary>
    Friend Function UninstallPackage() As Boolean
        Dim retVal As String = Nothing

        Dim uninstallKey As String = "<wap-provisioningdoc>" & _
                "<characteristic type=""UnInstall""><characteristic type=""aDEO Flash Libraries""><parm name=""uninstall"" value=""1""/></characteristic></characteristic>" & _
                "</wap-provisioningdoc>"

        Try
            retVal = mConfigLib.ConfigWrapper.ProcessXml(uninstallKey)

            If Not retVal = "0" Then
                DeployOutput("Error #" & retVal, False)
                Exit Function
            End If

            SetNotInstalledPackage()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Asks for confirmation, or in silent mode shows an OK-only notice, then unregisters the
    ''' libraries, uninstalls the package, restores backups and asks for a soft reset in which
    ''' Cancel closes the tool.
    ''' </summary>
    Friend Sub RollbackAllChanges(ByVal silent As Boolean)

        Dim retVal As MsgBoxResult = MsgBoxResult.No

        If Not silent Then
            retVal = MessageBox.Show("Are you sure you want to rollback all the changes?",
                                     "Rollback",
                                     MessageBoxButtons.OKCancel,
                                     MessageBoxIcon.Question,
                                     MessageBoxDefaultButton.Button2)
        Else
            ' The notice has only an OK button, so in silent mode the rollback goes ahead unless
            ' the dialog closes some other way.
            retVal = MessageBox.Show("Found an older version of the Flash Libraries package!",
                                     "Uninstall",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Exclamation,
                                     MessageBoxDefaultButton.Button1)
        End If

        ' DialogResult.OK and MsgBoxResult.Ok share the same numeric value, so this test is met by
        ' the OK button of either dialog.
        If retVal = MsgBoxResult.Ok Then
            Cursor.Current = Cursors.WaitCursor

            ' The form is locked before anything is removed, so no deploy controls are usable
            ' mid-rollback.
            PrepareFormForUninstall()

            DeployOutput(Nothing, True)
            DeployOutput("ActiveX", False)
            UnregisterActiveXLibraries()

            DeployOutput("Libraries", False)
            UninstallPackage()

            DeployOutput("Backup", False)
            ' Restoring silently keeps LogWindow unchanged while the steps are reported on
            ' lblDeploy.
            RestoreBackupFiles(True)

            Cursor.Current = Cursors.Default

            If Not silent Then
                SoftReset("Rollback", False)
            Else
                SoftReset("Uninstall", False)
            End If
        End If
    End Sub

#End Region

End Module
