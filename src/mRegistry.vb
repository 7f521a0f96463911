' Reads and writes Windows registry values for a web browser's installation, an ActiveX control's
' COM registration, device vendor shell settings and browser preference keys, and mirrors some of
' them onto menu check marks on the main form. Most members are thin wrappers around
' Registry.GetValue and Registry.SetValue with fixed key paths. fixRegistryKeys coordinates them:
' it compares each current value with a target, calls the matching Set routine only when the two
' differ, logs each change through Msg and ends with Msg(Nothing). Preference values live under
' _reg_prefs plus a section name with its brackets removed, and GetPrefsValue is the fallback
' source for the user-agent getters. The Set routines tied to menu items choose a branch from the
' item's current check state, then read the registry again to refresh the check mark.
Imports Microsoft.Win32

Module mRegistry

    '#####################################################################
    '##
    '## GetCurrDLLName
    '##
    '## read flash control dll path from registry
    '## 
    '## returns: PlugIn dll path
    '##
    '#####################################################################
    Public Function GetCurrDLLName() As String
        ' The empty value name reads the key's default value, which for an InprocServer32 key is
        ' the in-process server DLL path. If the CLSID key is missing, GetValue returns Nothing
        ' rather than String.Empty; the String.Empty default applies only when the key exists but
        ' has no default value.
        Return Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}\InprocServer32", _
                                                    "", _
                                                    String.Empty)
    End Function


    '#####################################################################
    '##
    '## FullyUnregisterActiveX
    '##
    '## Remove flash control from registry
    '## Note: GetCurrDLLName() will equal "" after this
    '##
    '#####################################################################
    Public Sub FullyUnregisterActiveX()
        ' Each delete has its own Try, so a failure on the first CLSID does not stop the second
        ' from being attempted. DeleteSubKeyTree throws when the subkey is already absent, and
        ' every error is swallowed, so callers cannot tell whether anything was removed. Once the
        ' first tree is gone, GetCurrDLLName finds no key and returns Nothing, which VB string
        ' comparison treats as equal to "".
        Try : Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("CLSID\{D27CDB6E-AE6D-11cf-96B8-444553540000}")
        Catch e As Exception
        End Try

        Try : Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("CLSID\{D27CDB70-AE6D-11cf-96B8-444553540000}")
        Catch e As Exception
        End Try
    End Sub

    Public Function GetRunActiveXControlsKey() As String
        ' ToString turns the stored value into text. A missing value name falls back to 0 and
        ' reads as "0". If the Internet Settings key itself is absent, GetValue returns Nothing
        ' and the ToString call throws; this function does not catch that exception.
        Return Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Internet Settings", _
                                                    "Security_RunActiveXControls", _
                                                    0).ToString
    End Function


    Public Function GetRunScriptsKey() As String
        ' Same pattern as GetRunActiveXControlsKey but for the scripts setting, so an absent value
        ' also reads as "0".
        Return Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Internet Settings", _
                                             "Security_RunScripts", _
                                             0).ToString
    End Function


    '#####################################################################
    '##
    '## Delete User Prefs:
    '##
    '#####################################################################
    Public Sub DelUserPrefs()
        ' Removes the whole User Prefs subtree, including the values written by SetCustomUA and
        ' SetUAProfURL. Afterwards GetCustomUA and GetRegUAProf fall back to GetPrefsValue. A
        ' missing key or a failed delete is ignored.
        Try : Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\SIE\AutoVer\Opera\User Prefs")
        Catch e As Exception
        End Try
    End Sub


    '#####################################################################
    '##
    '## Get Custom User-Agent
    '##
    '#####################################################################
    Public Function GetCustomUA() As String
        Dim tMP As String

        ' A default of Nothing makes an absent key and an absent value both come back as Nothing,
        ' so the check below handles them the same way.
        tMP = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\SIE\AutoVer\Opera\User Prefs\", _
                                             "Custom User-Agent", _
                                             Nothing)

        ' VB string comparison treats Nothing as equal to "", so an empty value and a missing
        ' value both fall back to the [User Prefs] preference of the same name. GetPrefsValue
        ' strips the brackets from the section name.
        If (tMP Is Nothing) Or (tMP = "") Then
            tMP = CStr(GetPrefsValue("[User Prefs]", "Custom User-Agent"))
        End If

        Return tMP
    End Function

    Public Sub SetCustomUA(ByVal UserAgent As String)
        ' Only Nothing is rejected. An empty string is written as-is, and GetCustomUA then treats
        ' it as unset and falls back to the preferences.
        If (UserAgent Is Nothing) Then Exit Sub

        ' SetValue creates any missing keys along the path, so this works even after DelUserPrefs
        ' has removed the tree.
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\SIE\AutoVer\Opera\User Prefs\", _
                                             "Custom User-Agent", UserAgent, _
                                             Microsoft.Win32.RegistryValueKind.String)

    End Sub


    '#####################################################################
    '##
    '## Get UAProf URL
    '##
    '#####################################################################
    Public Function GetRegUAProf() As String
        Dim tMP As String

        ' Uses the same lookup order as GetCustomUA: the User Prefs registry value first, then the
        ' preference of the same name.
        tMP = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\SIE\AutoVer\Opera\User Prefs\", _
                                             "UAProf URL", _
                                             Nothing)

        If (tMP Is Nothing) Or (tMP = "") Then
            tMP = CStr(GetPrefsValue("[User Prefs]", "UAProf URL"))
        End If

        Return tMP

    End Function

    Public Sub SetUAProfURL(ByVal Prof As String)
        ' As with SetCustomUA, only Nothing is refused; any other text is stored as a REG_SZ
        ' string.
        If (Prof Is Nothing) Then Exit Sub

        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\SIE\AutoVer\Opera\User Prefs\", _
                                             "UAProf URL", Prof, _
                                             Microsoft.Win32.RegistryValueKind.String)
    End Sub


    '#####################################################################
    '##
    '## Get/Set G-Sensor
    '## Get returns current value, Set
    '##
    '#####################################################################
    Public Function GetGSensor() As String
        ' Reads the value that SetGSensor writes, so fixRegistryKeys can compare it directly with
        ' _shortcut_OperaL. A missing key or value gives Nothing, which differs from a non-empty
        ' path and so triggers a rewrite.
        GetGSensor = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\HTC\HTCSENSOR\GSensor\ModuleName", _
                                              "Opera", _
                                              Nothing)

    End Function

    Public Sub SetGSensor()
        ' Takes no argument; the stored target is always the module-level _shortcut_OperaL, and
        ' the key path is created if needed.
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\HTC\HTCSENSOR\GSensor\ModuleName", _
                                             "Opera", _shortcut_OperaL, _
                                             Microsoft.Win32.RegistryValueKind.String)
    End Sub


    '#####################################################################
    '##
    '## Get/Set BrowserJavascript
    '## Get returns current value, Set
    '##
    '## Value could be:
    '## 0x00000000 - Disable JAVASCRIPT
    '## 0x00000001 - Enable JAVASCRIPT
    '## 0x00000002 - Prompt ON/OFF
    '## 0x00000010 - Enable DHTML
    '## 0x00000100 - Disable alert()
    '## 0x00001000 - Disable Cookie
    '## 0x02000000 - Enable Impersonation risky
    '## 0x00800000 - Background image(css)
    '## 0x01000000 - Javascript auto peek
    '##
    '## OFF - 0
    '## Prompt Cookie - 4096
    '## ON - 1
    '## ON - 3 (supports JS redirect)
    '##
    '#####################################################################
    Public Function GetBrowserJavascript()
        ' No return type is declared, so the function returns Object. A DWord value comes back as
        ' an Integer, a missing value as the default 0, and a missing Info key as Nothing.
        ' fixRegistryKeys converts the result with CStr before comparing.
        Return Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Opera\Info", _
                                              "Browser Javascript", _
                                              0)
    End Function

    Public Sub SetBrowserJavascript()
        ' Always writes 3 as a DWord. In the flag list above, 3 is 0x1 combined with 0x2, the
        ' value the header marks as on with redirect support.
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Opera\Info", _
                            "Browser Javascript", _
                            3, _
                            Microsoft.Win32.RegistryValueKind.DWord)
    End Sub

    Public Sub SetOperaIsNotRunning()
        ' Writing 0 sends GetOperaIsRunning into its branch that shows no prompt on its next call.
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Opera\Info", _
                                             "IsRunning", _
                                             0, _
                                             Microsoft.Win32.RegistryValueKind.DWord)
    End Sub

    Public Sub SetZoomSlider()
        ' fixRegistryKeys calls this only when FullPath differs from _shortcut_Opera9. WheelCount
        ' is written alongside FullPath but is never compared, so a changed count alone is not
        ' restored.
        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\SmartTouch\Opera Browser", _
                          "FullPath", _
                          _shortcut_Opera9, _
                          Microsoft.Win32.RegistryValueKind.String)

        Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\SmartTouch\Opera Browser", _
                          "WheelCount", _
                          12, _
                          Microsoft.Win32.RegistryValueKind.DWord)
    End Sub

    Public Function GetZoomSlider() As String
        ' Returns Nothing when the key or the value is absent; the conversion from Object to
        ' String is implicit.
        Return Registry.GetValue("HKEY_LOCAL_MACHINE\Software\HTC\SmartTouch\Opera Browser", _
                          "FullPath", _
                          Nothing)
    End Function

    '#####################################################################
    '##
    '## Fix registry keys
    '##
    '## Operations must depend on patch's type:
    '## 1) don't fix anything
    '## 2) return "G-Sensor" selection
    '## 3) return Opera's browser to active state, etc.
    '##
    '#####################################################################
    Public Sub fixRegistryKeys()
        Dim tFile As String
        Dim tMP As String
        ' In each comparison below, tINI holds the target value and tMP holds the current registry
        ' value.
        Dim tINI As String

        '--------------------- Inform user
        Msg("[FIXES]")

        '--------------------- Get ini file
        tFile = CombinePath(My.Forms.mForm.OperaRoot.Text, _ini_opera)

        '--------------------- Try to get custom profile
        If (GetGSensor() <> _shortcut_OperaL) Then
            ' Runs only when the stored value differs from _shortcut_OperaL, including when it is
            ' missing. Repeated runs therefore change nothing and log nothing.
            SetGSensor()
            Msg("#Reg: G-Sensor")
        End If

        '--------------------- Registry entries
        If (GetZoomSlider() <> _shortcut_Opera9) Then
            ' Same compare-then-write step for the zoom bar path stored in FullPath.
            SetZoomSlider()
            Msg("#Reg: ZoomBar")
        End If


        '--------------------- Set UA
        If My.Forms.mForm.UAProfDevice.SelectedIndex > 0 Then
            ' When a device profile is selected in UAProfDevice (index above 0), the values from
            ' GetSpecificINIValue take precedence and overwrite any differing registry value. If
            ' the profile gives Nothing while the registry holds text, the two differ, but
            ' SetCustomUA ignores Nothing: the old value stays and only the log line is written.
            tINI = GetSpecificINIValue("Custom User-Agent")
            tMP = GetCustomUA()
            If (tINI <> tMP) Then
                SetCustomUA(tINI) : Msg("#Reg: Custom User-Agent=" & tINI)
            End If

            tINI = GetSpecificINIValue("UAProf URL")
            tMP = GetRegUAProf()
            If (tINI <> tMP) Then
                SetUAProfURL(tINI) : Msg("#Reg: UAProf URL=" & tINI)
            End If
        Else

            ' When no profile is selected (index 0 or -1), the values come from the [User Prefs]
            ' section of the file at tFile. Is Nothing is a reference test, so an empty string
            ' returned by GetCustomUA counts as already set and is not overwritten.
            tINI = GetINIValue("[User Prefs]", "Custom User-Agent", tFile)
            tMP = GetCustomUA()
            ' As for the UAProf URL below, the custom user agent is written only when none is set.
            If (tMP Is Nothing) And (tINI IsNot Nothing) Then
                SetCustomUA(tINI) : Msg("#Reg: Custom User-Agent=" & tINI)
            End If

            tINI = GetINIValue("[User Prefs]", "UAProf URL", tFile)
            tMP = GetRegUAProf()
            If (tMP Is Nothing) And (tINI IsNot Nothing) Then
                SetUAProfURL(tINI) : Msg("#Reg: UAProf URL=" & tINI)
            End If
        End If

        ' tINI supplies only the text for the log line. SetBrowserJavascript writes its own fixed
        ' 3, so the two must be changed together.
        tINI = "3"
        ' CStr gives the DWord as decimal text, so a stored 1 becomes "1" and is raised to 3.
        ' Other values, such as 3 or 4096, are left as they are.
        tMP = CStr(GetBrowserJavascript())
        If (tMP Is Nothing) Or (tMP = "0") Or (tMP = "1") Then  ' "0" must be supported too, sometimes it crashes with this value
            SetBrowserJavascript()
            Msg("#Reg: Browser Javascript=" & tINI)
        End If

        '########################## Inform user
        Msg(Nothing)
    End Sub


    '#####################################################################
    '##
    '## Some patches doesn't free extra RAM (auto-closing Winamp)
    '##
    '#####################################################################
    Public Sub FreeExtraRAM()
        ' Always writes 0 as a DWord; SetValue creates the key path if it is missing.
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\ResProxy", _
                                            "ShareMemSize", _
                                            0, _
                                            Microsoft.Win32.RegistryValueKind.DWord)
    End Sub


    Public Function GetPushInternetState() As Boolean
        ' Returns True when any one of four settings is in its enabled state: Enable=1,
        ' RealExit=1, Flags=0 or EnablePushInternet=1. These are exactly the values that the Else
        ' branch of SetPushInternet writes, and its checked branch writes the opposite of each.
        ' The defaults matter: a missing Flags value defaults to 0 and counts as enabled, while a
        ' missing RealExit defaults to 4 and counts as disabled.
        If (Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\HTC\PushInternetEngine", _
                                                  "Enable", _
                                                  0) = 1) _
                        Or _
            (Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Opera\Preload", _
                                                  "RealExit", _
                                                  4) = 1) _
                 Or _
             (Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Services\PushInternetEngine", _
                                                   "Flags", _
                                                   0) = 0) _
                 Or _
             (Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\HTC\Manila\InternetPush", _
                                                   "EnablePushInternet", _
                                                   0) = 1) Then Return True

        Return False
    End Function

    Public Sub SetPushInternet()
        ' The branch depends on the current check mark, so this works as a toggle. A checked item
        ' means push is on, and this branch writes the disabled value to each of the four settings
        ' that GetPushInternetState reads. It also clears IsRunning.
        If My.Forms.mForm.miPushInternet.Checked() = True Then
            'Declare PushInternet services
            'For non-W7 devices: EnablePushInternet
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\PushInternetEngine", _
                              "Enable", _
                              0, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\Manila\InternetPush", _
                              "EnablePushInternet", _
                              0, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Services\PushInternetEngine", _
                              "Flags", _
                              4, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Opera\Preload", _
                              "RealExit", _
                              4, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Opera\Info", _
                              "IsRunning", _
                              0, _
                              Microsoft.Win32.RegistryValueKind.DWord)
        Else
            ' Enabling writes the enabled value to all four settings and sets IsRunning to 1. As a
            ' result, a later GetOperaIsRunning call shows its warning prompt.
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\PushInternetEngine", _
                              "Enable", _
                              1, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\HTC\Manila\InternetPush", _
                              "EnablePushInternet", _
                              1, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Services\PushInternetEngine", _
                              "Flags", _
                              0, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Opera\Preload", _
                              "RealExit", _
                              1, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Opera\Info", _
                              "IsRunning", _
                              1, _
                              Microsoft.Win32.RegistryValueKind.DWord)
        End If
        ' The check mark is read back from the registry instead of being negated, so it reflects
        ' what was stored. Because any one of the four settings can make the state True, the item
        ' ends unchecked only if all four writes took effect.
        My.Forms.mForm.miPushInternet.Checked = GetPushInternetState()
    End Sub


    Public Function GetOperaIsDefaultBrowser() As Boolean
        Dim tCurrIE As String

        ' The value named "0" holds the browser name and the value named "1" holds the executable
        ' path; SetOperaAsDefaultBrowser writes both. An absent key or value gives Nothing, which
        ' does not match the name, so the result is False.
        tCurrIE = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Shell\Rai\:DEFBROWSER", _
                                                       "0", Nothing)

        If (tCurrIE = "Opera Browser") Then Return True
        Return False
    End Function

    Public Sub SetOperaAsDefaultBrowser()
        ' Works as a toggle, like SetPushInternet. An unchecked item means this browser is not the
        ' default, so this branch stores its name and the _shortcut_OperaL path, then sets both
        ' vendor shell flags to match.
        If My.Forms.mForm.miDefautBrowser.Checked = False Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Shell\Rai\:DEFBROWSER", _
                              "0", "Opera Browser", _
                              Microsoft.Win32.RegistryValueKind.String)

            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Shell\Rai\:DEFBROWSER", _
                              "1", _shortcut_OperaL, _
                              Microsoft.Win32.RegistryValueKind.String)

            Registry.SetValue("HKEY_CURRENT_USER\Software\HTC\Manila", _
                              "DefaultBrowserIsIE", 0, _
                              Microsoft.Win32.RegistryValueKind.DWord)

            Registry.SetValue("HKEY_CURRENT_USER\Software\HTC\Manila", _
                              "Internet.SetOperaForeground", 1, _
                              Microsoft.Win32.RegistryValueKind.DWord)

        Else
            ' The checked branch gives the default back to the system's built-in browser,
            ' restoring its name and executable path and reversing both flags.
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Shell\Rai\:DEFBROWSER", _
                              "0", "Internet Explorer", _
                              Microsoft.Win32.RegistryValueKind.String)
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Shell\Rai\:DEFBROWSER", _
                              "1", "\Windows\iexplore.exe", _
                              Microsoft.Win32.RegistryValueKind.String)

            Registry.SetValue("HKEY_CURRENT_USER\Software\HTC\Manila", _
                              "DefaultBrowserIsIE", 1, _
                              Microsoft.Win32.RegistryValueKind.DWord)
            Registry.SetValue("HKEY_CURRENT_USER\Software\HTC\Manila", _
                              "Internet.SetOperaForeground", 0, _
                              Microsoft.Win32.RegistryValueKind.DWord)
        End If
        ' The check mark is read back from the registry instead of being flipped, so it shows what
        ' was stored.
        My.Forms.mForm.miDefautBrowser.Checked = GetOperaIsDefaultBrowser()
    End Sub

    '#####################################################################
    '##
    '## GetOperaIsRunning
    '##
    '## Try to detect if Opera browser was not closed normally
    '## Ask use if this case is detected
    '##
    '#####################################################################
    Public Function GetOperaIsRunning() As Boolean
        GetOperaIsRunning = True

        '--------------------- Get value
        Dim tVal As String
        ' The "0" default covers a missing value, and a missing Info key gives Nothing, which also
        ' goes to the Else branch. A DWord 1 converts to "1", and only that exact text counts as
        ' running.
        tVal = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Opera\Info", _
                                              "IsRunning", _
                                              "0")

        If tVal = "1" Then
            My.Forms.mForm.miOperaIsRunning.Checked = True
            ' Returns False, meaning continue, only when the user answers Yes. The default button
            ' is the second one (No), so pressing Enter keeps the True result: the flag is set and
            ' the user declined to continue.
            If MessageBox.Show("Opera browser is running!" & vbCrLf & "Do you want to continue?", _
                "Warning", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Hand, _
                MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                GetOperaIsRunning = False
            Else
                GetOperaIsRunning = True
            End If
        Else
            ' The menu check follows the registry flag in both branches, whatever the user
            ' answers.
            My.Forms.mForm.miOperaIsRunning.Checked = False
            GetOperaIsRunning = False
        End If
    End Function


    '*************************************************************************
    '*** PACKAGE AND OPERA versions
    '*************************************************************************
    Public Sub SetNotInstalledPackage()
        ' Writes the same text that GetPackageVersion uses as its default, so a reset value and a
        ' value that was never set read back the same way.
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", _
                          "FlashLibPackage", "not installed", _
                          RegistryValueKind.String)
    End Sub

    '#####################################################################
    '##
    '## GetPackageVersion 
    '##
    '## return installed Opera package
    '## and AdobeLite version (if installed)
    '##
    '#####################################################################
    Public Function GetPackageVersion() As String
        Dim tReturn As String
        tReturn = Nothing

        Try
            Dim tMP As String
            ' A missing value name yields the "not installed" default. Underscores become dots, so
            ' a stored "2_1_3" is returned as "2.1.3". Any exception from the read returns
            ' "unknown".
            tMP = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "FlashLibPackage", "not installed")
            tReturn = Replace(tMP, "_", ".")
        Catch
            tReturn = "unknown"
        End Try

        Return tReturn
    End Function


    '#####################################################################
    '##
    '## GetOperaVersion
    '##
    '## return installed Opera version (if exist)
    '##
    '#####################################################################
    Public Function GetOperaVersion() As String
        Dim tReturn As String
        tReturn = Nothing

        Try
            Dim tMP As String
            ' Unlike GetPackageVersion, this uses String.Replace. A missing MASD key makes
            ' GetValue return Nothing, the Replace call then throws, and the Catch returns
            ' "unknown".
            tMP = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", "Opera_Browser", "unknown")
            tReturn = tMP.Replace("_", ".")
        Catch
            tReturn = "unknown"
        End Try

        Return tReturn
    End Function

    '#####################################################################
    '##
    '## GetCurrDLLVersion
    '## ----------------- 
    '##
    '## read flash.dll version from registry
    '## 
    '## returns: PlugIn version string
    '##
    '#####################################################################
    Public Function GetCurrDLLVersion() As String
        Dim tReturn As String
        tReturn = Nothing

        ' The DLL name shown in currDLL chooses the source. _dll_flash maps to a fixed version
        ' string, _dll_IEActiveX is read from the registry, and any other name returns Nothing.
        If My.Forms.mForm.currDLL.Text = _dll_flash Then
            tReturn = "7.0.70.0"
        ElseIf My.Forms.mForm.currDLL.Text = _dll_IEActiveX Then
            Try
                Dim tMP As String
                tMP = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\OEM\MASD", _
                                                           "AdobeFlashLite", _
                                                           "unknown")
                ' A limit of 3 keeps everything after the second underscore in the third piece,
                ' whose remaining underscores become dots. For example, "a_b_9_1_2" splits into
                ' "a", "b" and "9_1_2", giving "9.1.2". With fewer than two underscores, as in the
                ' "unknown" default, index 2 is out of range and the Catch returns "unknown".
                tReturn = Split(tMP, "_", 3)(2).Replace("_", ".")
            Catch
                tReturn = "unknown"
            End Try
        Else
            tReturn = Nothing
        End If

        Return tReturn
    End Function

    '*************************************************************************
    '*** Both PREFS and REGISTRY functions below *****************************
    '*************************************************************************

    '#####################################################################
    '##
    '## DeletePrefsKey
    '##
    '#####################################################################
    Public Sub DeletePrefsKey(ByVal pSection As String, ByVal pKey As String)
        Try
            Dim tSection As String
            ' Removing the brackets lets "[FastForward]" and "FastForward" name the same subkey.
            ' OpenSubKey needs a path relative to LocalMachine, so the root name is cut from
            ' _reg_prefs, and appending the section relies on _reg_prefs ending in a path
            ' separator.
            tSection = (Replace(pSection, "[", "")).Replace("]", "")
            ' This removes the value pKey that SetPrefsValue writes under Software\Opera\Prefs\<section>.
            ' The log line is reached only if the delete succeeds; a missing section or value is
            ' silently ignored.
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Replace(_reg_prefs, _
                                                                   "HKEY_LOCAL_MACHINE\", "") _
                                                                   & tSection, True).DeleteValue(pKey)

            Msg("#Off: " & pKey)
        Catch
        End Try

    End Sub

    '#####################################################################
    '##
    '## SetPrefsValue / SetPrefsValue
    '##
    '## Change Opera browser parameters (FastForward)
    '##
    '#####################################################################
    Public Sub SetPrefsValue(ByVal pSection As String, ByVal pKey As String, ByVal pValue As Object, ByVal pType As RegistryValueKind)
        Try
            Dim tValue As Object
            ' The current value is read first so that an identical value causes no write and no
            ' log output, which keeps repeated calls quiet.
            tValue = GetPrefsValue(pSection, pKey)

            ' Both operands are Object, so = and <> are resolved at run time. An exception from
            ' this comparison or from the write goes to the outer Catch and is logged with #Err.
            If (tValue = Nothing) Or _
               (tValue <> pValue) Then

                Dim tSection As String
                tSection = (Replace(pSection, "[", "")).Replace("]", "")

                Registry.SetValue(_reg_prefs & tSection, pKey, pValue, pType)
                Try
                    ' The inner Try handles a Nothing old value, whose ToString throws; the old
                    ' value is then logged as empty.
                    Msg("#Old: " & pKey & "=" & tValue.ToString())
                Catch
                    Msg("#Old: " & pKey & "=")
                End Try
                Msg("#New: " & pKey & "=" & pValue.ToString())
            End If
        Catch ex As Exception
            ' Errors are reported through Msg and not raised, so callers cannot tell a failed
            ' update from a successful one.
            Msg("#Err: " & pKey & "=" & ex.Message)
        End Try
    End Sub


    '#####################################################################
    '##
    '## GetPrefsValue
    '##
    '## Can accept "[FastForward]"
    '## Change Opera browser parameters (FastForward)
    '## e.g "Browser Javascript"
    '## 
    '#####################################################################
    Public Function GetPrefsValue(ByVal pSection As String, ByVal pKey As String, Optional ByVal pDefault As Object = Nothing) As Object
        GetPrefsValue = Nothing

        Dim tSection As String
        tSection = (Replace(pSection, "[", "")).Replace("]", "")

        Try
            ' GetValue returns pDefault when the value name is absent but Nothing when the section
            ' key itself is missing, so callers can get Nothing even when they pass a default.
            ' pDefault is also returned when the read throws.
            GetPrefsValue = Registry.GetValue(_reg_prefs & tSection, pKey, pDefault)
        Catch
            GetPrefsValue = pDefault
        End Try
    End Function

End Module
