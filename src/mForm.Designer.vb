<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private mMenu As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim donate As System.Windows.Forms.PictureBox
        Dim lblName As System.Windows.Forms.Label
        Dim linkHome As System.Windows.Forms.LinkLabel
        Dim linkForum As System.Windows.Forms.LinkLabel
        Dim lblOwner As System.Windows.Forms.Label
        Dim Logo As System.Windows.Forms.PictureBox
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mForm))
        Me.mMenu = New System.Windows.Forms.MainMenu()
        Me.miFile = New System.Windows.Forms.MenuItem()
        Me.miViewINI = New System.Windows.Forms.MenuItem()
        Me.miAxobjects = New System.Windows.Forms.MenuItem()
        Me.miInput = New System.Windows.Forms.MenuItem()
        Me.miOpera = New System.Windows.Forms.MenuItem()
        Me.miOpera1 = New System.Windows.Forms.MenuItem()
        Me.miOverride = New System.Windows.Forms.MenuItem()
        Me.miOverrideDownloaded = New System.Windows.Forms.MenuItem()
        Me.miXmlentities = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.miErrors = New System.Windows.Forms.MenuItem()
        Me.miFixOperaFlash = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.miAxobjectsB = New System.Windows.Forms.MenuItem()
        Me.miOperaB = New System.Windows.Forms.MenuItem()
        Me.miOpera1B = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.miPrintInfo = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.miReset = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.miExit = New System.Windows.Forms.MenuItem()
        Me.miTools = New System.Windows.Forms.MenuItem()
        Me.miCheckFlash = New System.Windows.Forms.MenuItem()
        Me.miUAString = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.miPushInternet = New System.Windows.Forms.MenuItem()
        Me.miDefautBrowser = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.miOperaIsRunning = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.miAdvanced = New System.Windows.Forms.MenuItem()
        Me.miMimicDeployment = New System.Windows.Forms.MenuItem()
        Me.miPackage = New System.Windows.Forms.MenuItem()
        Me.miExtract = New System.Windows.Forms.MenuItem()
        Me.miDeploy = New System.Windows.Forms.MenuItem()
        Me.miDeletePack = New System.Windows.Forms.MenuItem()
        Me.miUninstall = New System.Windows.Forms.MenuItem()
        Me.miLibraries = New System.Windows.Forms.MenuItem()
        Me.miDelete = New System.Windows.Forms.MenuItem()
        Me.miUnregister = New System.Windows.Forms.MenuItem()
        Me.miRegistry = New System.Windows.Forms.MenuItem()
        Me.miFreeRAM = New System.Windows.Forms.MenuItem()
        Me.miDelUserPrefs = New System.Windows.Forms.MenuItem()
        Me.miCache = New System.Windows.Forms.MenuItem()
        Me.miDebug = New System.Windows.Forms.MenuItem()
        Me.tabCtrl = New System.Windows.Forms.TabControl()
        Me.TabDLL = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PlayMode = New System.Windows.Forms.ComboBox()
        Me.currDLL = New System.Windows.Forms.ComboBox()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.lblDLLVersion = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lblCurrDLL = New System.Windows.Forms.Label()
        Me.btnUnRegDLL = New System.Windows.Forms.Button()
        Me.btnRegDLL = New System.Windows.Forms.Button()
        Me.TabFIX = New System.Windows.Forms.TabPage()
        Me.lblTabs = New System.Windows.Forms.Label()
        Me.MaxTabs = New System.Windows.Forms.TrackBar()
        Me.lblCache = New System.Windows.Forms.Label()
        Me.DiskCache = New System.Windows.Forms.TrackBar()
        Me.lbl9 = New System.Windows.Forms.Label()
        Me.UALanguage = New System.Windows.Forms.ComboBox()
        Me.OperaRoot = New System.Windows.Forms.ComboBox()
        Me.OperaVersion = New System.Windows.Forms.ComboBox()
        Me.lbl7 = New System.Windows.Forms.Label()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.SafeMode = New System.Windows.Forms.CheckBox()
        Me.UAProfDevice = New System.Windows.Forms.ComboBox()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.patchOpera = New System.Windows.Forms.CheckBox()
        Me.patchAxobjects = New System.Windows.Forms.CheckBox()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.btnFix = New System.Windows.Forms.Button()
        Me.regNPFL3ppc = New System.Windows.Forms.CheckBox()
        Me.enablePligins = New System.Windows.Forms.CheckBox()
        Me.lblINIname1 = New System.Windows.Forms.Label()
        Me.lblINIname2 = New System.Windows.Forms.Label()
        Me.TabLOG = New System.Windows.Forms.TabPage()
        Me.LogWindow = New System.Windows.Forms.TextBox()
        Me.TabABOUT = New System.Windows.Forms.TabPage()
        Me.lblPackVersion = New System.Windows.Forms.Label()
        Me.btnRollback = New System.Windows.Forms.Button()
        Me.lblAppVersion = New System.Windows.Forms.Label()
        Me.btnDeploy = New System.Windows.Forms.Button()
        Me.lblDeploy = New System.Windows.Forms.Label()
        Me.silentDeploy = New System.Windows.Forms.CheckBox()
        Me.deleteDeploy = New System.Windows.Forms.CheckBox()
        linkForum = New System.Windows.Forms.LinkLabel()
        donate = New System.Windows.Forms.PictureBox()
        lblName = New System.Windows.Forms.Label()
        linkHome = New System.Windows.Forms.LinkLabel()
        lblOwner = New System.Windows.Forms.Label()
        Logo = New System.Windows.Forms.PictureBox()
        Me.tabCtrl.SuspendLayout()
        Me.TabDLL.SuspendLayout()
        Me.TabFIX.SuspendLayout()
        Me.TabLOG.SuspendLayout()
        Me.TabABOUT.SuspendLayout()
        Me.SuspendLayout()
        '
        'linkForum
        '
        linkForum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        linkForum.Location = New System.Drawing.Point(7, 220)
        linkForum.Name = "linkForum"
        linkForum.Size = New System.Drawing.Size(224, 16)
        linkForum.TabIndex = 32
        linkForum.Text = "xda-developers.com"
        linkForum.TextAlign = System.Drawing.ContentAlignment.TopRight
        AddHandler linkForum.Click, AddressOf Me.linkForum_Click
        '
        'donate
        '
        donate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        donate.BackColor = System.Drawing.Color.Transparent
        donate.Image = CType(resources.GetObject("donate.Image"), System.Drawing.Image)
        donate.Location = New System.Drawing.Point(8, 195)
        donate.Name = "donate"
        donate.Size = New System.Drawing.Size(97, 41)
        donate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        AddHandler donate.Click, AddressOf Me.donate_Click
        '
        'lblName
        '
        lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        lblName.Font = New System.Drawing.Font("Tahoma", 21.0!, System.Drawing.FontStyle.Bold)
        lblName.ForeColor = System.Drawing.Color.DarkSlateBlue
        lblName.Location = New System.Drawing.Point(7, 1)
        lblName.Name = "lblName"
        lblName.Size = New System.Drawing.Size(218, 37)
        lblName.Text = "fixOperaFlash"
        lblName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'linkHome
        '
        linkHome.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        linkHome.Location = New System.Drawing.Point(7, 202)
        linkHome.Name = "linkHome"
        linkHome.Size = New System.Drawing.Size(224, 16)
        linkHome.TabIndex = 31
        linkHome.Text = "www.home-page.example"
        linkHome.TextAlign = System.Drawing.ContentAlignment.TopRight
        AddHandler linkHome.Click, AddressOf Me.linkHome_Click
        '
        'lblOwner
        '
        lblOwner.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        lblOwner.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        lblOwner.Location = New System.Drawing.Point(130, 72)
        lblOwner.Name = "lblOwner"
        lblOwner.Size = New System.Drawing.Size(101, 21)
        lblOwner.Text = "(c) Author"
        lblOwner.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Logo
        '
        Logo.BackColor = System.Drawing.Color.Transparent
        Logo.Image = CType(resources.GetObject("Logo.Image"), System.Drawing.Image)
        Logo.Location = New System.Drawing.Point(4, 35)
        Logo.Name = "Logo"
        Logo.Size = New System.Drawing.Size(215, 174)
        Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'mMenu
        '
        Me.mMenu.MenuItems.Add(Me.miFile)
        Me.mMenu.MenuItems.Add(Me.miTools)
        '
        'miFile
        '
        Me.miFile.MenuItems.Add(Me.miViewINI)
        Me.miFile.MenuItems.Add(Me.MenuItem4)
        Me.miFile.MenuItems.Add(Me.miPrintInfo)
        Me.miFile.MenuItems.Add(Me.MenuItem5)
        Me.miFile.MenuItems.Add(Me.miReset)
        Me.miFile.MenuItems.Add(Me.MenuItem8)
        Me.miFile.MenuItems.Add(Me.miExit)
        Me.miFile.Text = "File"
        '
        'miViewINI
        '
        Me.miViewINI.Enabled = False
        Me.miViewINI.MenuItems.Add(Me.miAxobjects)
        Me.miViewINI.MenuItems.Add(Me.miInput)
        Me.miViewINI.MenuItems.Add(Me.miOpera)
        Me.miViewINI.MenuItems.Add(Me.miOpera1)
        Me.miViewINI.MenuItems.Add(Me.miOverride)
        Me.miViewINI.MenuItems.Add(Me.miOverrideDownloaded)
        Me.miViewINI.MenuItems.Add(Me.miXmlentities)
        Me.miViewINI.MenuItems.Add(Me.MenuItem1)
        Me.miViewINI.MenuItems.Add(Me.miErrors)
        Me.miViewINI.MenuItems.Add(Me.miFixOperaFlash)
        Me.miViewINI.MenuItems.Add(Me.MenuItem6)
        Me.miViewINI.MenuItems.Add(Me.miAxobjectsB)
        Me.miViewINI.MenuItems.Add(Me.miOperaB)
        Me.miViewINI.MenuItems.Add(Me.miOpera1B)
        Me.miViewINI.Text = "View"
        '
        'miAxobjects
        '
        Me.miAxobjects.Text = "axobjects.ini"
        '
        'miInput
        '
        Me.miInput.Text = "input.ini"
        '
        'miOpera
        '
        Me.miOpera.Text = "opera.ini"
        '
        'miOpera1
        '
        Me.miOpera1.Text = "opera1.ini"
        '
        'miOverride
        '
        Me.miOverride.Text = "override.ini"
        '
        'miOverrideDownloaded
        '
        Me.miOverrideDownloaded.Text = "override_dnld.ini"
        '
        'miXmlentities
        '
        Me.miXmlentities.Text = "xmlentities.ini"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'miErrors
        '
        Me.miErrors.Text = "errors.log"
        '
        'miFixOperaFlash
        '
        Me.miFixOperaFlash.Text = "fixOperaFlash.log"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "-"
        '
        'miAxobjectsB
        '
        Me.miAxobjectsB.Enabled = False
        Me.miAxobjectsB.Text = "axobjects.bup"
        '
        'miOperaB
        '
        Me.miOperaB.Enabled = False
        Me.miOperaB.Text = "opera.bup"
        '
        'miOpera1B
        '
        Me.miOpera1B.Enabled = False
        Me.miOpera1B.Text = "opera1.bup"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'miPrintInfo
        '
        Me.miPrintInfo.Enabled = False
        Me.miPrintInfo.Text = "Information"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "-"
        '
        'miReset
        '
        Me.miReset.Text = "Soft Reset"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "-"
        '
        'miExit
        '
        Me.miExit.Text = "Exit"
        '
        'miTools
        '
        Me.miTools.MenuItems.Add(Me.miCheckFlash)
        Me.miTools.MenuItems.Add(Me.miUAString)
        Me.miTools.MenuItems.Add(Me.MenuItem2)
        Me.miTools.MenuItems.Add(Me.miPushInternet)
        Me.miTools.MenuItems.Add(Me.miDefautBrowser)
        Me.miTools.MenuItems.Add(Me.MenuItem3)
        Me.miTools.MenuItems.Add(Me.miOperaIsRunning)
        Me.miTools.MenuItems.Add(Me.MenuItem9)
        Me.miTools.MenuItems.Add(Me.miAdvanced)
        Me.miTools.Text = "Tools"
        '
        'miCheckFlash
        '
        Me.miCheckFlash.Text = "Flash version"
        '
        'miUAString
        '
        Me.miUAString.Text = "User Agent string"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'miPushInternet
        '
        Me.miPushInternet.Checked = True
        Me.miPushInternet.Text = "Push Internet"
        '
        'miDefautBrowser
        '
        Me.miDefautBrowser.Checked = True
        Me.miDefautBrowser.Text = "Default browser"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'miOperaIsRunning
        '
        Me.miOperaIsRunning.Enabled = False
        Me.miOperaIsRunning.Text = "Opera is running"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "-"
        '
        'miAdvanced
        '
        Me.miAdvanced.MenuItems.Add(Me.miMimicDeployment)
        Me.miAdvanced.MenuItems.Add(Me.miPackage)
        Me.miAdvanced.MenuItems.Add(Me.miLibraries)
        Me.miAdvanced.MenuItems.Add(Me.miRegistry)
        Me.miAdvanced.MenuItems.Add(Me.miCache)
        Me.miAdvanced.MenuItems.Add(Me.miDebug)
        Me.miAdvanced.Text = "Advanced"
        '
        'miMimicDeployment
        '
        Me.miMimicDeployment.Text = "Mimic Deployment"
        '
        'miPackage
        '
        Me.miPackage.MenuItems.Add(Me.miExtract)
        Me.miPackage.MenuItems.Add(Me.miDeploy)
        Me.miPackage.MenuItems.Add(Me.miDeletePack)
        Me.miPackage.MenuItems.Add(Me.miUninstall)
        Me.miPackage.Text = "Flash Package"
        '
        'miExtract
        '
        Me.miExtract.Text = "Extract"
        '
        'miDeploy
        '
        Me.miDeploy.Text = "Deploy"
        '
        'miDeletePack
        '
        Me.miDeletePack.Text = "Delete"
        '
        'miUninstall
        '
        Me.miUninstall.Text = "Uninstall"
        '
        'miLibraries
        '
        Me.miLibraries.MenuItems.Add(Me.miDelete)
        Me.miLibraries.MenuItems.Add(Me.miUnregister)
        Me.miLibraries.Text = "Libraries"
        '
        'miDelete
        '
        Me.miDelete.Enabled = False
        Me.miDelete.Text = "Delete"
        '
        'miUnregister
        '
        Me.miUnregister.Text = "Unregister"
        '
        'miRegistry
        '
        Me.miRegistry.MenuItems.Add(Me.miFreeRAM)
        Me.miRegistry.MenuItems.Add(Me.miDelUserPrefs)
        Me.miRegistry.Text = "Registry"
        '
        'miFreeRAM
        '
        Me.miFreeRAM.Text = "Free extra RAM"
        '
        'miDelUserPrefs
        '
        Me.miDelUserPrefs.Text = "Delete User Prefs"
        '
        'miCache
        '
        Me.miCache.Text = "Flush Cache"
        '
        'miDebug
        '
        Me.miDebug.Text = "Debug Mode"
        '
        'tabCtrl
        '
        Me.tabCtrl.Controls.Add(Me.TabDLL)
        Me.tabCtrl.Controls.Add(Me.TabFIX)
        Me.tabCtrl.Controls.Add(Me.TabLOG)
        Me.tabCtrl.Controls.Add(Me.TabABOUT)
        Me.tabCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabCtrl.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.tabCtrl.Location = New System.Drawing.Point(0, 0)
        Me.tabCtrl.Name = "tabCtrl"
        Me.tabCtrl.SelectedIndex = 0
        Me.tabCtrl.Size = New System.Drawing.Size(240, 268)
        Me.tabCtrl.TabIndex = 0
        '
        'TabDLL
        '
        Me.TabDLL.AutoScroll = True
        Me.TabDLL.BackColor = System.Drawing.Color.White
        Me.TabDLL.Controls.Add(Me.Label1)
        Me.TabDLL.Controls.Add(Me.PlayMode)
        Me.TabDLL.Controls.Add(Me.currDLL)
        Me.TabDLL.Controls.Add(Me.lbl4)
        Me.TabDLL.Controls.Add(Me.lblDLLVersion)
        Me.TabDLL.Controls.Add(Me.lbl2)
        Me.TabDLL.Controls.Add(Me.lbl1)
        Me.TabDLL.Controls.Add(Me.lblCurrDLL)
        Me.TabDLL.Controls.Add(Me.btnUnRegDLL)
        Me.TabDLL.Controls.Add(Me.btnRegDLL)
        Me.TabDLL.Location = New System.Drawing.Point(0, 0)
        Me.TabDLL.Name = "TabDLL"
        Me.TabDLL.Size = New System.Drawing.Size(240, 241)
        Me.TabDLL.Text = " DLL "
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(26, 150)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(187, 17)
        Me.Label1.Text = "Available Players"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PlayMode
        '
        Me.PlayMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlayMode.BackColor = System.Drawing.SystemColors.Info
        Me.PlayMode.Enabled = False
        Me.PlayMode.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.PlayMode.Items.Add("Embedded Flash Player")
        Me.PlayMode.Location = New System.Drawing.Point(26, 170)
        Me.PlayMode.Name = "PlayMode"
        Me.PlayMode.Size = New System.Drawing.Size(187, 24)
        Me.PlayMode.TabIndex = 11
        '
        'currDLL
        '
        Me.currDLL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.currDLL.BackColor = System.Drawing.SystemColors.Info
        Me.currDLL.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.currDLL.Location = New System.Drawing.Point(7, 113)
        Me.currDLL.Name = "currDLL"
        Me.currDLL.Size = New System.Drawing.Size(226, 24)
        Me.currDLL.TabIndex = 5
        '
        'lbl4
        '
        Me.lbl4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl4.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl4.ForeColor = System.Drawing.Color.Black
        Me.lbl4.Location = New System.Drawing.Point(7, 47)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(226, 17)
        Me.lbl4.Text = "Version"
        Me.lbl4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDLLVersion
        '
        Me.lblDLLVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDLLVersion.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDLLVersion.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblDLLVersion.Location = New System.Drawing.Point(7, 64)
        Me.lblDLLVersion.Name = "lblDLLVersion"
        Me.lblDLLVersion.Size = New System.Drawing.Size(226, 17)
        Me.lblDLLVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl2
        '
        Me.lbl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl2.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl2.ForeColor = System.Drawing.Color.Black
        Me.lbl2.Location = New System.Drawing.Point(7, 93)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(226, 17)
        Me.lbl2.Text = "Available Flash libraries"
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl1
        '
        Me.lbl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl1.ForeColor = System.Drawing.Color.Black
        Me.lbl1.Location = New System.Drawing.Point(7, 4)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(226, 17)
        Me.lbl1.Text = "Registered Flash library"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCurrDLL
        '
        Me.lblCurrDLL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurrDLL.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCurrDLL.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblCurrDLL.Location = New System.Drawing.Point(7, 21)
        Me.lblCurrDLL.Name = "lblCurrDLL"
        Me.lblCurrDLL.Size = New System.Drawing.Size(226, 17)
        Me.lblCurrDLL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnUnRegDLL
        '
        Me.btnUnRegDLL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnRegDLL.Enabled = False
        Me.btnUnRegDLL.Location = New System.Drawing.Point(127, 209)
        Me.btnUnRegDLL.Name = "btnUnRegDLL"
        Me.btnUnRegDLL.Size = New System.Drawing.Size(86, 24)
        Me.btnUnRegDLL.TabIndex = 4
        Me.btnUnRegDLL.Text = "Unregister"
        '
        'btnRegDLL
        '
        Me.btnRegDLL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRegDLL.Enabled = False
        Me.btnRegDLL.Location = New System.Drawing.Point(26, 209)
        Me.btnRegDLL.Name = "btnRegDLL"
        Me.btnRegDLL.Size = New System.Drawing.Size(86, 24)
        Me.btnRegDLL.TabIndex = 3
        Me.btnRegDLL.Text = "Register"
        '
        'TabFIX
        '
        Me.TabFIX.AutoScroll = True
        Me.TabFIX.BackColor = System.Drawing.Color.White
        Me.TabFIX.Controls.Add(Me.lblTabs)
        Me.TabFIX.Controls.Add(Me.MaxTabs)
        Me.TabFIX.Controls.Add(Me.lblCache)
        Me.TabFIX.Controls.Add(Me.DiskCache)
        Me.TabFIX.Controls.Add(Me.lbl9)
        Me.TabFIX.Controls.Add(Me.UALanguage)
        Me.TabFIX.Controls.Add(Me.OperaRoot)
        Me.TabFIX.Controls.Add(Me.OperaVersion)
        Me.TabFIX.Controls.Add(Me.lbl7)
        Me.TabFIX.Controls.Add(Me.lbl5)
        Me.TabFIX.Controls.Add(Me.SafeMode)
        Me.TabFIX.Controls.Add(Me.UAProfDevice)
        Me.TabFIX.Controls.Add(Me.btnRestore)
        Me.TabFIX.Controls.Add(Me.patchOpera)
        Me.TabFIX.Controls.Add(Me.patchAxobjects)
        Me.TabFIX.Controls.Add(Me.lbl3)
        Me.TabFIX.Controls.Add(Me.btnFix)
        Me.TabFIX.Controls.Add(Me.regNPFL3ppc)
        Me.TabFIX.Controls.Add(Me.enablePligins)
        Me.TabFIX.Controls.Add(Me.lblINIname1)
        Me.TabFIX.Controls.Add(Me.lblINIname2)
        Me.TabFIX.Location = New System.Drawing.Point(0, 0)
        Me.TabFIX.Name = "TabFIX"
        Me.TabFIX.Size = New System.Drawing.Size(240, 241)
        Me.TabFIX.Text = " FIX "
        '
        'lblTabs
        '
        Me.lblTabs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTabs.Enabled = False
        Me.lblTabs.ForeColor = System.Drawing.Color.Red
        Me.lblTabs.Location = New System.Drawing.Point(145, 160)
        Me.lblTabs.Name = "lblTabs"
        Me.lblTabs.Size = New System.Drawing.Size(88, 16)
        Me.lblTabs.Text = "2 Tabs"
        Me.lblTabs.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MaxTabs
        '
        Me.MaxTabs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxTabs.BackColor = System.Drawing.Color.White
        Me.MaxTabs.LargeChange = 1
        Me.MaxTabs.Location = New System.Drawing.Point(145, 139)
        Me.MaxTabs.Maximum = 9
        Me.MaxTabs.Minimum = 1
        Me.MaxTabs.Name = "MaxTabs"
        Me.MaxTabs.Size = New System.Drawing.Size(88, 24)
        Me.MaxTabs.TabIndex = 74
        Me.MaxTabs.TickStyle = System.Windows.Forms.TickStyle.None
        Me.MaxTabs.Value = 2
        '
        'lblCache
        '
        Me.lblCache.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCache.Enabled = False
        Me.lblCache.ForeColor = System.Drawing.Color.Red
        Me.lblCache.Location = New System.Drawing.Point(145, 114)
        Me.lblCache.Name = "lblCache"
        Me.lblCache.Size = New System.Drawing.Size(88, 16)
        Me.lblCache.Text = "4MB Cache"
        Me.lblCache.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DiskCache
        '
        Me.DiskCache.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiskCache.BackColor = System.Drawing.Color.White
        Me.DiskCache.LargeChange = 1
        Me.DiskCache.Location = New System.Drawing.Point(145, 94)
        Me.DiskCache.Maximum = 20
        Me.DiskCache.Minimum = 1
        Me.DiskCache.Name = "DiskCache"
        Me.DiskCache.Size = New System.Drawing.Size(88, 24)
        Me.DiskCache.TabIndex = 66
        Me.DiskCache.TickStyle = System.Windows.Forms.TickStyle.None
        Me.DiskCache.Value = 4
        '
        'lbl9
        '
        Me.lbl9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl9.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl9.ForeColor = System.Drawing.Color.Black
        Me.lbl9.Location = New System.Drawing.Point(188, 47)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(45, 17)
        Me.lbl9.Text = "Opera"
        Me.lbl9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'UALanguage
        '
        Me.UALanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UALanguage.BackColor = System.Drawing.SystemColors.Info
        Me.UALanguage.Enabled = False
        Me.UALanguage.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.UALanguage.Location = New System.Drawing.Point(141, 66)
        Me.UALanguage.Name = "UALanguage"
        Me.UALanguage.Size = New System.Drawing.Size(39, 24)
        Me.UALanguage.TabIndex = 60
        '
        'OperaRoot
        '
        Me.OperaRoot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OperaRoot.BackColor = System.Drawing.SystemColors.Info
        Me.OperaRoot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.OperaRoot.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.OperaRoot.Location = New System.Drawing.Point(7, 19)
        Me.OperaRoot.Name = "OperaRoot"
        Me.OperaRoot.Size = New System.Drawing.Size(226, 24)
        Me.OperaRoot.TabIndex = 54
        '
        'OperaVersion
        '
        Me.OperaVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OperaVersion.BackColor = System.Drawing.SystemColors.Info
        Me.OperaVersion.Enabled = False
        Me.OperaVersion.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.OperaVersion.Items.Add("9.50")
        Me.OperaVersion.Items.Add("9.70")
        Me.OperaVersion.Location = New System.Drawing.Point(186, 66)
        Me.OperaVersion.Name = "OperaVersion"
        Me.OperaVersion.Size = New System.Drawing.Size(47, 24)
        Me.OperaVersion.TabIndex = 48
        '
        'lbl7
        '
        Me.lbl7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl7.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl7.ForeColor = System.Drawing.Color.Black
        Me.lbl7.Location = New System.Drawing.Point(141, 47)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(39, 17)
        Me.lbl7.Text = "Lang"
        Me.lbl7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl5
        '
        Me.lbl5.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl5.ForeColor = System.Drawing.Color.Black
        Me.lbl5.Location = New System.Drawing.Point(7, 47)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(128, 17)
        Me.lbl5.Text = "UAProf Device"
        Me.lbl5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SafeMode
        '
        Me.SafeMode.Checked = True
        Me.SafeMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SafeMode.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SafeMode.ForeColor = System.Drawing.Color.OrangeRed
        Me.SafeMode.Location = New System.Drawing.Point(7, 96)
        Me.SafeMode.Name = "SafeMode"
        Me.SafeMode.Size = New System.Drawing.Size(93, 22)
        Me.SafeMode.TabIndex = 35
        Me.SafeMode.Text = "Safe Mode"
        '
        'UAProfDevice
        '
        Me.UAProfDevice.BackColor = System.Drawing.SystemColors.Info
        Me.UAProfDevice.Enabled = False
        Me.UAProfDevice.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.UAProfDevice.Items.Add("")
        Me.UAProfDevice.Location = New System.Drawing.Point(7, 66)
        Me.UAProfDevice.Name = "UAProfDevice"
        Me.UAProfDevice.Size = New System.Drawing.Size(128, 24)
        Me.UAProfDevice.TabIndex = 34
        '
        'btnRestore
        '
        Me.btnRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRestore.Enabled = False
        Me.btnRestore.Location = New System.Drawing.Point(26, 209)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(86, 24)
        Me.btnRestore.TabIndex = 25
        Me.btnRestore.Text = "Restore"
        '
        'patchOpera
        '
        Me.patchOpera.BackColor = System.Drawing.Color.White
        Me.patchOpera.Checked = True
        Me.patchOpera.CheckState = System.Windows.Forms.CheckState.Checked
        Me.patchOpera.ForeColor = System.Drawing.Color.Transparent
        Me.patchOpera.Location = New System.Drawing.Point(26, 139)
        Me.patchOpera.Name = "patchOpera"
        Me.patchOpera.Size = New System.Drawing.Size(19, 18)
        Me.patchOpera.TabIndex = 9
        Me.patchOpera.Text = " "
        '
        'patchAxobjects
        '
        Me.patchAxobjects.BackColor = System.Drawing.Color.White
        Me.patchAxobjects.Checked = True
        Me.patchAxobjects.CheckState = System.Windows.Forms.CheckState.Checked
        Me.patchAxobjects.ForeColor = System.Drawing.Color.Transparent
        Me.patchAxobjects.Location = New System.Drawing.Point(26, 118)
        Me.patchAxobjects.Name = "patchAxobjects"
        Me.patchAxobjects.Size = New System.Drawing.Size(19, 19)
        Me.patchAxobjects.TabIndex = 8
        Me.patchAxobjects.Text = " "
        '
        'lbl3
        '
        Me.lbl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl3.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lbl3.ForeColor = System.Drawing.Color.Black
        Me.lbl3.Location = New System.Drawing.Point(7, 2)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(229, 17)
        Me.lbl3.Text = "Opera's root folder"
        Me.lbl3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnFix
        '
        Me.btnFix.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFix.Location = New System.Drawing.Point(127, 209)
        Me.btnFix.Name = "btnFix"
        Me.btnFix.Size = New System.Drawing.Size(86, 24)
        Me.btnFix.TabIndex = 4
        Me.btnFix.Text = "Fix it!"
        '
        'regNPFL3ppc
        '
        Me.regNPFL3ppc.Enabled = False
        Me.regNPFL3ppc.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.regNPFL3ppc.ForeColor = System.Drawing.Color.DimGray
        Me.regNPFL3ppc.Location = New System.Drawing.Point(32, 179)
        Me.regNPFL3ppc.Name = "regNPFL3ppc"
        Me.regNPFL3ppc.Size = New System.Drawing.Size(196, 19)
        Me.regNPFL3ppc.TabIndex = 22
        Me.regNPFL3ppc.Text = "Register NPFL3ppc.dll as plugin"
        '
        'enablePligins
        '
        Me.enablePligins.Checked = True
        Me.enablePligins.CheckState = System.Windows.Forms.CheckState.Checked
        Me.enablePligins.Enabled = False
        Me.enablePligins.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.enablePligins.ForeColor = System.Drawing.Color.DimGray
        Me.enablePligins.Location = New System.Drawing.Point(32, 160)
        Me.enablePligins.Name = "enablePligins"
        Me.enablePligins.Size = New System.Drawing.Size(107, 19)
        Me.enablePligins.TabIndex = 21
        Me.enablePligins.Text = "Enable Plugins"
        '
        'lblINIname1
        '
        Me.lblINIname1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblINIname1.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblINIname1.Location = New System.Drawing.Point(48, 121)
        Me.lblINIname1.Name = "lblINIname1"
        Me.lblINIname1.Size = New System.Drawing.Size(91, 16)
        Me.lblINIname1.Text = "axobjects.ini"
        '
        'lblINIname2
        '
        Me.lblINIname2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblINIname2.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblINIname2.Location = New System.Drawing.Point(48, 142)
        Me.lblINIname2.Name = "lblINIname2"
        Me.lblINIname2.Size = New System.Drawing.Size(91, 15)
        Me.lblINIname2.Text = "opera.ini"
        '
        'TabLOG
        '
        Me.TabLOG.AutoScroll = True
        Me.TabLOG.Controls.Add(Me.LogWindow)
        Me.TabLOG.Location = New System.Drawing.Point(0, 0)
        Me.TabLOG.Name = "TabLOG"
        Me.TabLOG.Size = New System.Drawing.Size(232, 239)
        Me.TabLOG.Text = " LOG "
        '
        'LogWindow
        '
        Me.LogWindow.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LogWindow.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LogWindow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogWindow.Location = New System.Drawing.Point(0, 0)
        Me.LogWindow.Multiline = True
        Me.LogWindow.Name = "LogWindow"
        Me.LogWindow.ReadOnly = True
        Me.LogWindow.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.LogWindow.Size = New System.Drawing.Size(232, 239)
        Me.LogWindow.TabIndex = 0
        Me.LogWindow.WordWrap = False
        '
        'TabABOUT
        '
        Me.TabABOUT.AutoScroll = True
        Me.TabABOUT.BackColor = System.Drawing.Color.White
        Me.TabABOUT.Controls.Add(Me.lblPackVersion)
        Me.TabABOUT.Controls.Add(donate)
        Me.TabABOUT.Controls.Add(linkHome)
        Me.TabABOUT.Controls.Add(linkForum)
        Me.TabABOUT.Controls.Add(lblName)
        Me.TabABOUT.Controls.Add(lblOwner)
        Me.TabABOUT.Controls.Add(Me.btnRollback)
        Me.TabABOUT.Controls.Add(Me.lblAppVersion)
        Me.TabABOUT.Controls.Add(Logo)
        Me.TabABOUT.Location = New System.Drawing.Point(0, 0)
        Me.TabABOUT.Name = "TabABOUT"
        Me.TabABOUT.Size = New System.Drawing.Size(232, 239)
        Me.TabABOUT.Text = " ABOUT "
        '
        'lblPackVersion
        '
        Me.lblPackVersion.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lblPackVersion.ForeColor = System.Drawing.Color.Maroon
        Me.lblPackVersion.Location = New System.Drawing.Point(130, 52)
        Me.lblPackVersion.Name = "lblPackVersion"
        Me.lblPackVersion.Size = New System.Drawing.Size(101, 17)
        Me.lblPackVersion.Text = "Pack: "
        Me.lblPackVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnRollback
        '
        Me.btnRollback.Location = New System.Drawing.Point(8, 167)
        Me.btnRollback.Name = "btnRollback"
        Me.btnRollback.Size = New System.Drawing.Size(97, 24)
        Me.btnRollback.TabIndex = 26
        Me.btnRollback.Text = "Rollback"
        '
        'lblAppVersion
        '
        Me.lblAppVersion.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lblAppVersion.ForeColor = System.Drawing.Color.Maroon
        Me.lblAppVersion.Location = New System.Drawing.Point(130, 35)
        Me.lblAppVersion.Name = "lblAppVersion"
        Me.lblAppVersion.Size = New System.Drawing.Size(101, 17)
        Me.lblAppVersion.Text = "App: "
        Me.lblAppVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnDeploy
        '
        Me.btnDeploy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeploy.Location = New System.Drawing.Point(7, 67)
        Me.btnDeploy.Name = "btnDeploy"
        Me.btnDeploy.Size = New System.Drawing.Size(226, 44)
        Me.btnDeploy.TabIndex = 7
        Me.btnDeploy.Text = "Deploy Flash Libraries"
        Me.btnDeploy.Visible = False
        '
        'lblDeploy
        '
        Me.lblDeploy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDeploy.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lblDeploy.ForeColor = System.Drawing.Color.Red
        Me.lblDeploy.Location = New System.Drawing.Point(7, 114)
        Me.lblDeploy.Name = "lblDeploy"
        Me.lblDeploy.Size = New System.Drawing.Size(226, 119)
        Me.lblDeploy.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'silentDeploy
        '
        Me.silentDeploy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.silentDeploy.Checked = True
        Me.silentDeploy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.silentDeploy.ForeColor = System.Drawing.Color.DimGray
        Me.silentDeploy.Location = New System.Drawing.Point(88, 20)
        Me.silentDeploy.Name = "silentDeploy"
        Me.silentDeploy.Size = New System.Drawing.Size(64, 18)
        Me.silentDeploy.TabIndex = 10
        Me.silentDeploy.Text = "silent"
        Me.silentDeploy.Visible = False
        '
        'deleteDeploy
        '
        Me.deleteDeploy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.deleteDeploy.Checked = True
        Me.deleteDeploy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.deleteDeploy.ForeColor = System.Drawing.Color.DimGray
        Me.deleteDeploy.Location = New System.Drawing.Point(88, 44)
        Me.deleteDeploy.Name = "deleteDeploy"
        Me.deleteDeploy.Size = New System.Drawing.Size(64, 18)
        Me.deleteDeploy.TabIndex = 11
        Me.deleteDeploy.Text = "delete"
        Me.deleteDeploy.Visible = False
        '
        'mForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.tabCtrl)
        Me.Controls.Add(Me.btnDeploy)
        Me.Controls.Add(Me.lblDeploy)
        Me.Controls.Add(Me.silentDeploy)
        Me.Controls.Add(Me.deleteDeploy)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mMenu
        Me.Name = "mForm"
        Me.Text = "fixOperaFlash"
        Me.tabCtrl.ResumeLayout(False)
        Me.TabDLL.ResumeLayout(False)
        Me.TabFIX.ResumeLayout(False)
        Me.TabLOG.ResumeLayout(False)
        Me.TabABOUT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents TabLOG As System.Windows.Forms.TabPage
    Friend WithEvents TabDLL As System.Windows.Forms.TabPage
    Friend WithEvents currDLL As System.Windows.Forms.ComboBox
    Friend WithEvents btnUnRegDLL As System.Windows.Forms.Button
    Friend WithEvents btnRegDLL As System.Windows.Forms.Button
    Friend WithEvents TabFIX As System.Windows.Forms.TabPage
    Friend WithEvents TabABOUT As System.Windows.Forms.TabPage
    Friend WithEvents lblCurrDLL As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents LogWindow As System.Windows.Forms.TextBox
    Friend WithEvents btnFix As System.Windows.Forms.Button
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents patchOpera As System.Windows.Forms.CheckBox
    Friend WithEvents patchAxobjects As System.Windows.Forms.CheckBox
    Friend WithEvents btnDeploy As System.Windows.Forms.Button
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lblDLLVersion As System.Windows.Forms.Label
    Friend WithEvents lblDeploy As System.Windows.Forms.Label
    Friend WithEvents enablePligins As System.Windows.Forms.CheckBox
    Friend WithEvents regNPFL3ppc As System.Windows.Forms.CheckBox
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnRollback As System.Windows.Forms.Button
    Friend WithEvents lblAppVersion As System.Windows.Forms.Label
    Friend WithEvents miFile As System.Windows.Forms.MenuItem
    Friend WithEvents miExit As System.Windows.Forms.MenuItem
    Friend WithEvents miTools As System.Windows.Forms.MenuItem
    Friend WithEvents miViewINI As System.Windows.Forms.MenuItem
    Friend WithEvents miOpera As System.Windows.Forms.MenuItem
    Friend WithEvents miOpera1 As System.Windows.Forms.MenuItem
    Friend WithEvents miAxobjects As System.Windows.Forms.MenuItem
    Friend WithEvents miXmlentities As System.Windows.Forms.MenuItem
    Friend WithEvents miOverride As System.Windows.Forms.MenuItem
    Friend WithEvents miInput As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents miAxobjectsB As System.Windows.Forms.MenuItem
    Friend WithEvents miOperaB As System.Windows.Forms.MenuItem
    Friend WithEvents miOpera1B As System.Windows.Forms.MenuItem
    Friend WithEvents silentDeploy As System.Windows.Forms.CheckBox
    Friend WithEvents deleteDeploy As System.Windows.Forms.CheckBox
    Friend WithEvents miCheckFlash As System.Windows.Forms.MenuItem
    Friend WithEvents lblINIname1 As System.Windows.Forms.Label
    Friend WithEvents lblINIname2 As System.Windows.Forms.Label
    Friend WithEvents miDefautBrowser As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents miPushInternet As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents miPrintInfo As System.Windows.Forms.MenuItem
    Friend WithEvents lblPackVersion As System.Windows.Forms.Label
    Friend WithEvents UAProfDevice As System.Windows.Forms.ComboBox
    Friend WithEvents SafeMode As System.Windows.Forms.CheckBox
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents miAdvanced As System.Windows.Forms.MenuItem
    Friend WithEvents miMimicDeployment As System.Windows.Forms.MenuItem
    Friend WithEvents miPackage As System.Windows.Forms.MenuItem
    Friend WithEvents miExtract As System.Windows.Forms.MenuItem
    Friend WithEvents miDeploy As System.Windows.Forms.MenuItem
    Friend WithEvents miUninstall As System.Windows.Forms.MenuItem
    Friend WithEvents miLibraries As System.Windows.Forms.MenuItem
    Friend WithEvents miDelete As System.Windows.Forms.MenuItem
    Friend WithEvents miDeletePack As System.Windows.Forms.MenuItem
    Friend WithEvents miUnregister As System.Windows.Forms.MenuItem
    Friend WithEvents miReset As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents OperaVersion As System.Windows.Forms.ComboBox
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents miUAString As System.Windows.Forms.MenuItem
    Friend WithEvents OperaRoot As System.Windows.Forms.ComboBox
    Friend WithEvents miRegistry As System.Windows.Forms.MenuItem
    Friend WithEvents miDelUserPrefs As System.Windows.Forms.MenuItem
    Friend WithEvents PlayMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UALanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents DiskCache As System.Windows.Forms.TrackBar
    Friend WithEvents lblCache As System.Windows.Forms.Label
    Friend WithEvents lblTabs As System.Windows.Forms.Label
    Friend WithEvents MaxTabs As System.Windows.Forms.TrackBar
    Friend WithEvents miCache As System.Windows.Forms.MenuItem
    Friend WithEvents miDebug As System.Windows.Forms.MenuItem
    Friend WithEvents miOverrideDownloaded As System.Windows.Forms.MenuItem
    Friend WithEvents miErrors As System.Windows.Forms.MenuItem
    Friend WithEvents miFixOperaFlash As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents miOperaIsRunning As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents miFreeRAM As System.Windows.Forms.MenuItem

End Class
