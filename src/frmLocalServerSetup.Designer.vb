Partial Class frmLocalServerSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLocalServerSetup))
        Me.panServerSetup = New System.Windows.Forms.Panel
        Me.picStatusLED = New System.Windows.Forms.PictureBox
        Me.rtbInstruction = New System.Windows.Forms.RichTextBox
        Me.btnGetIP = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tbxMaxLimit = New System.Windows.Forms.TextBox
        Me.tbxServerPort = New System.Windows.Forms.TextBox
        Me.tbxLoginPass = New System.Windows.Forms.TextBox
        Me.tbxServerName = New System.Windows.Forms.TextBox
        Me.tbxIP4 = New System.Windows.Forms.TextBox
        Me.tbxIP3 = New System.Windows.Forms.TextBox
        Me.tbxIP2 = New System.Windows.Forms.TextBox
        Me.tbxIP1 = New System.Windows.Forms.TextBox
        Me.labIPdot3 = New System.Windows.Forms.Label
        Me.labIPdot2 = New System.Windows.Forms.Label
        Me.labIPdot1 = New System.Windows.Forms.Label
        Me.labMaxLimit = New System.Windows.Forms.Label
        Me.labServerPort = New System.Windows.Forms.Label
        Me.labServerSetupError = New System.Windows.Forms.Label
        Me.labServerIP = New System.Windows.Forms.Label
        Me.labLoginPass = New System.Windows.Forms.Label
        Me.labServerName = New System.Windows.Forms.Label
        Me.labSim = New System.Windows.Forms.Label
        Me.tmrStatusLED = New System.Windows.Forms.Timer(Me.components)
        Me.panServerSetup.SuspendLayout()
        Me.SuspendLayout()
        '
        'panServerSetup
        '
        Me.panServerSetup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panServerSetup.Controls.Add(Me.picStatusLED)
        Me.panServerSetup.Controls.Add(Me.rtbInstruction)
        Me.panServerSetup.Controls.Add(Me.btnGetIP)
        Me.panServerSetup.Controls.Add(Me.btnOK)
        Me.panServerSetup.Controls.Add(Me.btnCancel)
        Me.panServerSetup.Controls.Add(Me.tbxMaxLimit)
        Me.panServerSetup.Controls.Add(Me.tbxServerPort)
        Me.panServerSetup.Controls.Add(Me.tbxLoginPass)
        Me.panServerSetup.Controls.Add(Me.tbxServerName)
        Me.panServerSetup.Controls.Add(Me.tbxIP4)
        Me.panServerSetup.Controls.Add(Me.tbxIP3)
        Me.panServerSetup.Controls.Add(Me.tbxIP2)
        Me.panServerSetup.Controls.Add(Me.tbxIP1)
        Me.panServerSetup.Controls.Add(Me.labIPdot3)
        Me.panServerSetup.Controls.Add(Me.labIPdot2)
        Me.panServerSetup.Controls.Add(Me.labIPdot1)
        Me.panServerSetup.Controls.Add(Me.labMaxLimit)
        Me.panServerSetup.Controls.Add(Me.labServerPort)
        Me.panServerSetup.Controls.Add(Me.labServerSetupError)
        Me.panServerSetup.Controls.Add(Me.labServerIP)
        Me.panServerSetup.Controls.Add(Me.labLoginPass)
        Me.panServerSetup.Controls.Add(Me.labServerName)
        Me.panServerSetup.Controls.Add(Me.labSim)
        Me.panServerSetup.Location = New System.Drawing.Point(0, 0)
        Me.panServerSetup.Name = "panServerSetup"
        Me.panServerSetup.Size = New System.Drawing.Size(320, 290)
        Me.panServerSetup.TabIndex = 11
        '
        'picStatusLED
        '
        Me.picStatusLED.Cursor = System.Windows.Forms.Cursors.Default
        Me.picStatusLED.Image = CType(resources.GetObject("picStatusLED.Image"), System.Drawing.Image)
        Me.picStatusLED.Location = New System.Drawing.Point(8, 252)
        Me.picStatusLED.Name = "picStatusLED"
        Me.picStatusLED.Size = New System.Drawing.Size(15, 6)
        Me.picStatusLED.TabIndex = 25
        Me.picStatusLED.TabStop = False
        '
        'rtbInstruction
        '
        Me.rtbInstruction.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rtbInstruction.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInstruction.DetectUrls = False
        Me.rtbInstruction.ForeColor = System.Drawing.Color.White
        Me.rtbInstruction.Location = New System.Drawing.Point(8, 37)
        Me.rtbInstruction.Name = "rtbInstruction"
        Me.rtbInstruction.ReadOnly = True
        Me.rtbInstruction.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbInstruction.Size = New System.Drawing.Size(300, 72)
        Me.rtbInstruction.TabIndex = 24
        Me.rtbInstruction.TabStop = False
        Me.rtbInstruction.Text = ""
        '
        'btnGetIP
        '
        Me.btnGetIP.BackColor = System.Drawing.SystemColors.Control
        Me.btnGetIP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGetIP.Location = New System.Drawing.Point(8, 260)
        Me.btnGetIP.Name = "btnGetIP"
        Me.btnGetIP.Size = New System.Drawing.Size(53, 20)
        Me.btnGetIP.TabIndex = 23
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(256, 260)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(197, 260)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 9
        '
        'tbxMaxLimit
        '
        Me.tbxMaxLimit.AutoSize = False
        Me.tbxMaxLimit.BackColor = System.Drawing.Color.White
        Me.tbxMaxLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxMaxLimit.ForeColor = System.Drawing.Color.Black
        Me.tbxMaxLimit.Location = New System.Drawing.Point(230, 206)
        Me.tbxMaxLimit.MaxLength = 5
        Me.tbxMaxLimit.Name = "tbxMaxLimit"
        Me.tbxMaxLimit.Size = New System.Drawing.Size(78, 21)
        Me.tbxMaxLimit.TabIndex = 7
        Me.tbxMaxLimit.Text = ""
        Me.tbxMaxLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxMaxLimit.WordWrap = False
        '
        'tbxServerPort
        '
        Me.tbxServerPort.AutoSize = False
        Me.tbxServerPort.BackColor = System.Drawing.Color.White
        Me.tbxServerPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxServerPort.ForeColor = System.Drawing.Color.Black
        Me.tbxServerPort.Location = New System.Drawing.Point(160, 206)
        Me.tbxServerPort.MaxLength = 5
        Me.tbxServerPort.Name = "tbxServerPort"
        Me.tbxServerPort.Size = New System.Drawing.Size(50, 21)
        Me.tbxServerPort.TabIndex = 6
        Me.tbxServerPort.Text = ""
        Me.tbxServerPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxServerPort.WordWrap = False
        '
        'tbxLoginPass
        '
        Me.tbxLoginPass.AutoSize = False
        Me.tbxLoginPass.BackColor = System.Drawing.Color.White
        Me.tbxLoginPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxLoginPass.ForeColor = System.Drawing.Color.Black
        Me.tbxLoginPass.Location = New System.Drawing.Point(8, 166)
        Me.tbxLoginPass.MaxLength = 100
        Me.tbxLoginPass.Name = "tbxLoginPass"
        Me.tbxLoginPass.Size = New System.Drawing.Size(300, 21)
        Me.tbxLoginPass.TabIndex = 1
        Me.tbxLoginPass.Text = ""
        Me.tbxLoginPass.WordWrap = False
        '
        'tbxServerName
        '
        Me.tbxServerName.AutoSize = False
        Me.tbxServerName.BackColor = System.Drawing.Color.White
        Me.tbxServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxServerName.ForeColor = System.Drawing.Color.Black
        Me.tbxServerName.Location = New System.Drawing.Point(8, 126)
        Me.tbxServerName.MaxLength = 100
        Me.tbxServerName.Name = "tbxServerName"
        Me.tbxServerName.Size = New System.Drawing.Size(300, 21)
        Me.tbxServerName.TabIndex = 0
        Me.tbxServerName.Text = ""
        Me.tbxServerName.WordWrap = False
        '
        'tbxIP4
        '
        Me.tbxIP4.AutoSize = False
        Me.tbxIP4.BackColor = System.Drawing.Color.White
        Me.tbxIP4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxIP4.Location = New System.Drawing.Point(110, 206)
        Me.tbxIP4.MaxLength = 3
        Me.tbxIP4.Name = "tbxIP4"
        Me.tbxIP4.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP4.TabIndex = 5
        Me.tbxIP4.Text = ""
        Me.tbxIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP4.WordWrap = False
        '
        'tbxIP3
        '
        Me.tbxIP3.AutoSize = False
        Me.tbxIP3.BackColor = System.Drawing.Color.White
        Me.tbxIP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxIP3.Location = New System.Drawing.Point(76, 206)
        Me.tbxIP3.MaxLength = 3
        Me.tbxIP3.Name = "tbxIP3"
        Me.tbxIP3.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP3.TabIndex = 4
        Me.tbxIP3.Text = ""
        Me.tbxIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP3.WordWrap = False
        '
        'tbxIP2
        '
        Me.tbxIP2.AutoSize = False
        Me.tbxIP2.BackColor = System.Drawing.Color.White
        Me.tbxIP2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxIP2.Location = New System.Drawing.Point(42, 206)
        Me.tbxIP2.MaxLength = 3
        Me.tbxIP2.Name = "tbxIP2"
        Me.tbxIP2.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP2.TabIndex = 3
        Me.tbxIP2.Text = ""
        Me.tbxIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP2.WordWrap = False
        '
        'tbxIP1
        '
        Me.tbxIP1.AutoSize = False
        Me.tbxIP1.BackColor = System.Drawing.Color.White
        Me.tbxIP1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxIP1.Location = New System.Drawing.Point(8, 206)
        Me.tbxIP1.MaxLength = 3
        Me.tbxIP1.Name = "tbxIP1"
        Me.tbxIP1.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP1.TabIndex = 2
        Me.tbxIP1.Text = ""
        Me.tbxIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP1.WordWrap = False
        '
        'labIPdot3
        '
        Me.labIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot3.Location = New System.Drawing.Point(107, 210)
        Me.labIPdot3.Name = "labIPdot3"
        Me.labIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot3.TabIndex = 21
        Me.labIPdot3.Text = "."
        Me.labIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labIPdot2
        '
        Me.labIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot2.Location = New System.Drawing.Point(73, 210)
        Me.labIPdot2.Name = "labIPdot2"
        Me.labIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot2.TabIndex = 20
        Me.labIPdot2.Text = "."
        Me.labIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labIPdot1
        '
        Me.labIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot1.Location = New System.Drawing.Point(39, 210)
        Me.labIPdot1.Name = "labIPdot1"
        Me.labIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot1.TabIndex = 19
        Me.labIPdot1.Text = "."
        Me.labIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labMaxLimit
        '
        Me.labMaxLimit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labMaxLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labMaxLimit.ForeColor = System.Drawing.Color.Black
        Me.labMaxLimit.Location = New System.Drawing.Point(225, 190)
        Me.labMaxLimit.Name = "labMaxLimit"
        Me.labMaxLimit.Size = New System.Drawing.Size(92, 16)
        Me.labMaxLimit.TabIndex = 17
        Me.labMaxLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labMaxLimit.UseMnemonic = False
        '
        'labServerPort
        '
        Me.labServerPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerPort.ForeColor = System.Drawing.Color.Black
        Me.labServerPort.Location = New System.Drawing.Point(155, 190)
        Me.labServerPort.Name = "labServerPort"
        Me.labServerPort.Size = New System.Drawing.Size(65, 16)
        Me.labServerPort.TabIndex = 16
        Me.labServerPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerPort.UseMnemonic = False
        '
        'labServerSetupError
        '
        Me.labServerSetupError.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerSetupError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerSetupError.ForeColor = System.Drawing.Color.Red
        Me.labServerSetupError.Location = New System.Drawing.Point(8, 236)
        Me.labServerSetupError.Name = "labServerSetupError"
        Me.labServerSetupError.Size = New System.Drawing.Size(300, 16)
        Me.labServerSetupError.TabIndex = 18
        Me.labServerSetupError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerSetupError.UseMnemonic = False
        '
        'labServerIP
        '
        Me.labServerIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerIP.ForeColor = System.Drawing.Color.Black
        Me.labServerIP.Location = New System.Drawing.Point(7, 190)
        Me.labServerIP.Name = "labServerIP"
        Me.labServerIP.Size = New System.Drawing.Size(100, 16)
        Me.labServerIP.TabIndex = 15
        Me.labServerIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerIP.UseMnemonic = False
        '
        'labLoginPass
        '
        Me.labLoginPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labLoginPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLoginPass.ForeColor = System.Drawing.Color.Black
        Me.labLoginPass.Location = New System.Drawing.Point(7, 150)
        Me.labLoginPass.Name = "labLoginPass"
        Me.labLoginPass.Size = New System.Drawing.Size(100, 16)
        Me.labLoginPass.TabIndex = 14
        Me.labLoginPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labLoginPass.UseMnemonic = False
        '
        'labServerName
        '
        Me.labServerName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerName.ForeColor = System.Drawing.Color.Black
        Me.labServerName.Location = New System.Drawing.Point(7, 110)
        Me.labServerName.Name = "labServerName"
        Me.labServerName.Size = New System.Drawing.Size(100, 16)
        Me.labServerName.TabIndex = 13
        Me.labServerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerName.UseMnemonic = False
        '
        'labSim
        '
        Me.labSim.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labSim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labSim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSim.ForeColor = System.Drawing.Color.Blue
        Me.labSim.Location = New System.Drawing.Point(8, 8)
        Me.labSim.Name = "labSim"
        Me.labSim.Size = New System.Drawing.Size(300, 21)
        Me.labSim.TabIndex = 10
        Me.labSim.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labSim.UseMnemonic = False
        '
        'tmrStatusLED
        '
        Me.tmrStatusLED.Interval = 25
        '
        'frmLocalServerSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(320, 290)
        Me.Controls.Add(Me.panServerSetup)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLocalServerSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panServerSetup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrStatusLED As System.Windows.Forms.Timer
    Friend WithEvents rtbInstruction As System.Windows.Forms.RichTextBox
    Friend WithEvents tbxIP3 As System.Windows.Forms.TextBox
    Friend WithEvents btnGetIP As System.Windows.Forms.Button
    Friend WithEvents tbxIP1 As System.Windows.Forms.TextBox
    Friend WithEvents tbxServerName As System.Windows.Forms.TextBox
    Friend WithEvents tbxIP4 As System.Windows.Forms.TextBox
    Friend WithEvents labSim As System.Windows.Forms.Label
    Friend WithEvents labIPdot3 As System.Windows.Forms.Label
    Friend WithEvents labServerName As System.Windows.Forms.Label
    Friend WithEvents labIPdot2 As System.Windows.Forms.Label
    Friend WithEvents labServerIP As System.Windows.Forms.Label
    Friend WithEvents labIPdot1 As System.Windows.Forms.Label
    Friend WithEvents labServerSetupError As System.Windows.Forms.Label
    Friend WithEvents panServerSetup As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents labServerPort As System.Windows.Forms.Label
    Friend WithEvents tbxServerPort As System.Windows.Forms.TextBox
    Friend WithEvents picStatusLED As System.Windows.Forms.PictureBox
    Friend WithEvents labLoginPass As System.Windows.Forms.Label
    Friend WithEvents tbxIP2 As System.Windows.Forms.TextBox
    Friend WithEvents tbxLoginPass As System.Windows.Forms.TextBox
    Friend WithEvents labMaxLimit As System.Windows.Forms.Label
    Friend WithEvents tbxMaxLimit As System.Windows.Forms.TextBox
End Class
