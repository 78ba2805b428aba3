Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Net.Dns
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.View

#Region " frmAccessList "
Partial Friend Class frmAccessList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAccessList))
        Me.panAccessList = New System.Windows.Forms.Panel
        Me.cbxEnableRefuse = New System.Windows.Forms.CheckBox
        Me.cbxEnableAccept = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.gbxAcceptList = New System.Windows.Forms.GroupBox
        Me.btnAcceptSelectAll = New System.Windows.Forms.Button
        Me.btnCopyToLock = New System.Windows.Forms.Button
        Me.btnMoveToLock = New System.Windows.Forms.Button
        Me.labAcceptList = New System.Windows.Forms.Label
        Me.panAccept = New System.Windows.Forms.Panel
        Me.radAcceptHost = New System.Windows.Forms.RadioButton
        Me.labAcceptOption = New System.Windows.Forms.Label
        Me.radAcceptIPAndHost = New System.Windows.Forms.RadioButton
        Me.radAcceptIPOrHost = New System.Windows.Forms.RadioButton
        Me.radAcceptIP = New System.Windows.Forms.RadioButton
        Me.btnAcceptClear = New System.Windows.Forms.Button
        Me.tbxAcceptHost = New System.Windows.Forms.TextBox
        Me.labAcceptHost = New System.Windows.Forms.Label
        Me.labAcceptToIPdot3 = New System.Windows.Forms.Label
        Me.labAcceptToIPdot2 = New System.Windows.Forms.Label
        Me.labAcceptToIPdot1 = New System.Windows.Forms.Label
        Me.tbxAcceptToIP4 = New System.Windows.Forms.TextBox
        Me.tbxAcceptToIP3 = New System.Windows.Forms.TextBox
        Me.tbxAcceptToIP2 = New System.Windows.Forms.TextBox
        Me.tbxAcceptToIP1 = New System.Windows.Forms.TextBox
        Me.labAcceptToIP = New System.Windows.Forms.Label
        Me.labAcceptFrIPdot3 = New System.Windows.Forms.Label
        Me.labAcceptFrIPdot2 = New System.Windows.Forms.Label
        Me.labAcceptFrIPdot1 = New System.Windows.Forms.Label
        Me.tbxAcceptFrIP4 = New System.Windows.Forms.TextBox
        Me.tbxAcceptFrIP3 = New System.Windows.Forms.TextBox
        Me.tbxAcceptFrIP2 = New System.Windows.Forms.TextBox
        Me.tbxAcceptFrIP1 = New System.Windows.Forms.TextBox
        Me.labAcceptFrIP = New System.Windows.Forms.Label
        Me.btnAcceptDel = New System.Windows.Forms.Button
        Me.btnAcceptNew = New System.Windows.Forms.Button
        Me.lvwAcceptList = New System.Windows.Forms.ListView
        Me.gbxRefuseList = New System.Windows.Forms.GroupBox
        Me.btnRefuseSelectAll = New System.Windows.Forms.Button
        Me.btnCopyToAccept = New System.Windows.Forms.Button
        Me.btnMoveToAccept = New System.Windows.Forms.Button
        Me.labRefuseList = New System.Windows.Forms.Label
        Me.panRefuse = New System.Windows.Forms.Panel
        Me.radRefuseHost = New System.Windows.Forms.RadioButton
        Me.labRefuseOption = New System.Windows.Forms.Label
        Me.radRefuseIPAndHost = New System.Windows.Forms.RadioButton
        Me.radRefuseIPOrHost = New System.Windows.Forms.RadioButton
        Me.radRefuseIP = New System.Windows.Forms.RadioButton
        Me.btnRefuseClear = New System.Windows.Forms.Button
        Me.tbxRefuseHost = New System.Windows.Forms.TextBox
        Me.labRefuseHost = New System.Windows.Forms.Label
        Me.tbxRefuseToIP4 = New System.Windows.Forms.TextBox
        Me.tbxRefuseToIP3 = New System.Windows.Forms.TextBox
        Me.tbxRefuseToIP2 = New System.Windows.Forms.TextBox
        Me.tbxRefuseToIP1 = New System.Windows.Forms.TextBox
        Me.labRefuseToIPdot3 = New System.Windows.Forms.Label
        Me.labRefuseToIPdot2 = New System.Windows.Forms.Label
        Me.labRefuseToIPdot1 = New System.Windows.Forms.Label
        Me.labRefuseToIP = New System.Windows.Forms.Label
        Me.labRefuseFrIPdot3 = New System.Windows.Forms.Label
        Me.labRefuseFrIPdot2 = New System.Windows.Forms.Label
        Me.labRefuseFrIPdot1 = New System.Windows.Forms.Label
        Me.tbxRefuseFrIP4 = New System.Windows.Forms.TextBox
        Me.tbxRefuseFrIP3 = New System.Windows.Forms.TextBox
        Me.tbxRefuseFrIP2 = New System.Windows.Forms.TextBox
        Me.tbxRefuseFrIP1 = New System.Windows.Forms.TextBox
        Me.labRefuseFrIP = New System.Windows.Forms.Label
        Me.btnRefuseDel = New System.Windows.Forms.Button
        Me.btnRefuseNew = New System.Windows.Forms.Button
        Me.lvwRefuseList = New System.Windows.Forms.ListView
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mniFile = New System.Windows.Forms.MenuItem
        Me.mnuFilOpen = New System.Windows.Forms.MenuItem
        Me.mnuFilSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuSeparator1 = New System.Windows.Forms.MenuItem
        Me.mniFilClose = New System.Windows.Forms.MenuItem
        Me.panAccessList.SuspendLayout()
        Me.gbxAcceptList.SuspendLayout()
        Me.panAccept.SuspendLayout()
        Me.gbxRefuseList.SuspendLayout()
        Me.panRefuse.SuspendLayout()
        Me.SuspendLayout()
        '
        'panAccessList
        '
        Me.panAccessList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panAccessList.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panAccessList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAccessList.Controls.Add(Me.cbxEnableRefuse)
        Me.panAccessList.Controls.Add(Me.cbxEnableAccept)
        Me.panAccessList.Controls.Add(Me.btnCancel)
        Me.panAccessList.Controls.Add(Me.btnOK)
        Me.panAccessList.Controls.Add(Me.gbxAcceptList)
        Me.panAccessList.Controls.Add(Me.gbxRefuseList)
        Me.panAccessList.Cursor = System.Windows.Forms.Cursors.Default
        Me.panAccessList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panAccessList.Location = New System.Drawing.Point(0, 0)
        Me.panAccessList.Name = "panAccessList"
        Me.panAccessList.Size = New System.Drawing.Size(699, 447)
        Me.panAccessList.TabIndex = 44
        '
        'cbxEnableRefuse
        '
        Me.cbxEnableRefuse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxEnableRefuse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cbxEnableRefuse.Location = New System.Drawing.Point(352, 420)
        Me.cbxEnableRefuse.Name = "cbxEnableRefuse"
        Me.cbxEnableRefuse.Size = New System.Drawing.Size(160, 16)
        Me.cbxEnableRefuse.TabIndex = 43
        '
        'cbxEnableAccept
        '
        Me.cbxEnableAccept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxEnableAccept.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cbxEnableAccept.Location = New System.Drawing.Point(8, 420)
        Me.cbxEnableAccept.Name = "cbxEnableAccept"
        Me.cbxEnableAccept.Size = New System.Drawing.Size(160, 16)
        Me.cbxEnableAccept.TabIndex = 22
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(579, 418)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Location = New System.Drawing.Point(636, 418)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 0
        '
        'gbxAcceptList
        '
        Me.gbxAcceptList.Controls.Add(Me.btnAcceptSelectAll)
        Me.gbxAcceptList.Controls.Add(Me.btnCopyToLock)
        Me.gbxAcceptList.Controls.Add(Me.btnMoveToLock)
        Me.gbxAcceptList.Controls.Add(Me.labAcceptList)
        Me.gbxAcceptList.Controls.Add(Me.panAccept)
        Me.gbxAcceptList.Controls.Add(Me.btnAcceptDel)
        Me.gbxAcceptList.Controls.Add(Me.btnAcceptNew)
        Me.gbxAcceptList.Controls.Add(Me.lvwAcceptList)
        Me.gbxAcceptList.ForeColor = System.Drawing.Color.Black
        Me.gbxAcceptList.Location = New System.Drawing.Point(8, 2)
        Me.gbxAcceptList.Name = "gbxAcceptList"
        Me.gbxAcceptList.Size = New System.Drawing.Size(338, 410)
        Me.gbxAcceptList.TabIndex = 44
        Me.gbxAcceptList.TabStop = False
        '
        'btnAcceptSelectAll
        '
        Me.btnAcceptSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnAcceptSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAcceptSelectAll.Enabled = False
        Me.btnAcceptSelectAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAcceptSelectAll.Location = New System.Drawing.Point(137, 197)
        Me.btnAcceptSelectAll.Name = "btnAcceptSelectAll"
        Me.btnAcceptSelectAll.Size = New System.Drawing.Size(59, 20)
        Me.btnAcceptSelectAll.TabIndex = 18
        '
        'btnCopyToLock
        '
        Me.btnCopyToLock.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopyToLock.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCopyToLock.Location = New System.Drawing.Point(218, 197)
        Me.btnCopyToLock.Name = "btnCopyToLock"
        Me.btnCopyToLock.Size = New System.Drawing.Size(53, 20)
        Me.btnCopyToLock.TabIndex = 19
        '
        'btnMoveToLock
        '
        Me.btnMoveToLock.BackColor = System.Drawing.SystemColors.Control
        Me.btnMoveToLock.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMoveToLock.Location = New System.Drawing.Point(275, 197)
        Me.btnMoveToLock.Name = "btnMoveToLock"
        Me.btnMoveToLock.Size = New System.Drawing.Size(53, 20)
        Me.btnMoveToLock.TabIndex = 20
        '
        'labAcceptList
        '
        Me.labAcceptList.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labAcceptList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labAcceptList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labAcceptList.Location = New System.Drawing.Point(8, 14)
        Me.labAcceptList.Name = "labAcceptList"
        Me.labAcceptList.Size = New System.Drawing.Size(320, 19)
        Me.labAcceptList.TabIndex = 44
        Me.labAcceptList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panAccept
        '
        Me.panAccept.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAccept.Controls.Add(Me.radAcceptHost)
        Me.panAccept.Controls.Add(Me.labAcceptOption)
        Me.panAccept.Controls.Add(Me.radAcceptIPAndHost)
        Me.panAccept.Controls.Add(Me.radAcceptIPOrHost)
        Me.panAccept.Controls.Add(Me.radAcceptIP)
        Me.panAccept.Controls.Add(Me.btnAcceptClear)
        Me.panAccept.Controls.Add(Me.tbxAcceptHost)
        Me.panAccept.Controls.Add(Me.labAcceptHost)
        Me.panAccept.Controls.Add(Me.labAcceptToIPdot3)
        Me.panAccept.Controls.Add(Me.labAcceptToIPdot2)
        Me.panAccept.Controls.Add(Me.labAcceptToIPdot1)
        Me.panAccept.Controls.Add(Me.tbxAcceptToIP4)
        Me.panAccept.Controls.Add(Me.tbxAcceptToIP3)
        Me.panAccept.Controls.Add(Me.tbxAcceptToIP2)
        Me.panAccept.Controls.Add(Me.tbxAcceptToIP1)
        Me.panAccept.Controls.Add(Me.labAcceptToIP)
        Me.panAccept.Controls.Add(Me.labAcceptFrIPdot3)
        Me.panAccept.Controls.Add(Me.labAcceptFrIPdot2)
        Me.panAccept.Controls.Add(Me.labAcceptFrIPdot1)
        Me.panAccept.Controls.Add(Me.tbxAcceptFrIP4)
        Me.panAccept.Controls.Add(Me.tbxAcceptFrIP3)
        Me.panAccept.Controls.Add(Me.tbxAcceptFrIP2)
        Me.panAccept.Controls.Add(Me.tbxAcceptFrIP1)
        Me.panAccept.Controls.Add(Me.labAcceptFrIP)
        Me.panAccept.Cursor = System.Windows.Forms.Cursors.Default
        Me.panAccept.Location = New System.Drawing.Point(8, 36)
        Me.panAccept.Name = "panAccept"
        Me.panAccept.Size = New System.Drawing.Size(320, 155)
        Me.panAccept.TabIndex = 44
        '
        'radAcceptHost
        '
        Me.radAcceptHost.Enabled = False
        Me.radAcceptHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radAcceptHost.Location = New System.Drawing.Point(90, 96)
        Me.radAcceptHost.Name = "radAcceptHost"
        Me.radAcceptHost.Size = New System.Drawing.Size(140, 16)
        Me.radAcceptHost.TabIndex = 12
        '
        'labAcceptOption
        '
        Me.labAcceptOption.ForeColor = System.Drawing.Color.Black
        Me.labAcceptOption.Location = New System.Drawing.Point(5, 80)
        Me.labAcceptOption.Name = "labAcceptOption"
        Me.labAcceptOption.Size = New System.Drawing.Size(150, 16)
        Me.labAcceptOption.TabIndex = 44
        '
        'radAcceptIPAndHost
        '
        Me.radAcceptIPAndHost.Enabled = False
        Me.radAcceptIPAndHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radAcceptIPAndHost.Location = New System.Drawing.Point(5, 128)
        Me.radAcceptIPAndHost.Name = "radAcceptIPAndHost"
        Me.radAcceptIPAndHost.Size = New System.Drawing.Size(180, 16)
        Me.radAcceptIPAndHost.TabIndex = 14
        '
        'radAcceptIPOrHost
        '
        Me.radAcceptIPOrHost.Enabled = False
        Me.radAcceptIPOrHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radAcceptIPOrHost.Location = New System.Drawing.Point(5, 112)
        Me.radAcceptIPOrHost.Name = "radAcceptIPOrHost"
        Me.radAcceptIPOrHost.Size = New System.Drawing.Size(180, 16)
        Me.radAcceptIPOrHost.TabIndex = 13
        '
        'radAcceptIP
        '
        Me.radAcceptIP.Checked = True
        Me.radAcceptIP.Enabled = False
        Me.radAcceptIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radAcceptIP.Location = New System.Drawing.Point(5, 96)
        Me.radAcceptIP.Name = "radAcceptIP"
        Me.radAcceptIP.Size = New System.Drawing.Size(82, 16)
        Me.radAcceptIP.TabIndex = 11
        Me.radAcceptIP.TabStop = True
        '
        'btnAcceptClear
        '
        Me.btnAcceptClear.BackColor = System.Drawing.SystemColors.Control
        Me.btnAcceptClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAcceptClear.Enabled = False
        Me.btnAcceptClear.Location = New System.Drawing.Point(257, 85)
        Me.btnAcceptClear.Name = "btnAcceptClear"
        Me.btnAcceptClear.Size = New System.Drawing.Size(53, 20)
        Me.btnAcceptClear.TabIndex = 15
        '
        'tbxAcceptHost
        '
        Me.tbxAcceptHost.BackColor = System.Drawing.Color.White
        Me.tbxAcceptHost.Enabled = False
        Me.tbxAcceptHost.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptHost.Location = New System.Drawing.Point(6, 56)
        Me.tbxAcceptHost.MaxLength = 100
        Me.tbxAcceptHost.Name = "tbxAcceptHost"
        Me.tbxAcceptHost.Size = New System.Drawing.Size(303, 20)
        Me.tbxAcceptHost.TabIndex = 10
        Me.tbxAcceptHost.Text = ""
        Me.tbxAcceptHost.WordWrap = False
        '
        'labAcceptHost
        '
        Me.labAcceptHost.ForeColor = System.Drawing.Color.Black
        Me.labAcceptHost.Location = New System.Drawing.Point(5, 40)
        Me.labAcceptHost.Name = "labAcceptHost"
        Me.labAcceptHost.Size = New System.Drawing.Size(100, 16)
        Me.labAcceptHost.TabIndex = 44
        '
        'labAcceptToIPdot3
        '
        Me.labAcceptToIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labAcceptToIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptToIPdot3.Location = New System.Drawing.Point(276, 21)
        Me.labAcceptToIPdot3.Name = "labAcceptToIPdot3"
        Me.labAcceptToIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labAcceptToIPdot3.TabIndex = 44
        Me.labAcceptToIPdot3.Text = "."
        Me.labAcceptToIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labAcceptToIPdot2
        '
        Me.labAcceptToIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labAcceptToIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptToIPdot2.Location = New System.Drawing.Point(242, 21)
        Me.labAcceptToIPdot2.Name = "labAcceptToIPdot2"
        Me.labAcceptToIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labAcceptToIPdot2.TabIndex = 44
        Me.labAcceptToIPdot2.Text = "."
        Me.labAcceptToIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labAcceptToIPdot1
        '
        Me.labAcceptToIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labAcceptToIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptToIPdot1.Location = New System.Drawing.Point(208, 21)
        Me.labAcceptToIPdot1.Name = "labAcceptToIPdot1"
        Me.labAcceptToIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labAcceptToIPdot1.TabIndex = 44
        Me.labAcceptToIPdot1.Text = "."
        Me.labAcceptToIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbxAcceptToIP4
        '
        Me.tbxAcceptToIP4.BackColor = System.Drawing.Color.White
        Me.tbxAcceptToIP4.Enabled = False
        Me.tbxAcceptToIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptToIP4.Location = New System.Drawing.Point(279, 17)
        Me.tbxAcceptToIP4.MaxLength = 3
        Me.tbxAcceptToIP4.Name = "tbxAcceptToIP4"
        Me.tbxAcceptToIP4.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptToIP4.TabIndex = 9
        Me.tbxAcceptToIP4.Text = ""
        Me.tbxAcceptToIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptToIP4.WordWrap = False
        '
        'tbxAcceptToIP3
        '
        Me.tbxAcceptToIP3.BackColor = System.Drawing.Color.White
        Me.tbxAcceptToIP3.Enabled = False
        Me.tbxAcceptToIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptToIP3.Location = New System.Drawing.Point(245, 17)
        Me.tbxAcceptToIP3.MaxLength = 3
        Me.tbxAcceptToIP3.Name = "tbxAcceptToIP3"
        Me.tbxAcceptToIP3.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptToIP3.TabIndex = 8
        Me.tbxAcceptToIP3.Text = ""
        Me.tbxAcceptToIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptToIP3.WordWrap = False
        '
        'tbxAcceptToIP2
        '
        Me.tbxAcceptToIP2.BackColor = System.Drawing.Color.White
        Me.tbxAcceptToIP2.Enabled = False
        Me.tbxAcceptToIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptToIP2.Location = New System.Drawing.Point(211, 17)
        Me.tbxAcceptToIP2.MaxLength = 3
        Me.tbxAcceptToIP2.Name = "tbxAcceptToIP2"
        Me.tbxAcceptToIP2.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptToIP2.TabIndex = 7
        Me.tbxAcceptToIP2.Text = ""
        Me.tbxAcceptToIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptToIP2.WordWrap = False
        '
        'tbxAcceptToIP1
        '
        Me.tbxAcceptToIP1.BackColor = System.Drawing.Color.White
        Me.tbxAcceptToIP1.Enabled = False
        Me.tbxAcceptToIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptToIP1.Location = New System.Drawing.Point(177, 17)
        Me.tbxAcceptToIP1.MaxLength = 3
        Me.tbxAcceptToIP1.Name = "tbxAcceptToIP1"
        Me.tbxAcceptToIP1.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptToIP1.TabIndex = 6
        Me.tbxAcceptToIP1.Text = ""
        Me.tbxAcceptToIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptToIP1.WordWrap = False
        '
        'labAcceptToIP
        '
        Me.labAcceptToIP.ForeColor = System.Drawing.Color.Black
        Me.labAcceptToIP.Location = New System.Drawing.Point(176, 1)
        Me.labAcceptToIP.Name = "labAcceptToIP"
        Me.labAcceptToIP.Size = New System.Drawing.Size(100, 16)
        Me.labAcceptToIP.TabIndex = 44
        '
        'labAcceptFrIPdot3
        '
        Me.labAcceptFrIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labAcceptFrIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptFrIPdot3.Location = New System.Drawing.Point(105, 21)
        Me.labAcceptFrIPdot3.Name = "labAcceptFrIPdot3"
        Me.labAcceptFrIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labAcceptFrIPdot3.TabIndex = 44
        Me.labAcceptFrIPdot3.Text = "."
        Me.labAcceptFrIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labAcceptFrIPdot2
        '
        Me.labAcceptFrIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labAcceptFrIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptFrIPdot2.Location = New System.Drawing.Point(71, 21)
        Me.labAcceptFrIPdot2.Name = "labAcceptFrIPdot2"
        Me.labAcceptFrIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labAcceptFrIPdot2.TabIndex = 44
        Me.labAcceptFrIPdot2.Text = "."
        Me.labAcceptFrIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labAcceptFrIPdot1
        '
        Me.labAcceptFrIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labAcceptFrIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAcceptFrIPdot1.Location = New System.Drawing.Point(37, 21)
        Me.labAcceptFrIPdot1.Name = "labAcceptFrIPdot1"
        Me.labAcceptFrIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labAcceptFrIPdot1.TabIndex = 44
        Me.labAcceptFrIPdot1.Text = "."
        Me.labAcceptFrIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbxAcceptFrIP4
        '
        Me.tbxAcceptFrIP4.BackColor = System.Drawing.Color.White
        Me.tbxAcceptFrIP4.Enabled = False
        Me.tbxAcceptFrIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptFrIP4.Location = New System.Drawing.Point(108, 17)
        Me.tbxAcceptFrIP4.MaxLength = 3
        Me.tbxAcceptFrIP4.Name = "tbxAcceptFrIP4"
        Me.tbxAcceptFrIP4.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptFrIP4.TabIndex = 5
        Me.tbxAcceptFrIP4.Text = ""
        Me.tbxAcceptFrIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptFrIP4.WordWrap = False
        '
        'tbxAcceptFrIP3
        '
        Me.tbxAcceptFrIP3.BackColor = System.Drawing.Color.White
        Me.tbxAcceptFrIP3.Enabled = False
        Me.tbxAcceptFrIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptFrIP3.Location = New System.Drawing.Point(74, 17)
        Me.tbxAcceptFrIP3.MaxLength = 3
        Me.tbxAcceptFrIP3.Name = "tbxAcceptFrIP3"
        Me.tbxAcceptFrIP3.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptFrIP3.TabIndex = 4
        Me.tbxAcceptFrIP3.Text = ""
        Me.tbxAcceptFrIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptFrIP3.WordWrap = False
        '
        'tbxAcceptFrIP2
        '
        Me.tbxAcceptFrIP2.BackColor = System.Drawing.Color.White
        Me.tbxAcceptFrIP2.Enabled = False
        Me.tbxAcceptFrIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptFrIP2.Location = New System.Drawing.Point(40, 17)
        Me.tbxAcceptFrIP2.MaxLength = 3
        Me.tbxAcceptFrIP2.Name = "tbxAcceptFrIP2"
        Me.tbxAcceptFrIP2.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptFrIP2.TabIndex = 3
        Me.tbxAcceptFrIP2.Text = ""
        Me.tbxAcceptFrIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptFrIP2.WordWrap = False
        '
        'tbxAcceptFrIP1
        '
        Me.tbxAcceptFrIP1.BackColor = System.Drawing.Color.White
        Me.tbxAcceptFrIP1.Enabled = False
        Me.tbxAcceptFrIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxAcceptFrIP1.Location = New System.Drawing.Point(6, 17)
        Me.tbxAcceptFrIP1.MaxLength = 3
        Me.tbxAcceptFrIP1.Name = "tbxAcceptFrIP1"
        Me.tbxAcceptFrIP1.Size = New System.Drawing.Size(30, 20)
        Me.tbxAcceptFrIP1.TabIndex = 2
        Me.tbxAcceptFrIP1.Text = ""
        Me.tbxAcceptFrIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxAcceptFrIP1.WordWrap = False
        '
        'labAcceptFrIP
        '
        Me.labAcceptFrIP.ForeColor = System.Drawing.Color.Black
        Me.labAcceptFrIP.Location = New System.Drawing.Point(5, 1)
        Me.labAcceptFrIP.Name = "labAcceptFrIP"
        Me.labAcceptFrIP.Size = New System.Drawing.Size(100, 16)
        Me.labAcceptFrIP.TabIndex = 44
        '
        'btnAcceptDel
        '
        Me.btnAcceptDel.BackColor = System.Drawing.SystemColors.Control
        Me.btnAcceptDel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAcceptDel.Location = New System.Drawing.Point(66, 197)
        Me.btnAcceptDel.Name = "btnAcceptDel"
        Me.btnAcceptDel.Size = New System.Drawing.Size(53, 20)
        Me.btnAcceptDel.TabIndex = 17
        '
        'btnAcceptNew
        '
        Me.btnAcceptNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnAcceptNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAcceptNew.Location = New System.Drawing.Point(9, 197)
        Me.btnAcceptNew.Name = "btnAcceptNew"
        Me.btnAcceptNew.Size = New System.Drawing.Size(53, 20)
        Me.btnAcceptNew.TabIndex = 16
        '
        'lvwAcceptList
        '
        Me.lvwAcceptList.AllowColumnReorder = True
        Me.lvwAcceptList.AutoArrange = False
        Me.lvwAcceptList.BackColor = System.Drawing.Color.White
        Me.lvwAcceptList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwAcceptList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwAcceptList.ForeColor = System.Drawing.Color.Black
        Me.lvwAcceptList.FullRowSelect = True
        Me.lvwAcceptList.HideSelection = False
        Me.lvwAcceptList.LabelWrap = False
        Me.lvwAcceptList.Location = New System.Drawing.Point(8, 222)
        Me.lvwAcceptList.Name = "lvwAcceptList"
        Me.lvwAcceptList.Size = New System.Drawing.Size(321, 179)
        Me.lvwAcceptList.TabIndex = 21
        Me.lvwAcceptList.View = System.Windows.Forms.View.Details
        '
        'gbxRefuseList
        '
        Me.gbxRefuseList.Controls.Add(Me.btnRefuseSelectAll)
        Me.gbxRefuseList.Controls.Add(Me.btnCopyToAccept)
        Me.gbxRefuseList.Controls.Add(Me.btnMoveToAccept)
        Me.gbxRefuseList.Controls.Add(Me.labRefuseList)
        Me.gbxRefuseList.Controls.Add(Me.panRefuse)
        Me.gbxRefuseList.Controls.Add(Me.btnRefuseDel)
        Me.gbxRefuseList.Controls.Add(Me.btnRefuseNew)
        Me.gbxRefuseList.Controls.Add(Me.lvwRefuseList)
        Me.gbxRefuseList.ForeColor = System.Drawing.Color.Black
        Me.gbxRefuseList.Location = New System.Drawing.Point(352, 2)
        Me.gbxRefuseList.Name = "gbxRefuseList"
        Me.gbxRefuseList.Size = New System.Drawing.Size(338, 410)
        Me.gbxRefuseList.TabIndex = 44
        Me.gbxRefuseList.TabStop = False
        '
        'btnRefuseSelectAll
        '
        Me.btnRefuseSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefuseSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefuseSelectAll.Enabled = False
        Me.btnRefuseSelectAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefuseSelectAll.Location = New System.Drawing.Point(137, 197)
        Me.btnRefuseSelectAll.Name = "btnRefuseSelectAll"
        Me.btnRefuseSelectAll.Size = New System.Drawing.Size(59, 20)
        Me.btnRefuseSelectAll.TabIndex = 39
        '
        'btnCopyToAccept
        '
        Me.btnCopyToAccept.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopyToAccept.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCopyToAccept.Location = New System.Drawing.Point(218, 197)
        Me.btnCopyToAccept.Name = "btnCopyToAccept"
        Me.btnCopyToAccept.Size = New System.Drawing.Size(53, 20)
        Me.btnCopyToAccept.TabIndex = 40
        '
        'btnMoveToAccept
        '
        Me.btnMoveToAccept.BackColor = System.Drawing.SystemColors.Control
        Me.btnMoveToAccept.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMoveToAccept.Location = New System.Drawing.Point(275, 197)
        Me.btnMoveToAccept.Name = "btnMoveToAccept"
        Me.btnMoveToAccept.Size = New System.Drawing.Size(53, 20)
        Me.btnMoveToAccept.TabIndex = 41
        '
        'labRefuseList
        '
        Me.labRefuseList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labRefuseList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labRefuseList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.labRefuseList.Location = New System.Drawing.Point(8, 14)
        Me.labRefuseList.Name = "labRefuseList"
        Me.labRefuseList.Size = New System.Drawing.Size(320, 19)
        Me.labRefuseList.TabIndex = 44
        Me.labRefuseList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panRefuse
        '
        Me.panRefuse.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRefuse.Controls.Add(Me.radRefuseHost)
        Me.panRefuse.Controls.Add(Me.labRefuseOption)
        Me.panRefuse.Controls.Add(Me.radRefuseIPAndHost)
        Me.panRefuse.Controls.Add(Me.radRefuseIPOrHost)
        Me.panRefuse.Controls.Add(Me.radRefuseIP)
        Me.panRefuse.Controls.Add(Me.btnRefuseClear)
        Me.panRefuse.Controls.Add(Me.tbxRefuseHost)
        Me.panRefuse.Controls.Add(Me.labRefuseHost)
        Me.panRefuse.Controls.Add(Me.tbxRefuseToIP4)
        Me.panRefuse.Controls.Add(Me.tbxRefuseToIP3)
        Me.panRefuse.Controls.Add(Me.tbxRefuseToIP2)
        Me.panRefuse.Controls.Add(Me.tbxRefuseToIP1)
        Me.panRefuse.Controls.Add(Me.labRefuseToIPdot3)
        Me.panRefuse.Controls.Add(Me.labRefuseToIPdot2)
        Me.panRefuse.Controls.Add(Me.labRefuseToIPdot1)
        Me.panRefuse.Controls.Add(Me.labRefuseToIP)
        Me.panRefuse.Controls.Add(Me.labRefuseFrIPdot3)
        Me.panRefuse.Controls.Add(Me.labRefuseFrIPdot2)
        Me.panRefuse.Controls.Add(Me.labRefuseFrIPdot1)
        Me.panRefuse.Controls.Add(Me.tbxRefuseFrIP4)
        Me.panRefuse.Controls.Add(Me.tbxRefuseFrIP3)
        Me.panRefuse.Controls.Add(Me.tbxRefuseFrIP2)
        Me.panRefuse.Controls.Add(Me.tbxRefuseFrIP1)
        Me.panRefuse.Controls.Add(Me.labRefuseFrIP)
        Me.panRefuse.Cursor = System.Windows.Forms.Cursors.Default
        Me.panRefuse.Location = New System.Drawing.Point(8, 36)
        Me.panRefuse.Name = "panRefuse"
        Me.panRefuse.Size = New System.Drawing.Size(320, 155)
        Me.panRefuse.TabIndex = 44
        '
        'radRefuseHost
        '
        Me.radRefuseHost.Enabled = False
        Me.radRefuseHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radRefuseHost.Location = New System.Drawing.Point(90, 96)
        Me.radRefuseHost.Name = "radRefuseHost"
        Me.radRefuseHost.Size = New System.Drawing.Size(140, 16)
        Me.radRefuseHost.TabIndex = 33
        '
        'labRefuseOption
        '
        Me.labRefuseOption.ForeColor = System.Drawing.Color.Black
        Me.labRefuseOption.Location = New System.Drawing.Point(5, 80)
        Me.labRefuseOption.Name = "labRefuseOption"
        Me.labRefuseOption.Size = New System.Drawing.Size(150, 16)
        Me.labRefuseOption.TabIndex = 44
        '
        'radRefuseIPAndHost
        '
        Me.radRefuseIPAndHost.Enabled = False
        Me.radRefuseIPAndHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radRefuseIPAndHost.Location = New System.Drawing.Point(5, 128)
        Me.radRefuseIPAndHost.Name = "radRefuseIPAndHost"
        Me.radRefuseIPAndHost.Size = New System.Drawing.Size(180, 16)
        Me.radRefuseIPAndHost.TabIndex = 35
        '
        'radRefuseIPOrHost
        '
        Me.radRefuseIPOrHost.Enabled = False
        Me.radRefuseIPOrHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radRefuseIPOrHost.Location = New System.Drawing.Point(5, 112)
        Me.radRefuseIPOrHost.Name = "radRefuseIPOrHost"
        Me.radRefuseIPOrHost.Size = New System.Drawing.Size(180, 16)
        Me.radRefuseIPOrHost.TabIndex = 34
        '
        'radRefuseIP
        '
        Me.radRefuseIP.Checked = True
        Me.radRefuseIP.Enabled = False
        Me.radRefuseIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radRefuseIP.Location = New System.Drawing.Point(5, 96)
        Me.radRefuseIP.Name = "radRefuseIP"
        Me.radRefuseIP.Size = New System.Drawing.Size(82, 16)
        Me.radRefuseIP.TabIndex = 32
        Me.radRefuseIP.TabStop = True
        '
        'btnRefuseClear
        '
        Me.btnRefuseClear.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefuseClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefuseClear.Enabled = False
        Me.btnRefuseClear.Location = New System.Drawing.Point(257, 85)
        Me.btnRefuseClear.Name = "btnRefuseClear"
        Me.btnRefuseClear.Size = New System.Drawing.Size(53, 20)
        Me.btnRefuseClear.TabIndex = 36
        '
        'tbxRefuseHost
        '
        Me.tbxRefuseHost.BackColor = System.Drawing.Color.White
        Me.tbxRefuseHost.Enabled = False
        Me.tbxRefuseHost.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseHost.Location = New System.Drawing.Point(6, 56)
        Me.tbxRefuseHost.MaxLength = 100
        Me.tbxRefuseHost.Name = "tbxRefuseHost"
        Me.tbxRefuseHost.Size = New System.Drawing.Size(303, 20)
        Me.tbxRefuseHost.TabIndex = 31
        Me.tbxRefuseHost.Text = ""
        Me.tbxRefuseHost.WordWrap = False
        '
        'labRefuseHost
        '
        Me.labRefuseHost.ForeColor = System.Drawing.Color.Black
        Me.labRefuseHost.Location = New System.Drawing.Point(5, 40)
        Me.labRefuseHost.Name = "labRefuseHost"
        Me.labRefuseHost.Size = New System.Drawing.Size(100, 16)
        Me.labRefuseHost.TabIndex = 44
        '
        'tbxRefuseToIP4
        '
        Me.tbxRefuseToIP4.BackColor = System.Drawing.Color.White
        Me.tbxRefuseToIP4.Enabled = False
        Me.tbxRefuseToIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseToIP4.Location = New System.Drawing.Point(279, 17)
        Me.tbxRefuseToIP4.MaxLength = 3
        Me.tbxRefuseToIP4.Name = "tbxRefuseToIP4"
        Me.tbxRefuseToIP4.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseToIP4.TabIndex = 30
        Me.tbxRefuseToIP4.Text = ""
        Me.tbxRefuseToIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseToIP4.WordWrap = False
        '
        'tbxRefuseToIP3
        '
        Me.tbxRefuseToIP3.BackColor = System.Drawing.Color.White
        Me.tbxRefuseToIP3.Enabled = False
        Me.tbxRefuseToIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseToIP3.Location = New System.Drawing.Point(245, 17)
        Me.tbxRefuseToIP3.MaxLength = 3
        Me.tbxRefuseToIP3.Name = "tbxRefuseToIP3"
        Me.tbxRefuseToIP3.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseToIP3.TabIndex = 29
        Me.tbxRefuseToIP3.Text = ""
        Me.tbxRefuseToIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseToIP3.WordWrap = False
        '
        'tbxRefuseToIP2
        '
        Me.tbxRefuseToIP2.BackColor = System.Drawing.Color.White
        Me.tbxRefuseToIP2.Enabled = False
        Me.tbxRefuseToIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseToIP2.Location = New System.Drawing.Point(211, 17)
        Me.tbxRefuseToIP2.MaxLength = 3
        Me.tbxRefuseToIP2.Name = "tbxRefuseToIP2"
        Me.tbxRefuseToIP2.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseToIP2.TabIndex = 28
        Me.tbxRefuseToIP2.Text = ""
        Me.tbxRefuseToIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseToIP2.WordWrap = False
        '
        'tbxRefuseToIP1
        '
        Me.tbxRefuseToIP1.BackColor = System.Drawing.Color.White
        Me.tbxRefuseToIP1.Enabled = False
        Me.tbxRefuseToIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseToIP1.Location = New System.Drawing.Point(177, 17)
        Me.tbxRefuseToIP1.MaxLength = 3
        Me.tbxRefuseToIP1.Name = "tbxRefuseToIP1"
        Me.tbxRefuseToIP1.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseToIP1.TabIndex = 27
        Me.tbxRefuseToIP1.Text = ""
        Me.tbxRefuseToIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseToIP1.WordWrap = False
        '
        'labRefuseToIPdot3
        '
        Me.labRefuseToIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRefuseToIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseToIPdot3.Location = New System.Drawing.Point(276, 21)
        Me.labRefuseToIPdot3.Name = "labRefuseToIPdot3"
        Me.labRefuseToIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labRefuseToIPdot3.TabIndex = 34
        Me.labRefuseToIPdot3.Text = "."
        Me.labRefuseToIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labRefuseToIPdot2
        '
        Me.labRefuseToIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRefuseToIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseToIPdot2.Location = New System.Drawing.Point(242, 21)
        Me.labRefuseToIPdot2.Name = "labRefuseToIPdot2"
        Me.labRefuseToIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labRefuseToIPdot2.TabIndex = 33
        Me.labRefuseToIPdot2.Text = "."
        Me.labRefuseToIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labRefuseToIPdot1
        '
        Me.labRefuseToIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRefuseToIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseToIPdot1.Location = New System.Drawing.Point(208, 21)
        Me.labRefuseToIPdot1.Name = "labRefuseToIPdot1"
        Me.labRefuseToIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labRefuseToIPdot1.TabIndex = 32
        Me.labRefuseToIPdot1.Text = "."
        Me.labRefuseToIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labRefuseToIP
        '
        Me.labRefuseToIP.ForeColor = System.Drawing.Color.Black
        Me.labRefuseToIP.Location = New System.Drawing.Point(176, 1)
        Me.labRefuseToIP.Name = "labRefuseToIP"
        Me.labRefuseToIP.Size = New System.Drawing.Size(100, 16)
        Me.labRefuseToIP.TabIndex = 44
        '
        'labRefuseFrIPdot3
        '
        Me.labRefuseFrIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRefuseFrIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseFrIPdot3.Location = New System.Drawing.Point(105, 21)
        Me.labRefuseFrIPdot3.Name = "labRefuseFrIPdot3"
        Me.labRefuseFrIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labRefuseFrIPdot3.TabIndex = 30
        Me.labRefuseFrIPdot3.Text = "."
        Me.labRefuseFrIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labRefuseFrIPdot2
        '
        Me.labRefuseFrIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRefuseFrIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseFrIPdot2.Location = New System.Drawing.Point(71, 21)
        Me.labRefuseFrIPdot2.Name = "labRefuseFrIPdot2"
        Me.labRefuseFrIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labRefuseFrIPdot2.TabIndex = 29
        Me.labRefuseFrIPdot2.Text = "."
        Me.labRefuseFrIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labRefuseFrIPdot1
        '
        Me.labRefuseFrIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labRefuseFrIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRefuseFrIPdot1.Location = New System.Drawing.Point(37, 21)
        Me.labRefuseFrIPdot1.Name = "labRefuseFrIPdot1"
        Me.labRefuseFrIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labRefuseFrIPdot1.TabIndex = 28
        Me.labRefuseFrIPdot1.Text = "."
        Me.labRefuseFrIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbxRefuseFrIP4
        '
        Me.tbxRefuseFrIP4.BackColor = System.Drawing.Color.White
        Me.tbxRefuseFrIP4.Enabled = False
        Me.tbxRefuseFrIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseFrIP4.Location = New System.Drawing.Point(108, 17)
        Me.tbxRefuseFrIP4.MaxLength = 3
        Me.tbxRefuseFrIP4.Name = "tbxRefuseFrIP4"
        Me.tbxRefuseFrIP4.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseFrIP4.TabIndex = 26
        Me.tbxRefuseFrIP4.Text = ""
        Me.tbxRefuseFrIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseFrIP4.WordWrap = False
        '
        'tbxRefuseFrIP3
        '
        Me.tbxRefuseFrIP3.BackColor = System.Drawing.Color.White
        Me.tbxRefuseFrIP3.Enabled = False
        Me.tbxRefuseFrIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseFrIP3.Location = New System.Drawing.Point(74, 17)
        Me.tbxRefuseFrIP3.MaxLength = 3
        Me.tbxRefuseFrIP3.Name = "tbxRefuseFrIP3"
        Me.tbxRefuseFrIP3.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseFrIP3.TabIndex = 25
        Me.tbxRefuseFrIP3.Text = ""
        Me.tbxRefuseFrIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseFrIP3.WordWrap = False
        '
        'tbxRefuseFrIP2
        '
        Me.tbxRefuseFrIP2.BackColor = System.Drawing.Color.White
        Me.tbxRefuseFrIP2.Enabled = False
        Me.tbxRefuseFrIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseFrIP2.Location = New System.Drawing.Point(40, 17)
        Me.tbxRefuseFrIP2.MaxLength = 3
        Me.tbxRefuseFrIP2.Name = "tbxRefuseFrIP2"
        Me.tbxRefuseFrIP2.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseFrIP2.TabIndex = 24
        Me.tbxRefuseFrIP2.Text = ""
        Me.tbxRefuseFrIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseFrIP2.WordWrap = False
        '
        'tbxRefuseFrIP1
        '
        Me.tbxRefuseFrIP1.BackColor = System.Drawing.Color.White
        Me.tbxRefuseFrIP1.Enabled = False
        Me.tbxRefuseFrIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxRefuseFrIP1.Location = New System.Drawing.Point(6, 17)
        Me.tbxRefuseFrIP1.MaxLength = 3
        Me.tbxRefuseFrIP1.Name = "tbxRefuseFrIP1"
        Me.tbxRefuseFrIP1.Size = New System.Drawing.Size(30, 20)
        Me.tbxRefuseFrIP1.TabIndex = 23
        Me.tbxRefuseFrIP1.Text = ""
        Me.tbxRefuseFrIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRefuseFrIP1.WordWrap = False
        '
        'labRefuseFrIP
        '
        Me.labRefuseFrIP.ForeColor = System.Drawing.Color.Black
        Me.labRefuseFrIP.Location = New System.Drawing.Point(5, 1)
        Me.labRefuseFrIP.Name = "labRefuseFrIP"
        Me.labRefuseFrIP.Size = New System.Drawing.Size(100, 16)
        Me.labRefuseFrIP.TabIndex = 44
        '
        'btnRefuseDel
        '
        Me.btnRefuseDel.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefuseDel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefuseDel.Location = New System.Drawing.Point(66, 197)
        Me.btnRefuseDel.Name = "btnRefuseDel"
        Me.btnRefuseDel.Size = New System.Drawing.Size(53, 20)
        Me.btnRefuseDel.TabIndex = 38
        '
        'btnRefuseNew
        '
        Me.btnRefuseNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefuseNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefuseNew.Location = New System.Drawing.Point(9, 197)
        Me.btnRefuseNew.Name = "btnRefuseNew"
        Me.btnRefuseNew.Size = New System.Drawing.Size(53, 20)
        Me.btnRefuseNew.TabIndex = 37
        '
        'lvwRefuseList
        '
        Me.lvwRefuseList.AllowColumnReorder = True
        Me.lvwRefuseList.AutoArrange = False
        Me.lvwRefuseList.BackColor = System.Drawing.Color.White
        Me.lvwRefuseList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwRefuseList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwRefuseList.ForeColor = System.Drawing.Color.Black
        Me.lvwRefuseList.FullRowSelect = True
        Me.lvwRefuseList.HideSelection = False
        Me.lvwRefuseList.LabelWrap = False
        Me.lvwRefuseList.Location = New System.Drawing.Point(8, 222)
        Me.lvwRefuseList.Name = "lvwRefuseList"
        Me.lvwRefuseList.Size = New System.Drawing.Size(321, 179)
        Me.lvwRefuseList.TabIndex = 42
        Me.lvwRefuseList.View = System.Windows.Forms.View.Details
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
        'frmAccessList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(699, 447)
        Me.Controls.Add(Me.panAccessList)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(707, 356)
        Me.Name = "frmAccessList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panAccessList.ResumeLayout(False)
        Me.gbxAcceptList.ResumeLayout(False)
        Me.panAccept.ResumeLayout(False)
        Me.gbxRefuseList.ResumeLayout(False)
        Me.panRefuse.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
#End Region
