Partial Friend Class frmSelectServerList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelectServerList))
        Me.panServerListSetup = New System.Windows.Forms.Panel()
        Me.labSim = New System.Windows.Forms.Label()
        Me.panServerListEdit = New System.Windows.Forms.Panel()
        Me.gbxServerList = New System.Windows.Forms.GroupBox()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.lbxServerList = New System.Windows.Forms.ListBox()
        Me.gbxSelectedServer = New System.Windows.Forms.GroupBox()
        Me.tbxServerPort = New System.Windows.Forms.TextBox()
        Me.tbxIP4 = New System.Windows.Forms.TextBox()
        Me.tbxIP3 = New System.Windows.Forms.TextBox()
        Me.tbxIP2 = New System.Windows.Forms.TextBox()
        Me.tbxIP1 = New System.Windows.Forms.TextBox()
        Me.tbxLoginPass = New System.Windows.Forms.TextBox()
        Me.tbxLoginName = New System.Windows.Forms.TextBox()
        Me.tbxServerName = New System.Windows.Forms.TextBox()
        Me.labIPdot1 = New System.Windows.Forms.Label()
        Me.labIPdot2 = New System.Windows.Forms.Label()
        Me.labIPdot3 = New System.Windows.Forms.Label()
        Me.labLoginName = New System.Windows.Forms.Label()
        Me.labServerPort = New System.Windows.Forms.Label()
        Me.rtbInstruction = New System.Windows.Forms.RichTextBox()
        Me.labServerIP = New System.Windows.Forms.Label()
        Me.labLoginPass = New System.Windows.Forms.Label()
        Me.labServerName = New System.Windows.Forms.Label()
        Me.labListCount = New System.Windows.Forms.Label()
        Me.labServerCount = New System.Windows.Forms.Label()
        Me.labConnectionError = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.mniFile = New System.Windows.Forms.MenuItem()
        Me.mnuFilOpen = New System.Windows.Forms.MenuItem()
        Me.mnuFilSaveAs = New System.Windows.Forms.MenuItem()
        Me.mnuSeparator1 = New System.Windows.Forms.MenuItem()
        Me.mniFilClose = New System.Windows.Forms.MenuItem()
        Me.panServerListSetup.SuspendLayout()
        Me.panServerListEdit.SuspendLayout()
        Me.gbxServerList.SuspendLayout()
        Me.gbxSelectedServer.SuspendLayout()
        Me.SuspendLayout()
        '
        'panServerListSetup
        '
        Me.panServerListSetup.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.panServerListSetup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panServerListSetup.Controls.Add(Me.labSim)
        Me.panServerListSetup.Controls.Add(Me.panServerListEdit)
        Me.panServerListSetup.Controls.Add(Me.labListCount)
        Me.panServerListSetup.Controls.Add(Me.labServerCount)
        Me.panServerListSetup.Controls.Add(Me.labConnectionError)
        Me.panServerListSetup.Controls.Add(Me.btnCancel)
        Me.panServerListSetup.Controls.Add(Me.btnOK)
        Me.panServerListSetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panServerListSetup.Location = New System.Drawing.Point(0, 0)
        Me.panServerListSetup.Name = "panServerListSetup"
        Me.panServerListSetup.Size = New System.Drawing.Size(506, 356)
        Me.panServerListSetup.TabIndex = 20
        '
        'labSim
        '
        Me.labSim.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labSim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labSim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSim.ForeColor = System.Drawing.Color.Blue
        Me.labSim.Location = New System.Drawing.Point(8, 8)
        Me.labSim.Name = "labSim"
        Me.labSim.Size = New System.Drawing.Size(487, 21)
        Me.labSim.TabIndex = 16
        Me.labSim.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labSim.UseMnemonic = False
        '
        'panServerListEdit
        '
        Me.panServerListEdit.Controls.Add(Me.gbxServerList)
        Me.panServerListEdit.Controls.Add(Me.gbxSelectedServer)
        Me.panServerListEdit.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.panServerListEdit.Location = New System.Drawing.Point(8, 32)
        Me.panServerListEdit.Name = "panServerListEdit"
        Me.panServerListEdit.Size = New System.Drawing.Size(489, 276)
        Me.panServerListEdit.TabIndex = 21
        '
        'gbxServerList
        '
        Me.gbxServerList.Controls.Add(Me.btnCheck)
        Me.gbxServerList.Controls.Add(Me.btnNew)
        Me.gbxServerList.Controls.Add(Me.btnDelete)
        Me.gbxServerList.Controls.Add(Me.btnCopy)
        Me.gbxServerList.Controls.Add(Me.lbxServerList)
        Me.gbxServerList.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxServerList.ForeColor = System.Drawing.Color.Black
        Me.gbxServerList.Location = New System.Drawing.Point(0, 0)
        Me.gbxServerList.Name = "gbxServerList"
        Me.gbxServerList.Size = New System.Drawing.Size(241, 276)
        Me.gbxServerList.TabIndex = 22
        Me.gbxServerList.TabStop = False
        '
        'btnCheck
        '
        Me.btnCheck.BackColor = System.Drawing.SystemColors.Control
        Me.btnCheck.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCheck.Enabled = False
        Me.btnCheck.Location = New System.Drawing.Point(65, 247)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(53, 20)
        Me.btnCheck.TabIndex = 4
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNew.Location = New System.Drawing.Point(179, 247)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(53, 20)
        Me.btnNew.TabIndex = 2
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.SystemColors.Control
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(8, 247)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(53, 20)
        Me.btnDelete.TabIndex = 5
        '
        'btnCopy
        '
        Me.btnCopy.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopy.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCopy.Enabled = False
        Me.btnCopy.Location = New System.Drawing.Point(122, 247)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(53, 20)
        Me.btnCopy.TabIndex = 3
        '
        'lbxServerList
        '
        Me.lbxServerList.BackColor = System.Drawing.Color.White
        Me.lbxServerList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbxServerList.ForeColor = System.Drawing.Color.Black
        Me.lbxServerList.HorizontalScrollbar = True
        Me.lbxServerList.Location = New System.Drawing.Point(8, 15)
        Me.lbxServerList.Name = "lbxServerList"
        Me.lbxServerList.Size = New System.Drawing.Size(223, 225)
        Me.lbxServerList.TabIndex = 6
        '
        'gbxSelectedServer
        '
        Me.gbxSelectedServer.Controls.Add(Me.tbxServerPort)
        Me.gbxSelectedServer.Controls.Add(Me.tbxIP4)
        Me.gbxSelectedServer.Controls.Add(Me.tbxIP3)
        Me.gbxSelectedServer.Controls.Add(Me.tbxIP2)
        Me.gbxSelectedServer.Controls.Add(Me.tbxIP1)
        Me.gbxSelectedServer.Controls.Add(Me.tbxLoginPass)
        Me.gbxSelectedServer.Controls.Add(Me.tbxLoginName)
        Me.gbxSelectedServer.Controls.Add(Me.tbxServerName)
        Me.gbxSelectedServer.Controls.Add(Me.labIPdot1)
        Me.gbxSelectedServer.Controls.Add(Me.labIPdot2)
        Me.gbxSelectedServer.Controls.Add(Me.labIPdot3)
        Me.gbxSelectedServer.Controls.Add(Me.labLoginName)
        Me.gbxSelectedServer.Controls.Add(Me.labServerPort)
        Me.gbxSelectedServer.Controls.Add(Me.rtbInstruction)
        Me.gbxSelectedServer.Controls.Add(Me.labServerIP)
        Me.gbxSelectedServer.Controls.Add(Me.labLoginPass)
        Me.gbxSelectedServer.Controls.Add(Me.labServerName)
        Me.gbxSelectedServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxSelectedServer.ForeColor = System.Drawing.Color.Black
        Me.gbxSelectedServer.Location = New System.Drawing.Point(248, 0)
        Me.gbxSelectedServer.Name = "gbxSelectedServer"
        Me.gbxSelectedServer.Size = New System.Drawing.Size(241, 276)
        Me.gbxSelectedServer.TabIndex = 23
        Me.gbxSelectedServer.TabStop = False
        '
        'tbxServerPort
        '
        Me.tbxServerPort.AutoSize = False
        Me.tbxServerPort.BackColor = System.Drawing.Color.White
        Me.tbxServerPort.Enabled = False
        Me.tbxServerPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxServerPort.ForeColor = System.Drawing.Color.Black
        Me.tbxServerPort.Location = New System.Drawing.Point(181, 245)
        Me.tbxServerPort.MaxLength = 5
        Me.tbxServerPort.Name = "tbxServerPort"
        Me.tbxServerPort.Size = New System.Drawing.Size(50, 21)
        Me.tbxServerPort.TabIndex = 14
        Me.tbxServerPort.Text = ""
        Me.tbxServerPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxServerPort.WordWrap = False
        '
        'tbxIP4
        '
        Me.tbxIP4.AutoSize = False
        Me.tbxIP4.BackColor = System.Drawing.Color.White
        Me.tbxIP4.Enabled = False
        Me.tbxIP4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxIP4.Location = New System.Drawing.Point(110, 245)
        Me.tbxIP4.MaxLength = 3
        Me.tbxIP4.Name = "tbxIP4"
        Me.tbxIP4.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP4.TabIndex = 13
        Me.tbxIP4.Text = ""
        Me.tbxIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP4.WordWrap = False
        '
        'tbxIP3
        '
        Me.tbxIP3.AutoSize = False
        Me.tbxIP3.BackColor = System.Drawing.Color.White
        Me.tbxIP3.Enabled = False
        Me.tbxIP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxIP3.Location = New System.Drawing.Point(76, 245)
        Me.tbxIP3.MaxLength = 3
        Me.tbxIP3.Name = "tbxIP3"
        Me.tbxIP3.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP3.TabIndex = 12
        Me.tbxIP3.Text = ""
        Me.tbxIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP3.WordWrap = False
        '
        'tbxIP2
        '
        Me.tbxIP2.AutoSize = False
        Me.tbxIP2.BackColor = System.Drawing.Color.White
        Me.tbxIP2.Enabled = False
        Me.tbxIP2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxIP2.Location = New System.Drawing.Point(42, 245)
        Me.tbxIP2.MaxLength = 3
        Me.tbxIP2.Name = "tbxIP2"
        Me.tbxIP2.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP2.TabIndex = 11
        Me.tbxIP2.Text = ""
        Me.tbxIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP2.WordWrap = False
        '
        'tbxIP1
        '
        Me.tbxIP1.AutoSize = False
        Me.tbxIP1.BackColor = System.Drawing.Color.White
        Me.tbxIP1.Enabled = False
        Me.tbxIP1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxIP1.Location = New System.Drawing.Point(8, 245)
        Me.tbxIP1.MaxLength = 3
        Me.tbxIP1.Name = "tbxIP1"
        Me.tbxIP1.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP1.TabIndex = 10
        Me.tbxIP1.Text = ""
        Me.tbxIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP1.WordWrap = False
        '
        'tbxLoginPass
        '
        Me.tbxLoginPass.AutoSize = False
        Me.tbxLoginPass.BackColor = System.Drawing.Color.White
        Me.tbxLoginPass.Enabled = False
        Me.tbxLoginPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxLoginPass.ForeColor = System.Drawing.Color.Black
        Me.tbxLoginPass.Location = New System.Drawing.Point(8, 205)
        Me.tbxLoginPass.MaxLength = 100
        Me.tbxLoginPass.Name = "tbxLoginPass"
        Me.tbxLoginPass.Size = New System.Drawing.Size(223, 21)
        Me.tbxLoginPass.TabIndex = 9
        Me.tbxLoginPass.Text = ""
        Me.tbxLoginPass.WordWrap = False
        '
        'tbxLoginName
        '
        Me.tbxLoginName.AutoSize = False
        Me.tbxLoginName.BackColor = System.Drawing.Color.White
        Me.tbxLoginName.Enabled = False
        Me.tbxLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxLoginName.ForeColor = System.Drawing.Color.Black
        Me.tbxLoginName.Location = New System.Drawing.Point(8, 165)
        Me.tbxLoginName.MaxLength = 100
        Me.tbxLoginName.Name = "tbxLoginName"
        Me.tbxLoginName.Size = New System.Drawing.Size(223, 21)
        Me.tbxLoginName.TabIndex = 8
        Me.tbxLoginName.Text = ""
        Me.tbxLoginName.WordWrap = False
        '
        'tbxServerName
        '
        Me.tbxServerName.AutoSize = False
        Me.tbxServerName.BackColor = System.Drawing.Color.White
        Me.tbxServerName.Enabled = False
        Me.tbxServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxServerName.ForeColor = System.Drawing.Color.Black
        Me.tbxServerName.Location = New System.Drawing.Point(8, 125)
        Me.tbxServerName.MaxLength = 100
        Me.tbxServerName.Name = "tbxServerName"
        Me.tbxServerName.Size = New System.Drawing.Size(223, 21)
        Me.tbxServerName.TabIndex = 7
        Me.tbxServerName.Text = ""
        Me.tbxServerName.WordWrap = False
        '
        'labIPdot1
        '
        Me.labIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot1.Location = New System.Drawing.Point(39, 249)
        Me.labIPdot1.Name = "labIPdot1"
        Me.labIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot1.TabIndex = 16
        Me.labIPdot1.Text = "."
        Me.labIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labIPdot2
        '
        Me.labIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot2.Location = New System.Drawing.Point(73, 249)
        Me.labIPdot2.Name = "labIPdot2"
        Me.labIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot2.TabIndex = 16
        Me.labIPdot2.Text = "."
        Me.labIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labIPdot3
        '
        Me.labIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot3.Location = New System.Drawing.Point(107, 249)
        Me.labIPdot3.Name = "labIPdot3"
        Me.labIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot3.TabIndex = 16
        Me.labIPdot3.Text = "."
        Me.labIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labLoginName
        '
        Me.labLoginName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLoginName.ForeColor = System.Drawing.Color.Black
        Me.labLoginName.Location = New System.Drawing.Point(7, 149)
        Me.labLoginName.Name = "labLoginName"
        Me.labLoginName.Size = New System.Drawing.Size(225, 16)
        Me.labLoginName.TabIndex = 21
        Me.labLoginName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labLoginName.UseMnemonic = False
        '
        'labServerPort
        '
        Me.labServerPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerPort.ForeColor = System.Drawing.Color.Black
        Me.labServerPort.Location = New System.Drawing.Point(170, 229)
        Me.labServerPort.Name = "labServerPort"
        Me.labServerPort.Size = New System.Drawing.Size(65, 16)
        Me.labServerPort.TabIndex = 24
        Me.labServerPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.labServerPort.UseMnemonic = False
        '
        'rtbInstruction
        '
        Me.rtbInstruction.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rtbInstruction.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInstruction.DetectUrls = False
        Me.rtbInstruction.ForeColor = System.Drawing.Color.White
        Me.rtbInstruction.Location = New System.Drawing.Point(8, 15)
        Me.rtbInstruction.Name = "rtbInstruction"
        Me.rtbInstruction.ReadOnly = True
        Me.rtbInstruction.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbInstruction.Size = New System.Drawing.Size(223, 91)
        Me.rtbInstruction.TabIndex = 15
        Me.rtbInstruction.TabStop = False
        Me.rtbInstruction.Text = ""
        '
        'labServerIP
        '
        Me.labServerIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerIP.ForeColor = System.Drawing.Color.Black
        Me.labServerIP.Location = New System.Drawing.Point(7, 229)
        Me.labServerIP.Name = "labServerIP"
        Me.labServerIP.Size = New System.Drawing.Size(130, 16)
        Me.labServerIP.TabIndex = 23
        Me.labServerIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerIP.UseMnemonic = False
        '
        'labLoginPass
        '
        Me.labLoginPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labLoginPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLoginPass.ForeColor = System.Drawing.Color.Black
        Me.labLoginPass.Location = New System.Drawing.Point(7, 189)
        Me.labLoginPass.Name = "labLoginPass"
        Me.labLoginPass.Size = New System.Drawing.Size(225, 16)
        Me.labLoginPass.TabIndex = 22
        Me.labLoginPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labLoginPass.UseMnemonic = False
        '
        'labServerName
        '
        Me.labServerName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerName.ForeColor = System.Drawing.Color.Black
        Me.labServerName.Location = New System.Drawing.Point(7, 109)
        Me.labServerName.Name = "labServerName"
        Me.labServerName.Size = New System.Drawing.Size(225, 16)
        Me.labServerName.TabIndex = 20
        Me.labServerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerName.UseMnemonic = False
        '
        'labListCount
        '
        Me.labListCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labListCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labListCount.ForeColor = System.Drawing.Color.Green
        Me.labListCount.Location = New System.Drawing.Point(68, 328)
        Me.labListCount.Name = "labListCount"
        Me.labListCount.Size = New System.Drawing.Size(35, 16)
        Me.labListCount.TabIndex = 19
        Me.labListCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labListCount.UseMnemonic = False
        '
        'labServerCount
        '
        Me.labServerCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labServerCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerCount.ForeColor = System.Drawing.Color.Blue
        Me.labServerCount.Location = New System.Drawing.Point(7, 328)
        Me.labServerCount.Name = "labServerCount"
        Me.labServerCount.Size = New System.Drawing.Size(59, 16)
        Me.labServerCount.TabIndex = 18
        Me.labServerCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labServerCount.UseMnemonic = False
        '
        'labConnectionError
        '
        Me.labConnectionError.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labConnectionError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labConnectionError.ForeColor = System.Drawing.Color.Red
        Me.labConnectionError.Location = New System.Drawing.Point(6, 308)
        Me.labConnectionError.Name = "labConnectionError"
        Me.labConnectionError.Size = New System.Drawing.Size(491, 16)
        Me.labConnectionError.TabIndex = 17
        Me.labConnectionError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labConnectionError.UseMnemonic = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(197, 326)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Location = New System.Drawing.Point(255, 326)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 0
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniFile})
        '
        'mniFile
        '
        Me.mniFile.Index = 0
        Me.mniFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFilOpen, Me.mnuFilSaveAs, Me.mnuSeparator1, Me.mniFilClose})
        Me.mniFile.Text = "&File"
        '
        'mnuFilOpen
        '
        Me.mnuFilOpen.Index = 0
        Me.mnuFilOpen.Text = "&Open..."
        '
        'mnuFilSaveAs
        '
        Me.mnuFilSaveAs.Index = 1
        Me.mnuFilSaveAs.Text = "&Save As..."
        '
        'mnuSeparator1
        '
        Me.mnuSeparator1.Index = 2
        Me.mnuSeparator1.Text = "-"
        '
        'mniFilClose
        '
        Me.mniFilClose.Index = 3
        Me.mniFilClose.Text = "&Close"
        '
        'frmSelectServerList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(506, 356)
        Me.Controls.Add(Me.panServerListSetup)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(514, 388)
        Me.Name = "frmSelectServerList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panServerListSetup.ResumeLayout(False)
        Me.panServerListEdit.ResumeLayout(False)
        Me.gbxServerList.ResumeLayout(False)
        Me.gbxSelectedServer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
