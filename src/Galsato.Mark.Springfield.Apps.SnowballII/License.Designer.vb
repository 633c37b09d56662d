Partial Class License
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mtbLicenseKey As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lnkWebsite As System.Windows.Forms.LinkLabel
    Friend WithEvents btnBuy As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblThankYou As System.Windows.Forms.Label
    Friend WithEvents pictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(License))
        Me.lnkWebsite = New System.Windows.Forms.LinkLabel
        Me.btnBuy = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblThankYou = New System.Windows.Forms.Label
        Me.pictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnRegister = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.mtbLicenseKey = New System.Windows.Forms.MaskedTextBox
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lnkWebsite
        '
        Me.lnkWebsite.Location = New System.Drawing.Point(16, 96)
        Me.lnkWebsite.Name = "lnkWebsite"
        Me.lnkWebsite.Size = New System.Drawing.Size(80, 23)
        Me.lnkWebsite.TabIndex = 5
        Me.lnkWebsite.TabStop = True
        Me.lnkWebsite.Text = "Visit Website"
        Me.lnkWebsite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBuy
        '
        Me.btnBuy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBuy.Location = New System.Drawing.Point(536, 184)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(80, 24)
        Me.btnBuy.TabIndex = 2
        Me.btnBuy.Text = "Buy Now!"
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(536, 248)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 24)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(96, 48)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(416, 128)
        Me.lblMessage.TabIndex = 7
        Me.lblMessage.Text = resources.GetString("lblMessage.Text")
        '
        'lblThankYou
        '
        Me.lblThankYou.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThankYou.Location = New System.Drawing.Point(96, 16)
        Me.lblThankYou.Name = "lblThankYou"
        Me.lblThankYou.Size = New System.Drawing.Size(336, 23)
        Me.lblThankYou.TabIndex = 6
        Me.lblThankYou.Text = "License Registration"
        '
        'pictureBox1
        '
        Me.pictureBox1.Image = CType(resources.GetObject("pictureBox1.Image"), System.Drawing.Image)
        Me.pictureBox1.Location = New System.Drawing.Point(16, 16)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(72, 72)
        Me.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pictureBox1.TabIndex = 29
        Me.pictureBox1.TabStop = False
        '
        'btnRegister
        '
        Me.btnRegister.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRegister.Location = New System.Drawing.Point(536, 216)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(80, 24)
        Me.btnRegister.TabIndex = 3
        Me.btnRegister.Text = "Register"
        '
        'Label5
        '
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(96, 198)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(118, 23)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "License Key:"
        '
        'mtbLicenseKey
        '
        Me.mtbLicenseKey.AsciiOnly = True
        Me.mtbLicenseKey.Location = New System.Drawing.Point(176, 195)
        Me.mtbLicenseKey.Mask = ">AAAAA-AAAAA-AAAAA-AAAAA"
        Me.mtbLicenseKey.Name = "mtbLicenseKey"
        Me.mtbLicenseKey.Size = New System.Drawing.Size(269, 20)
        Me.mtbLicenseKey.TabIndex = 0
        '
        'License
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 288)
        Me.Controls.Add(Me.mtbLicenseKey)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lnkWebsite)
        Me.Controls.Add(Me.btnBuy)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblThankYou)
        Me.Controls.Add(Me.pictureBox1)
        Me.Controls.Add(Me.btnRegister)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "License"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License"
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
