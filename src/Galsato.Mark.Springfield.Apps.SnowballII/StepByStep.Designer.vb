<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StepByStep
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlStep6 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnStep6Continue As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cboiPod As System.Windows.Forms.ComboBox
    Friend WithEvents btnCheckForiPods As System.Windows.Forms.Button
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSupportTechSupport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSupportCopyDatabase As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSupportDirectory As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents mnuCheckForUpdates As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StepByStep))
        Me.picStatus1 = New System.Windows.Forms.PictureBox
        Me.imlFlags = New System.Windows.Forms.ImageList(Me.components)
        Me.picStatus2 = New System.Windows.Forms.PictureBox
        Me.picStatus3 = New System.Windows.Forms.PictureBox
        Me.picStatus4 = New System.Windows.Forms.PictureBox
        Me.picStatus5 = New System.Windows.Forms.PictureBox
        Me.picStatus6 = New System.Windows.Forms.PictureBox
        Me.picStatus7 = New System.Windows.Forms.PictureBox
        Me.picStatus8 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblStep5 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblStep7 = New System.Windows.Forms.Label
        Me.lblStep8 = New System.Windows.Forms.Label
        Me.lblStep9 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.pnlStep1 = New System.Windows.Forms.Panel
        Me.btnStart = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.pnlMessage = New System.Windows.Forms.Panel
        Me.lblMessage = New System.Windows.Forms.Label
        Me.picStatus9 = New System.Windows.Forms.PictureBox
        Me.pnlStep5 = New System.Windows.Forms.Panel
        Me.btnStep5Continue = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.cboDrive = New System.Windows.Forms.ComboBox
        Me.pnlStep7 = New System.Windows.Forms.Panel
        Me.btnStep7Continue = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkImportIntoiTunes = New System.Windows.Forms.CheckBox
        Me.pnlStep8 = New System.Windows.Forms.Panel
        Me.btnBeginCopy = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.pnlStep12 = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.pnlStep10 = New System.Windows.Forms.Panel
        Me.lblSongCount = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.prgProgress = New System.Windows.Forms.ProgressBar
        Me.lblCopyMessage = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuContents = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuCheckForUpdates = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuSupportTechSupport = New System.Windows.Forms.MenuItem
        Me.mnuSupportCopyDatabase = New System.Windows.Forms.MenuItem
        Me.mnuSupportDirectory = New System.Windows.Forms.MenuItem
        Me.mnuRegister = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.pnlStep6 = New System.Windows.Forms.Panel
        Me.btnStep6Continue = New System.Windows.Forms.Button
        Me.btnCheckForiPods = New System.Windows.Forms.Button
        Me.cboiPod = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        CType(Me.picStatus1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStatus8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep1.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        CType(Me.picStatus9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep5.SuspendLayout()
        Me.pnlStep7.SuspendLayout()
        Me.pnlStep8.SuspendLayout()
        Me.pnlStep12.SuspendLayout()
        Me.pnlStep10.SuspendLayout()
        Me.pnlStep6.SuspendLayout()
        Me.SuspendLayout()
        '
        'picStatus1
        '
        Me.picStatus1.Location = New System.Drawing.Point(16, 24)
        Me.picStatus1.Name = "picStatus1"
        Me.picStatus1.Size = New System.Drawing.Size(24, 24)
        Me.picStatus1.TabIndex = 0
        Me.picStatus1.TabStop = False
        '
        'imlFlags
        '
        Me.imlFlags.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlFlags.ImageSize = New System.Drawing.Size(24, 24)
        Me.imlFlags.TransparentColor = System.Drawing.Color.Transparent
        '
        'picStatus2
        '
        Me.picStatus2.Location = New System.Drawing.Point(16, 56)
        Me.picStatus2.Name = "picStatus2"
        Me.picStatus2.Size = New System.Drawing.Size(24, 24)
        Me.picStatus2.TabIndex = 1
        Me.picStatus2.TabStop = False
        '
        'picStatus3
        '
        Me.picStatus3.Location = New System.Drawing.Point(16, 91)
        Me.picStatus3.Name = "picStatus3"
        Me.picStatus3.Size = New System.Drawing.Size(24, 24)
        Me.picStatus3.TabIndex = 4
        Me.picStatus3.TabStop = False
        '
        'picStatus4
        '
        Me.picStatus4.Location = New System.Drawing.Point(16, 123)
        Me.picStatus4.Name = "picStatus4"
        Me.picStatus4.Size = New System.Drawing.Size(24, 24)
        Me.picStatus4.TabIndex = 5
        Me.picStatus4.TabStop = False
        '
        'picStatus5
        '
        Me.picStatus5.Location = New System.Drawing.Point(16, 155)
        Me.picStatus5.Name = "picStatus5"
        Me.picStatus5.Size = New System.Drawing.Size(24, 24)
        Me.picStatus5.TabIndex = 6
        Me.picStatus5.TabStop = False
        '
        'picStatus6
        '
        Me.picStatus6.Location = New System.Drawing.Point(16, 187)
        Me.picStatus6.Name = "picStatus6"
        Me.picStatus6.Size = New System.Drawing.Size(24, 24)
        Me.picStatus6.TabIndex = 7
        Me.picStatus6.TabStop = False
        '
        'picStatus7
        '
        Me.picStatus7.Location = New System.Drawing.Point(16, 219)
        Me.picStatus7.Name = "picStatus7"
        Me.picStatus7.Size = New System.Drawing.Size(24, 24)
        Me.picStatus7.TabIndex = 8
        Me.picStatus7.TabStop = False
        '
        'picStatus8
        '
        Me.picStatus8.Location = New System.Drawing.Point(16, 251)
        Me.picStatus8.Name = "picStatus8"
        Me.picStatus8.Size = New System.Drawing.Size(24, 24)
        Me.picStatus8.TabIndex = 9
        Me.picStatus8.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(226, 23)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Disable iTunes auto sync with iPods"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStep5
        '
        Me.lblStep5.Location = New System.Drawing.Point(48, 91)
        Me.lblStep5.Name = "lblStep5"
        Me.lblStep5.Size = New System.Drawing.Size(264, 23)
        Me.lblStep5.TabIndex = 13
        Me.lblStep5.Text = "Select scratch drive"
        Me.lblStep5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(48, 123)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 23)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Check iTunes"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStep7
        '
        Me.lblStep7.Location = New System.Drawing.Point(48, 155)
        Me.lblStep7.Name = "lblStep7"
        Me.lblStep7.Size = New System.Drawing.Size(264, 23)
        Me.lblStep7.TabIndex = 15
        Me.lblStep7.Text = "Determine if importing to iTunes"
        Me.lblStep7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStep8
        '
        Me.lblStep8.Location = New System.Drawing.Point(48, 187)
        Me.lblStep8.Name = "lblStep8"
        Me.lblStep8.Size = New System.Drawing.Size(264, 23)
        Me.lblStep8.TabIndex = 16
        Me.lblStep8.Text = "Select iPod, iPhone or iPad"
        Me.lblStep8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStep9
        '
        Me.lblStep9.Location = New System.Drawing.Point(48, 219)
        Me.lblStep9.Name = "lblStep9"
        Me.lblStep9.Size = New System.Drawing.Size(168, 23)
        Me.lblStep9.TabIndex = 17
        Me.lblStep9.Text = "Read device song list"
        Me.lblStep9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(48, 251)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 23)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Copy songs from device"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(48, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 23)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Start"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlStep1
        '
        Me.pnlStep1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep1.Controls.Add(Me.btnStart)
        Me.pnlStep1.Controls.Add(Me.Label12)
        Me.pnlStep1.Controls.Add(Me.Label11)
        Me.pnlStep1.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(256, 360)
        Me.pnlStep1.TabIndex = 20
        '
        'btnStart
        '
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Location = New System.Drawing.Point(16, 304)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(224, 40)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "Start"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(14, 120)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(224, 54)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Click the ""Start"" button to begin the process. Please do not do anything else wi" & _
            "th your computer while this is in progress."
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(224, 96)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = resources.GetString("Label11.Text")
        '
        'pnlMessage
        '
        Me.pnlMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMessage.Controls.Add(Me.lblMessage)
        Me.pnlMessage.Location = New System.Drawing.Point(320, 8)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(256, 360)
        Me.pnlMessage.TabIndex = 21
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(16, 16)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(224, 336)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Message"
        '
        'picStatus9
        '
        Me.picStatus9.Location = New System.Drawing.Point(16, 283)
        Me.picStatus9.Name = "picStatus9"
        Me.picStatus9.Size = New System.Drawing.Size(24, 24)
        Me.picStatus9.TabIndex = 22
        Me.picStatus9.TabStop = False
        '
        'pnlStep5
        '
        Me.pnlStep5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep5.Controls.Add(Me.btnStep5Continue)
        Me.pnlStep5.Controls.Add(Me.Label14)
        Me.pnlStep5.Controls.Add(Me.Label13)
        Me.pnlStep5.Controls.Add(Me.cboDrive)
        Me.pnlStep5.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep5.Name = "pnlStep5"
        Me.pnlStep5.Size = New System.Drawing.Size(256, 360)
        Me.pnlStep5.TabIndex = 23
        '
        'btnStep5Continue
        '
        Me.btnStep5Continue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStep5Continue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStep5Continue.Location = New System.Drawing.Point(16, 304)
        Me.btnStep5Continue.Name = "btnStep5Continue"
        Me.btnStep5Continue.Size = New System.Drawing.Size(224, 40)
        Me.btnStep5Continue.TabIndex = 14
        Me.btnStep5Continue.Text = "Continue"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 120)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(160, 23)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Drive to hold copied tracks"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(224, 88)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = resources.GetString("Label13.Text")
        '
        'cboDrive
        '
        Me.cboDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDrive.Location = New System.Drawing.Point(16, 144)
        Me.cboDrive.Name = "cboDrive"
        Me.cboDrive.Size = New System.Drawing.Size(216, 21)
        Me.cboDrive.TabIndex = 10
        '
        'pnlStep7
        '
        Me.pnlStep7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep7.Controls.Add(Me.btnStep7Continue)
        Me.pnlStep7.Controls.Add(Me.Label15)
        Me.pnlStep7.Controls.Add(Me.chkImportIntoiTunes)
        Me.pnlStep7.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep7.Name = "pnlStep7"
        Me.pnlStep7.Size = New System.Drawing.Size(256, 360)
        Me.pnlStep7.TabIndex = 24
        '
        'btnStep7Continue
        '
        Me.btnStep7Continue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStep7Continue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStep7Continue.Location = New System.Drawing.Point(16, 304)
        Me.btnStep7Continue.Name = "btnStep7Continue"
        Me.btnStep7Continue.Size = New System.Drawing.Size(224, 40)
        Me.btnStep7Continue.TabIndex = 15
        Me.btnStep7Continue.Text = "Continue"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(16, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(224, 121)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = resources.GetString("Label15.Text")
        '
        'chkImportIntoiTunes
        '
        Me.chkImportIntoiTunes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkImportIntoiTunes.Location = New System.Drawing.Point(16, 144)
        Me.chkImportIntoiTunes.Name = "chkImportIntoiTunes"
        Me.chkImportIntoiTunes.Size = New System.Drawing.Size(112, 24)
        Me.chkImportIntoiTunes.TabIndex = 8
        Me.chkImportIntoiTunes.Text = "Import into iTunes"
        '
        'pnlStep8
        '
        Me.pnlStep8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep8.Controls.Add(Me.btnBeginCopy)
        Me.pnlStep8.Controls.Add(Me.Label16)
        Me.pnlStep8.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep8.Name = "pnlStep8"
        Me.pnlStep8.Size = New System.Drawing.Size(256, 360)
        Me.pnlStep8.TabIndex = 25
        '
        'btnBeginCopy
        '
        Me.btnBeginCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBeginCopy.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBeginCopy.Location = New System.Drawing.Point(16, 304)
        Me.btnBeginCopy.Name = "btnBeginCopy"
        Me.btnBeginCopy.Size = New System.Drawing.Size(224, 40)
        Me.btnBeginCopy.TabIndex = 16
        Me.btnBeginCopy.Text = "Begin Copying Tracks"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(224, 80)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Everything is now set to start copying tracks from the iPod, iPhone or iPad. Clic" & _
            "k the button below to begin copying tracks."
        '
        'pnlStep12
        '
        Me.pnlStep12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep12.Controls.Add(Me.btnClose)
        Me.pnlStep12.Controls.Add(Me.Label17)
        Me.pnlStep12.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep12.Name = "pnlStep12"
        Me.pnlStep12.Size = New System.Drawing.Size(264, 360)
        Me.pnlStep12.TabIndex = 26
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(88, 304)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 24)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(16, 136)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(224, 23)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Finished!"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlStep10
        '
        Me.pnlStep10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep10.Controls.Add(Me.lblSongCount)
        Me.pnlStep10.Controls.Add(Me.btnCancel)
        Me.pnlStep10.Controls.Add(Me.prgProgress)
        Me.pnlStep10.Controls.Add(Me.lblCopyMessage)
        Me.pnlStep10.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep10.Name = "pnlStep10"
        Me.pnlStep10.Size = New System.Drawing.Size(264, 360)
        Me.pnlStep10.TabIndex = 27
        '
        'lblSongCount
        '
        Me.lblSongCount.Location = New System.Drawing.Point(24, 320)
        Me.lblSongCount.Name = "lblSongCount"
        Me.lblSongCount.Size = New System.Drawing.Size(128, 23)
        Me.lblSongCount.TabIndex = 16
        Me.lblSongCount.Text = "Songs:"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(160, 320)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        '
        'prgProgress
        '
        Me.prgProgress.Location = New System.Drawing.Point(16, 288)
        Me.prgProgress.Name = "prgProgress"
        Me.prgProgress.Size = New System.Drawing.Size(232, 16)
        Me.prgProgress.TabIndex = 14
        '
        'lblCopyMessage
        '
        Me.lblCopyMessage.Location = New System.Drawing.Point(16, 16)
        Me.lblCopyMessage.Name = "lblCopyMessage"
        Me.lblCopyMessage.Size = New System.Drawing.Size(232, 248)
        Me.lblCopyMessage.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(48, 283)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 23)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Copy playlists from device"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 0
        Me.mnuExit.Text = "E&xit"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 1
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuContents, Me.MenuItem1, Me.mnuCheckForUpdates, Me.MenuItem3, Me.mnuRegister, Me.MenuItem2, Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuContents
        '
        Me.mnuContents.Index = 0
        Me.mnuContents.Text = "&Contents..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'mnuCheckForUpdates
        '
        Me.mnuCheckForUpdates.Index = 2
        Me.mnuCheckForUpdates.Text = "Check for &Updates"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSupportTechSupport, Me.mnuSupportCopyDatabase, Me.mnuSupportDirectory})
        Me.MenuItem3.Text = "&Support"
        '
        'mnuSupportTechSupport
        '
        Me.mnuSupportTechSupport.Index = 0
        Me.mnuSupportTechSupport.Text = "Contoso Tech &Support"
        '
        'mnuSupportCopyDatabase
        '
        Me.mnuSupportCopyDatabase.Index = 1
        Me.mnuSupportCopyDatabase.Text = "Make Copy of iPod/iPhone &Database to Send to Support"
        '
        'mnuSupportDirectory
        '
        Me.mnuSupportDirectory.Index = 2
        Me.mnuSupportDirectory.Text = "Open Directory Containing &Files to Email to Support"
        '
        'mnuRegister
        '
        Me.mnuRegister.Index = 4
        Me.mnuRegister.Text = "License..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 6
        Me.mnuAbout.Text = "&About..."
        '
        'pnlStep6
        '
        Me.pnlStep6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlStep6.Controls.Add(Me.btnStep6Continue)
        Me.pnlStep6.Controls.Add(Me.btnCheckForiPods)
        Me.pnlStep6.Controls.Add(Me.cboiPod)
        Me.pnlStep6.Controls.Add(Me.Label21)
        Me.pnlStep6.Controls.Add(Me.Label2)
        Me.pnlStep6.Controls.Add(Me.Label19)
        Me.pnlStep6.Controls.Add(Me.Label18)
        Me.pnlStep6.Controls.Add(Me.Label7)
        Me.pnlStep6.Controls.Add(Me.Label6)
        Me.pnlStep6.Controls.Add(Me.Label4)
        Me.pnlStep6.Controls.Add(Me.Label3)
        Me.pnlStep6.Location = New System.Drawing.Point(320, 8)
        Me.pnlStep6.Name = "pnlStep6"
        Me.pnlStep6.Size = New System.Drawing.Size(264, 360)
        Me.pnlStep6.TabIndex = 29
        '
        'btnStep6Continue
        '
        Me.btnStep6Continue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStep6Continue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStep6Continue.Location = New System.Drawing.Point(16, 304)
        Me.btnStep6Continue.Name = "btnStep6Continue"
        Me.btnStep6Continue.Size = New System.Drawing.Size(224, 40)
        Me.btnStep6Continue.TabIndex = 15
        Me.btnStep6Continue.Text = "Continue"
        '
        'btnCheckForiPods
        '
        Me.btnCheckForiPods.Location = New System.Drawing.Point(16, 107)
        Me.btnCheckForiPods.Name = "btnCheckForiPods"
        Me.btnCheckForiPods.Size = New System.Drawing.Size(233, 23)
        Me.btnCheckForiPods.TabIndex = 18
        Me.btnCheckForiPods.Text = "Check for iPods/iPhones/iPads"
        Me.btnCheckForiPods.UseVisualStyleBackColor = True
        '
        'cboiPod
        '
        Me.cboiPod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboiPod.FormattingEnabled = True
        Me.cboiPod.Location = New System.Drawing.Point(16, 30)
        Me.cboiPod.Name = "cboiPod"
        Me.cboiPod.Size = New System.Drawing.Size(233, 21)
        Me.cboiPod.TabIndex = 17
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(16, 136)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(234, 13)
        Me.Label21.TabIndex = 26
        Me.Label21.Text = "Non touch iPods must have ""disk use"" enabled:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Select iPod/iPhone/iPad to use"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(32, 281)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(205, 20)
        Me.Label19.TabIndex = 23
        Me.Label19.Text = "5. Click the ""Apply button"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(32, 246)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(216, 28)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "4. In iTunes, check the ""Manually mange music"" checkbox"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(32, 214)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(216, 33)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "3. Select the iPod in the Devices list along the left side of the iTunes window"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(32, 181)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(216, 33)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "2. If iTunes asks if you want to auto update, click the ""Cancel"" button"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(32, 159)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(183, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "1. Connect the iPod to your computer"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 46)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "If you connect your device and it doesn't appear in the list above, please click t" & _
            "he ""Check for iPods/iPhones/iPads"" button"
        '
        'StepByStep
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(594, 384)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.picStatus9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblStep9)
        Me.Controls.Add(Me.lblStep8)
        Me.Controls.Add(Me.lblStep7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblStep5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.picStatus8)
        Me.Controls.Add(Me.picStatus7)
        Me.Controls.Add(Me.picStatus6)
        Me.Controls.Add(Me.picStatus5)
        Me.Controls.Add(Me.picStatus4)
        Me.Controls.Add(Me.picStatus3)
        Me.Controls.Add(Me.picStatus2)
        Me.Controls.Add(Me.picStatus1)
        Me.Controls.Add(Me.pnlStep5)
        Me.Controls.Add(Me.pnlStep6)
        Me.Controls.Add(Me.pnlStep7)
        Me.Controls.Add(Me.pnlStep8)
        Me.Controls.Add(Me.pnlStep10)
        Me.Controls.Add(Me.pnlStep12)
        Me.Controls.Add(Me.pnlMessage)
        Me.Controls.Add(Me.pnlStep1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Name = "StepByStep"
        Me.Text = "StepByStep"
        CType(Me.picStatus1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStatus8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlMessage.ResumeLayout(False)
        CType(Me.picStatus9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep5.ResumeLayout(False)
        Me.pnlStep7.ResumeLayout(False)
        Me.pnlStep8.ResumeLayout(False)
        Me.pnlStep12.ResumeLayout(False)
        Me.pnlStep10.ResumeLayout(False)
        Me.pnlStep6.ResumeLayout(False)
        Me.pnlStep6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imlFlags As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents picStatus1 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus2 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus3 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus4 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus5 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus6 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus7 As System.Windows.Forms.PictureBox
    Friend WithEvents picStatus8 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents picStatus9 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents pnlStep5 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboDrive As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnStep5Continue As System.Windows.Forms.Button
    Friend WithEvents chkImportIntoiTunes As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnStep7Continue As System.Windows.Forms.Button
    Friend WithEvents pnlStep7 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep8 As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnBeginCopy As System.Windows.Forms.Button
    Friend WithEvents pnlStep12 As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlStep10 As System.Windows.Forms.Panel
    Friend WithEvents lblCopyMessage As System.Windows.Forms.Label
    Friend WithEvents prgProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblStep9 As System.Windows.Forms.Label
    Friend WithEvents lblSongCount As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblStep5 As System.Windows.Forms.Label
    Friend WithEvents lblStep7 As System.Windows.Forms.Label
    Friend WithEvents lblStep8 As System.Windows.Forms.Label
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRegister As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
End Class
