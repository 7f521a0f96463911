''' <summary>
''' Test helper: gives each test a clean stand-in phone and puts back the one it found, opens
''' the program's own default form, and answers its modal dialogs.
''' </summary>
Public MustInherit Class PhoneTest
    Implements IDisposable

    Protected Const FlashDll As String = "\Windows\Macromedia\flash.dll"
    Protected Const IEActiveXDll As String = "\Windows\IEActiveX.dll"
    Private Shared ReadOnly WindowsDir As String = "/Windows"
    Private ReadOnly savedWindows As String = Path.Combine(Path.GetTempPath(), "phone-" & Guid.NewGuid().ToString("N"))

    Private Shared ReadOnly MachineKeys As String() = {"Software\Opera", "Software\OEM", "Software\HTC", "Software\SIE", "Software\Microsoft\Shell", "Services"}

    Private ReadOnly answers As New Queue(Of String)
    Private WithEvents answerTimer As New Timer With {.Interval = 50}
    ''' <summary>Captions of the dialogs answered, in order.</summary>
    Protected ReadOnly Captions As New List(Of String)

    Protected Sub New()
        If Directory.Exists(WindowsDir) Then
            CopyTree(WindowsDir, savedWindows)
            Directory.Delete(WindowsDir, True)
        End If
        CleanRegistry()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Stop()
        fixOperaFlash.My.MyProject.Forms.mForm = Nothing
        CleanRegistry()
        If Directory.Exists(WindowsDir) Then Directory.Delete(WindowsDir, True)
        If Directory.Exists(savedWindows) Then
            CopyTree(savedWindows, WindowsDir)
            Directory.Delete(savedWindows, True)
        End If
    End Sub

    Private Shared Sub CleanRegistry()
        For Each key As String In MachineKeys
            Registry.LocalMachine.DeleteSubKeyTree(key, False)
        Next
        Registry.ClassesRoot.DeleteSubKeyTree("CLSID", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\HTC", False)
    End Sub

    Private Shared Sub CopyTree(ByVal fromDir As String, ByVal toDir As String)
        Directory.CreateDirectory(toDir)
        For Each f As String In Directory.GetFiles(fromDir)
            File.Copy(f, Path.Combine(toDir, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(fromDir)
            CopyTree(d, Path.Combine(toDir, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>Writes a file on the phone, making its folders; the path is a device path.</summary>
    Protected Shared Sub PutFile(ByVal devicePath As String, ByVal text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(devicePath))
        File.WriteAllText(devicePath, text)
    End Sub

    ''' <summary>A minimal Opera 9 install in the first root folder the program looks at.</summary>
    Protected Shared Sub PutOpera9()
        PutFile("\Windows\Opera9\opera.ini", "[Install]" & vbCrLf & "Preference URL=http://prefs.example/opera?id=wm&version=9.70" & vbCrLf & vbCrLf & "[User Prefs]" & vbCrLf & "Maximum Allowed Tabs=3" & vbCrLf & vbCrLf & "[Disk Cache]" & vbCrLf & "Size=6144" & vbCrLf)
        PutFile("\Windows\Opera9\axobjects.ini", "[Shockwave Flash]" & vbCrLf)
    End Sub

    ''' <summary>The program's data file, as shipped, on the phone.</summary>
    Protected Shared Sub PutDataFile()
        PutFile("\Windows\fixOperaFlash.ini", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fixOperaFlash.ini")))
    End Sub

    ''' <summary>Opens the program's default form as the program does, through My.Forms.</summary>
    Protected Function StartForm() As fixOperaFlash.mForm
        Dim f As fixOperaFlash.mForm = fixOperaFlash.My.MyProject.Forms.mForm
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>What the action printed on standard output (the stand-in prints "soft reset").</summary>
    Protected Shared Function OutputOf(ByVal action As Action) As String
        Dim output As New StringWriter()
        Dim stdout As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            action()
        Finally
            Console.SetOut(stdout)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Mimic Deployment with flash.dll registered, as a user readies the FIX tab: the patch boxes
    ''' follow the registered library.
    ''' </summary>
    Protected Function StartFixTab() As fixOperaFlash.mForm
        PutFile(FlashDll, "")
        Dim f = StartForm()
        f.miMimicDeployment.PerformClick()
        Register(f, FlashDll)
        f.tabCtrl.SelectedIndex = 1
        Return f
    End Function

    ''' <summary>Picks a library on the DLL tab and clicks Register.</summary>
    Protected Shared Sub Register(ByVal f As fixOperaFlash.mForm, ByVal library As String)
        f.currDLL.SelectedIndex = f.currDLL.Items.IndexOf(library)
        f.btnRegDLL.PerformClick()
    End Sub

    ''' <summary>Queues the buttons that the next modal dialogs are answered with.</summary>
    Protected Sub Answer(ByVal ParamArray buttons As String())
        For Each b As String In buttons
            answers.Enqueue(b)
        Next
        answerTimer.Start()
    End Sub

    Protected ReadOnly Property Unanswered As Integer
        Get
            Return answers.Count
        End Get
    End Property

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        For Each f As Form In Application.OpenForms
            If TypeOf f Is fixOperaFlash.mForm OrElse answers.Count = 0 Then Continue For
            For Each c As Control In f.Controls
                If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = answers.Peek() Then
                    answers.Dequeue()
                    Captions.Add(f.Text)
                    CType(c, Button).PerformClick()
                    If answers.Count = 0 Then answerTimer.Stop()
                    Exit Sub
                End If
            Next
        Next
    End Sub

End Class
