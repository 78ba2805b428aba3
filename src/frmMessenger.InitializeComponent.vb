Option Strict On
Option Explicit On
Imports System.IO
Imports System.Threading
Imports System.Drawing
Imports System.Windows.Forms
Partial Friend Class frmMessenger
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMessenger))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mniFile = New System.Windows.Forms.MenuItem
        Me.mniFilExit = New System.Windows.Forms.MenuItem
        Me.mniOptions = New System.Windows.Forms.MenuItem
        Me.mniOptMsgEncrypt = New System.Windows.Forms.MenuItem
        Me.mniTools = New System.Windows.Forms.MenuItem
        Me.mniTooChangeAppPass = New System.Windows.Forms.MenuItem
        Me.mniTooSeparator1 = New System.Windows.Forms.MenuItem
        Me.mniTooChangeSvrPass = New System.Windows.Forms.MenuItem
        Me.mniTooSeparator2 = New System.Windows.Forms.MenuItem
        Me.mniTooAccessList = New System.Windows.Forms.MenuItem
        Me.mniTooSeparator3 = New System.Windows.Forms.MenuItem
        Me.mniTooConList = New System.Windows.Forms.MenuItem
        Me.mniHelp = New System.Windows.Forms.MenuItem
        Me.mniHlpContents = New System.Windows.Forms.MenuItem
        Me.mniHlpSeparator1 = New System.Windows.Forms.MenuItem
        Me.mniHlpReg = New System.Windows.Forms.MenuItem
        Me.mniHlpSeparator2 = New System.Windows.Forms.MenuItem
        Me.mniHlpAbout = New System.Windows.Forms.MenuItem
        Me.tmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.tipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.panMain = New System.Windows.Forms.Panel
        Me.panButtons = New System.Windows.Forms.Panel
        Me.btnAccessList = New System.Windows.Forms.Button
        Me.panPadRight = New System.Windows.Forms.Panel
        Me.panPadLeft = New System.Windows.Forms.Panel
        Me.panSel = New System.Windows.Forms.Panel
        Me.panStatus = New System.Windows.Forms.Panel
        Me.btnConnect = New System.Windows.Forms.Button
        Me.btnDisconnect = New System.Windows.Forms.Button
        Me.gbxServerList = New System.Windows.Forms.GroupBox
        Me.panServerList = New System.Windows.Forms.Panel
        Me.labServerInfo = New System.Windows.Forms.Label
        Me.mniMainPopup = New System.Windows.Forms.ContextMenu
        Me.mniMainSelectAll = New System.Windows.Forms.MenuItem
        Me.mniMainSeparator1 = New System.Windows.Forms.MenuItem
        Me.mniMainCopy = New System.Windows.Forms.MenuItem
        Me.mniMainClear = New System.Windows.Forms.MenuItem
        Me.mniMainSeparator2 = New System.Windows.Forms.MenuItem
        Me.mniMainSaveAs = New System.Windows.Forms.MenuItem
        Me.mniMainSeparator3 = New System.Windows.Forms.MenuItem
        Me.mniMainSetMsgLimit = New System.Windows.Forms.MenuItem
        Me.mniMainSetStatLimit = New System.Windows.Forms.MenuItem
        Me.btnServerListSetup = New System.Windows.Forms.Button
        Me.ddlSelectServer = New System.Windows.Forms.ComboBox
        Me.labHostID = New System.Windows.Forms.Label
        Me.gbxStatus = New System.Windows.Forms.GroupBox
        Me.picStatusLED = New System.Windows.Forms.PictureBox
        Me.lvwStatusDisp = New System.Windows.Forms.ListView
        Me.panList = New System.Windows.Forms.Panel
        Me.gbxOnlineList = New System.Windows.Forms.GroupBox
        Me.lvwOnlineList = New System.Windows.Forms.ListView
        Me.mnuListPopup = New System.Windows.Forms.ContextMenu
        Me.mniListSendMsg = New System.Windows.Forms.MenuItem
        Me.mniListReadMsg = New System.Windows.Forms.MenuItem
        Me.mniListClearMsg = New System.Windows.Forms.MenuItem
        Me.mniListSeparator1 = New System.Windows.Forms.MenuItem
        Me.mniListAddToAccept = New System.Windows.Forms.MenuItem
        Me.mniListAddToRefuse = New System.Windows.Forms.MenuItem
        Me.mniListSeparator2 = New System.Windows.Forms.MenuItem
        Me.mniListCopy = New System.Windows.Forms.MenuItem
        Me.mniListSeparator3 = New System.Windows.Forms.MenuItem
        Me.mniListSaveAs = New System.Windows.Forms.MenuItem
        Me.mniListSeparator4 = New System.Windows.Forms.MenuItem
        Me.mniListRemove = New System.Windows.Forms.MenuItem
        Me.mniListSeparator5 = New System.Windows.Forms.MenuItem
        Me.mniListRefresh = New System.Windows.Forms.MenuItem
        Me.mniListClear = New System.Windows.Forms.MenuItem
        Me.btnAddToChat = New System.Windows.Forms.Button
        Me.btnOnlineSelectAll = New System.Windows.Forms.Button
        Me.gbxChatList = New System.Windows.Forms.GroupBox
        Me.lvwChatList = New System.Windows.Forms.ListView
        Me.btnRemFrChat = New System.Windows.Forms.Button
        Me.btnChatSelectAll = New System.Windows.Forms.Button
        Me.panMsg = New System.Windows.Forms.Panel
        Me.gbxMsgInput = New System.Windows.Forms.GroupBox
        Me.btnSend = New System.Windows.Forms.Button
        Me.labClock = New System.Windows.Forms.Label
        Me.cbxMsgInputWordWrap = New System.Windows.Forms.CheckBox
        Me.labDate = New System.Windows.Forms.Label
        Me.rtbMsgInput = New System.Windows.Forms.RichTextBox
        Me.mnuEditPopup = New System.Windows.Forms.ContextMenu
        Me.mniEditUndo = New System.Windows.Forms.MenuItem
        Me.mniEditRedo = New System.Windows.Forms.MenuItem
        Me.mniEditSeparator1 = New System.Windows.Forms.MenuItem
        Me.mniEditCut = New System.Windows.Forms.MenuItem
        Me.mniEditCopy = New System.Windows.Forms.MenuItem
        Me.mniEditPaste = New System.Windows.Forms.MenuItem
        Me.mniEditDelete = New System.Windows.Forms.MenuItem
        Me.mniEditSeparator2 = New System.Windows.Forms.MenuItem
        Me.mniEditSelectAll = New System.Windows.Forms.MenuItem
        Me.gbxMsgDisp = New System.Windows.Forms.GroupBox
        Me.cbxChatListOnly = New System.Windows.Forms.CheckBox
        Me.cbxMsgDispWordWrap = New System.Windows.Forms.CheckBox
        Me.rtbMsgDisp = New System.Windows.Forms.RichTextBox
        Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
        Me.staMain = New System.Windows.Forms.StatusBar
        Me.tmrStatusLED = New System.Windows.Forms.Timer(Me.components)
        Me.panMain.SuspendLayout()
        Me.panButtons.SuspendLayout()
        Me.panSel.SuspendLayout()
        Me.panStatus.SuspendLayout()
        Me.gbxServerList.SuspendLayout()
        Me.panServerList.SuspendLayout()
        Me.gbxStatus.SuspendLayout()
        Me.panList.SuspendLayout()
        Me.gbxOnlineList.SuspendLayout()
        Me.gbxChatList.SuspendLayout()
        Me.panMsg.SuspendLayout()
        Me.gbxMsgInput.SuspendLayout()
        Me.gbxMsgDisp.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniFile, Me.mniOptions, Me.mniTools, Me.mniHelp})
        '
        'mniFile
        '
        Me.mniFile.Index = 0
        Me.mniFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniFilExit})
        Me.mniFile.Text = "&File"
        '
        'mniFilExit
        '
        Me.mniFilExit.Index = 0
        Me.mniFilExit.Text = "E&xit"
        '
        'mniOptions
        '
        Me.mniOptions.Index = 1
        Me.mniOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniOptMsgEncrypt})
        Me.mniOptions.Text = "&Options"
        '
        'mniOptMsgEncrypt
        '
        Me.mniOptMsgEncrypt.Index = 0
        Me.mniOptMsgEncrypt.Text = "Message &Encryption"
        '
        'mniTools
        '
        Me.mniTools.Index = 2
        Me.mniTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniTooChangeAppPass, Me.mniTooSeparator1, Me.mniTooChangeSvrPass, Me.mniTooSeparator2, Me.mniTooAccessList, Me.mniTooSeparator3, Me.mniTooConList})
        Me.mniTools.Text = "&Tools"
        '
        'mniTooChangeAppPass
        '
        Me.mniTooChangeAppPass.Index = 0
        Me.mniTooChangeAppPass.Text = "Change Application &Password..."
        '
        'mniTooSeparator1
        '
        Me.mniTooSeparator1.Index = 1
        Me.mniTooSeparator1.Text = "-"
        '
        'mniTooChangeSvrPass
        '
        Me.mniTooChangeSvrPass.Enabled = False
        Me.mniTooChangeSvrPass.Index = 2
        Me.mniTooChangeSvrPass.Text = "Change &Server Password..."
        '
        'mniTooSeparator2
        '
        Me.mniTooSeparator2.Index = 3
        Me.mniTooSeparator2.Text = "-"
        '
        'mniTooAccessList
        '
        Me.mniTooAccessList.Index = 4
        Me.mniTooAccessList.Text = "&Access List Manager..."
        '
        'mniTooSeparator3
        '
        Me.mniTooSeparator3.Index = 5
        Me.mniTooSeparator3.Text = "-"
        '
        'mniTooConList
        '
        Me.mniTooConList.Enabled = False
        Me.mniTooConList.Index = 6
        Me.mniTooConList.Text = "&Connection List Manager..."
        '
        'mniHelp
        '
        Me.mniHelp.Index = 3
        Me.mniHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniHlpContents, Me.mniHlpSeparator1, Me.mniHlpReg, Me.mniHlpSeparator2, Me.mniHlpAbout})
        Me.mniHelp.Text = "&Help"
        '
        'mniHlpContents
        '
        Me.mniHlpContents.Index = 0
        Me.mniHlpContents.Text = "&Contents..."
        '
        'mniHlpSeparator1
        '
        Me.mniHlpSeparator1.Index = 1
        Me.mniHlpSeparator1.Text = "-"
        '
        'mniHlpReg
        '
        Me.mniHlpReg.Index = 2
        Me.mniHlpReg.Text = "&Registration..."
        '
        'mniHlpSeparator2
        '
        Me.mniHlpSeparator2.Index = 3
        Me.mniHlpSeparator2.Text = "-"
        '
        'mniHlpAbout
        '
        Me.mniHlpAbout.Index = 4
        Me.mniHlpAbout.Text = "About Simple Instant &Messenger..."
        '
        'tmrMain
        '
        Me.tmrMain.Enabled = True
        '
        'panMain
        '
        Me.panMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panMain.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.panMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panMain.Controls.Add(Me.panButtons)
        Me.panMain.Controls.Add(Me.panPadRight)
        Me.panMain.Controls.Add(Me.panPadLeft)
        Me.panMain.Controls.Add(Me.panSel)
        Me.panMain.Controls.Add(Me.panMsg)
        Me.panMain.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.panMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panMain.Location = New System.Drawing.Point(0, 0)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(792, 533)
        Me.panMain.TabIndex = 15
        '
        'panButtons
        '
        Me.panButtons.Controls.Add(Me.btnAccessList)
        Me.panButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 497)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(788, 32)
        Me.panButtons.TabIndex = 15
        '
        'btnAccessList
        '
        Me.btnAccessList.BackColor = System.Drawing.SystemColors.Control
        Me.btnAccessList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAccessList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccessList.Location = New System.Drawing.Point(8, 6)
        Me.btnAccessList.Name = "btnAccessList"
        Me.btnAccessList.Size = New System.Drawing.Size(76, 20)
        Me.btnAccessList.TabIndex = 14
        '
        'panPadRight
        '
        Me.panPadRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panPadRight.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.panPadRight.Location = New System.Drawing.Point(783, 0)
        Me.panPadRight.Name = "panPadRight"
        Me.panPadRight.Size = New System.Drawing.Size(8, 531)
        Me.panPadRight.TabIndex = 15
        '
        'panPadLeft
        '
        Me.panPadLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.panPadLeft.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.panPadLeft.Location = New System.Drawing.Point(0, 0)
        Me.panPadLeft.Name = "panPadLeft"
        Me.panPadLeft.Size = New System.Drawing.Size(8, 531)
        Me.panPadLeft.TabIndex = 15
        '
        'panSel
        '
        Me.panSel.Controls.Add(Me.panStatus)
        Me.panSel.Controls.Add(Me.panList)
        Me.panSel.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.panSel.Location = New System.Drawing.Point(383, 0)
        Me.panSel.Name = "panSel"
        Me.panSel.Size = New System.Drawing.Size(407, 498)
        Me.panSel.TabIndex = 15
        '
        'panStatus
        '
        Me.panStatus.Controls.Add(Me.btnConnect)
        Me.panStatus.Controls.Add(Me.btnDisconnect)
        Me.panStatus.Controls.Add(Me.gbxServerList)
        Me.panStatus.Controls.Add(Me.labHostID)
        Me.panStatus.Controls.Add(Me.gbxStatus)
        Me.panStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.panStatus.Location = New System.Drawing.Point(0, 0)
        Me.panStatus.Name = "panStatus"
        Me.panStatus.Size = New System.Drawing.Size(407, 264)
        Me.panStatus.TabIndex = 15
        '
        'btnConnect
        '
        Me.btnConnect.BackColor = System.Drawing.SystemColors.Control
        Me.btnConnect.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnConnect.Enabled = False
        Me.btnConnect.Location = New System.Drawing.Point(331, 224)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(69, 20)
        Me.btnConnect.TabIndex = 5
        '
        'btnDisconnect
        '
        Me.btnDisconnect.BackColor = System.Drawing.SystemColors.Control
        Me.btnDisconnect.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDisconnect.Enabled = False
        Me.btnDisconnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisconnect.Location = New System.Drawing.Point(331, 198)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(69, 20)
        Me.btnDisconnect.TabIndex = 4
        '
        'gbxServerList
        '
        Me.gbxServerList.Controls.Add(Me.panServerList)
        Me.gbxServerList.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxServerList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxServerList.ForeColor = System.Drawing.Color.Black
        Me.gbxServerList.Location = New System.Drawing.Point(0, 176)
        Me.gbxServerList.Name = "gbxServerList"
        Me.gbxServerList.Size = New System.Drawing.Size(324, 86)
        Me.gbxServerList.TabIndex = 15
        Me.gbxServerList.TabStop = False
        '
        'panServerList
        '
        Me.panServerList.BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.panServerList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panServerList.Controls.Add(Me.labServerInfo)
        Me.panServerList.Controls.Add(Me.btnServerListSetup)
        Me.panServerList.Controls.Add(Me.ddlSelectServer)
        Me.panServerList.Location = New System.Drawing.Point(8, 14)
        Me.panServerList.Name = "panServerList"
        Me.panServerList.Size = New System.Drawing.Size(307, 63)
        Me.panServerList.TabIndex = 15
        '
        'labServerInfo
        '
        Me.labServerInfo.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labServerInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labServerInfo.ContextMenu = Me.mniMainPopup
        Me.labServerInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labServerInfo.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.labServerInfo.Location = New System.Drawing.Point(6, 7)
        Me.labServerInfo.Name = "labServerInfo"
        Me.labServerInfo.Size = New System.Drawing.Size(290, 17)
        Me.labServerInfo.TabIndex = 15
        Me.labServerInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mniMainPopup
        '
        Me.mniMainPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniMainSelectAll, Me.mniMainSeparator1, Me.mniMainCopy, Me.mniMainClear, Me.mniMainSeparator2, Me.mniMainSaveAs, Me.mniMainSeparator3, Me.mniMainSetMsgLimit, Me.mniMainSetStatLimit})
        '
        'mniMainSelectAll
        '
        Me.mniMainSelectAll.Index = 0
        Me.mniMainSelectAll.Text = "Select All"
        '
        'mniMainSeparator1
        '
        Me.mniMainSeparator1.Index = 1
        Me.mniMainSeparator1.Text = "-"
        '
        'mniMainCopy
        '
        Me.mniMainCopy.Index = 2
        Me.mniMainCopy.Text = "Copy"
        '
        'mniMainClear
        '
        Me.mniMainClear.Index = 3
        Me.mniMainClear.Text = "Clear"
        '
        'mniMainSeparator2
        '
        Me.mniMainSeparator2.Index = 4
        Me.mniMainSeparator2.Text = "-"
        '
        'mniMainSaveAs
        '
        Me.mniMainSaveAs.Index = 5
        Me.mniMainSaveAs.Text = "Save As..."
        '
        'mniMainSeparator3
        '
        Me.mniMainSeparator3.Index = 6
        Me.mniMainSeparator3.Text = "-"
        '
        'mniMainSetMsgLimit
        '
        Me.mniMainSetMsgLimit.Index = 7
        Me.mniMainSetMsgLimit.Text = "Set Message Display Limit"
        '
        'mniMainSetStatLimit
        '
        Me.mniMainSetStatLimit.Index = 8
        Me.mniMainSetStatLimit.Text = "Set Status Display Limit"
        '
        'btnServerListSetup
        '
        Me.btnServerListSetup.BackColor = System.Drawing.SystemColors.Control
        Me.btnServerListSetup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnServerListSetup.Location = New System.Drawing.Point(6, 32)
        Me.btnServerListSetup.Name = "btnServerListSetup"
        Me.btnServerListSetup.Size = New System.Drawing.Size(53, 20)
        Me.btnServerListSetup.TabIndex = 2
        '
        'ddlSelectServer
        '
        Me.ddlSelectServer.BackColor = System.Drawing.Color.White
        Me.ddlSelectServer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ddlSelectServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddlSelectServer.Enabled = False
        Me.ddlSelectServer.ForeColor = System.Drawing.Color.Black
        Me.ddlSelectServer.Location = New System.Drawing.Point(64, 31)
        Me.ddlSelectServer.Name = "ddlSelectServer"
        Me.ddlSelectServer.Size = New System.Drawing.Size(232, 21)
        Me.ddlSelectServer.TabIndex = 3
        '
        'labHostID
        '
        Me.labHostID.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.labHostID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labHostID.ContextMenu = Me.mniMainPopup
        Me.labHostID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHostID.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.labHostID.Location = New System.Drawing.Point(0, 156)
        Me.labHostID.Name = "labHostID"
        Me.labHostID.Size = New System.Drawing.Size(398, 17)
        Me.labHostID.TabIndex = 61
        Me.labHostID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbxStatus
        '
        Me.gbxStatus.Controls.Add(Me.picStatusLED)
        Me.gbxStatus.Controls.Add(Me.lvwStatusDisp)
        Me.gbxStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxStatus.ForeColor = System.Drawing.Color.Black
        Me.gbxStatus.Location = New System.Drawing.Point(0, 4)
        Me.gbxStatus.Name = "gbxStatus"
        Me.gbxStatus.Size = New System.Drawing.Size(400, 147)
        Me.gbxStatus.TabIndex = 15
        Me.gbxStatus.TabStop = False
        '
        'picStatusLED
        '
        Me.picStatusLED.Cursor = System.Windows.Forms.Cursors.Default
        Me.picStatusLED.Image = CType(resources.GetObject("picStatusLED.Image"), System.Drawing.Image)
        Me.picStatusLED.Location = New System.Drawing.Point(8, 18)
        Me.picStatusLED.Name = "picStatusLED"
        Me.picStatusLED.Size = New System.Drawing.Size(15, 6)
        Me.picStatusLED.TabIndex = 63
        Me.picStatusLED.TabStop = False
        '
        'lvwStatusDisp
        '
        Me.lvwStatusDisp.AllowColumnReorder = True
        Me.lvwStatusDisp.AutoArrange = False
        Me.lvwStatusDisp.BackColor = System.Drawing.Color.White
        Me.lvwStatusDisp.ContextMenu = Me.mniMainPopup
        Me.lvwStatusDisp.ForeColor = System.Drawing.Color.Black
        Me.lvwStatusDisp.FullRowSelect = True
        Me.lvwStatusDisp.HideSelection = False
        Me.lvwStatusDisp.LabelWrap = False
        Me.lvwStatusDisp.Location = New System.Drawing.Point(8, 26)
        Me.lvwStatusDisp.Name = "lvwStatusDisp"
        Me.lvwStatusDisp.Size = New System.Drawing.Size(382, 112)
        Me.lvwStatusDisp.TabIndex = 15
        Me.lvwStatusDisp.TabStop = False
        Me.lvwStatusDisp.View = System.Windows.Forms.View.Details
        '
        'panList
        '
        Me.panList.Controls.Add(Me.gbxOnlineList)
        Me.panList.Controls.Add(Me.gbxChatList)
        Me.panList.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.panList.Location = New System.Drawing.Point(0, 267)
        Me.panList.Name = "panList"
        Me.panList.Size = New System.Drawing.Size(407, 231)
        Me.panList.TabIndex = 15
        '
        'gbxOnlineList
        '
        Me.gbxOnlineList.Controls.Add(Me.lvwOnlineList)
        Me.gbxOnlineList.Controls.Add(Me.btnAddToChat)
        Me.gbxOnlineList.Controls.Add(Me.btnOnlineSelectAll)
        Me.gbxOnlineList.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxOnlineList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxOnlineList.ForeColor = System.Drawing.Color.Black
        Me.gbxOnlineList.Location = New System.Drawing.Point(204, -2)
        Me.gbxOnlineList.Name = "gbxOnlineList"
        Me.gbxOnlineList.Size = New System.Drawing.Size(196, 232)
        Me.gbxOnlineList.TabIndex = 15
        Me.gbxOnlineList.TabStop = False
        '
        'lvwOnlineList
        '
        Me.lvwOnlineList.AllowColumnReorder = True
        Me.lvwOnlineList.AutoArrange = False
        Me.lvwOnlineList.BackColor = System.Drawing.Color.White
        Me.lvwOnlineList.ContextMenu = Me.mnuListPopup
        Me.lvwOnlineList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwOnlineList.ForeColor = System.Drawing.Color.Black
        Me.lvwOnlineList.FullRowSelect = True
        Me.lvwOnlineList.HideSelection = False
        Me.lvwOnlineList.LabelWrap = False
        Me.lvwOnlineList.Location = New System.Drawing.Point(8, 14)
        Me.lvwOnlineList.Name = "lvwOnlineList"
        Me.lvwOnlineList.Size = New System.Drawing.Size(179, 183)
        Me.lvwOnlineList.TabIndex = 6
        Me.lvwOnlineList.View = System.Windows.Forms.View.Details
        '
        'mnuListPopup
        '
        Me.mnuListPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniListSendMsg, Me.mniListReadMsg, Me.mniListClearMsg, Me.mniListSeparator1, Me.mniListAddToAccept, Me.mniListAddToRefuse, Me.mniListSeparator2, Me.mniListCopy, Me.mniListSeparator3, Me.mniListSaveAs, Me.mniListSeparator4, Me.mniListRemove, Me.mniListSeparator5, Me.mniListRefresh, Me.mniListClear})
        '
        'mniListSendMsg
        '
        Me.mniListSendMsg.Index = 0
        Me.mniListSendMsg.Text = "Send Message"
        '
        'mniListReadMsg
        '
        Me.mniListReadMsg.Index = 1
        Me.mniListReadMsg.Text = "Read Message..."
        '
        'mniListClearMsg
        '
        Me.mniListClearMsg.Index = 2
        Me.mniListClearMsg.Text = "Clear Message"
        '
        'mniListSeparator1
        '
        Me.mniListSeparator1.Index = 3
        Me.mniListSeparator1.Text = "-"
        '
        'mniListAddToAccept
        '
        Me.mniListAddToAccept.Index = 4
        Me.mniListAddToAccept.Text = "Add To Accept-Only List"
        '
        'mniListAddToRefuse
        '
        Me.mniListAddToRefuse.Index = 5
        Me.mniListAddToRefuse.Text = "Add To Lock-Out List"
        '
        'mniListSeparator2
        '
        Me.mniListSeparator2.Index = 6
        Me.mniListSeparator2.Text = "-"
        '
        'mniListCopy
        '
        Me.mniListCopy.Index = 7
        Me.mniListCopy.Text = "Copy Selection Data"
        '
        'mniListSeparator3
        '
        Me.mniListSeparator3.Index = 8
        Me.mniListSeparator3.Text = "-"
        '
        'mniListSaveAs
        '
        Me.mniListSaveAs.Index = 9
        Me.mniListSaveAs.Text = "Save Selection Data As..."
        '
        'mniListSeparator4
        '
        Me.mniListSeparator4.Index = 10
        Me.mniListSeparator4.Text = "-"
        '
        'mniListRemove
        '
        Me.mniListRemove.Index = 11
        Me.mniListRemove.Text = "Remove From List"
        '
        'mniListSeparator5
        '
        Me.mniListSeparator5.Index = 12
        Me.mniListSeparator5.Text = "-"
        '
        'mniListRefresh
        '
        Me.mniListRefresh.Index = 13
        Me.mniListRefresh.Text = "Refresh Online List"
        '
        'mniListClear
        '
        Me.mniListClear.Index = 14
        Me.mniListClear.Text = "Clear Chat List"
        '
        'btnAddToChat
        '
        Me.btnAddToChat.BackColor = System.Drawing.SystemColors.Control
        Me.btnAddToChat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddToChat.Enabled = False
        Me.btnAddToChat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddToChat.Location = New System.Drawing.Point(8, 204)
        Me.btnAddToChat.Name = "btnAddToChat"
        Me.btnAddToChat.Size = New System.Drawing.Size(59, 20)
        Me.btnAddToChat.TabIndex = 7
        '
        'btnOnlineSelectAll
        '
        Me.btnOnlineSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnOnlineSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOnlineSelectAll.Enabled = False
        Me.btnOnlineSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOnlineSelectAll.Location = New System.Drawing.Point(71, 204)
        Me.btnOnlineSelectAll.Name = "btnOnlineSelectAll"
        Me.btnOnlineSelectAll.Size = New System.Drawing.Size(59, 20)
        Me.btnOnlineSelectAll.TabIndex = 8
        '
        'gbxChatList
        '
        Me.gbxChatList.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.gbxChatList.Controls.Add(Me.lvwChatList)
        Me.gbxChatList.Controls.Add(Me.btnRemFrChat)
        Me.gbxChatList.Controls.Add(Me.btnChatSelectAll)
        Me.gbxChatList.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxChatList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxChatList.ForeColor = System.Drawing.Color.Black
        Me.gbxChatList.Location = New System.Drawing.Point(0, -2)
        Me.gbxChatList.Name = "gbxChatList"
        Me.gbxChatList.Size = New System.Drawing.Size(196, 232)
        Me.gbxChatList.TabIndex = 15
        Me.gbxChatList.TabStop = False
        '
        'lvwChatList
        '
        Me.lvwChatList.AllowColumnReorder = True
        Me.lvwChatList.AutoArrange = False
        Me.lvwChatList.BackColor = System.Drawing.Color.White
        Me.lvwChatList.ContextMenu = Me.mnuListPopup
        Me.lvwChatList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwChatList.ForeColor = System.Drawing.Color.Black
        Me.lvwChatList.FullRowSelect = True
        Me.lvwChatList.HideSelection = False
        Me.lvwChatList.LabelWrap = False
        Me.lvwChatList.Location = New System.Drawing.Point(8, 14)
        Me.lvwChatList.Name = "lvwChatList"
        Me.lvwChatList.Size = New System.Drawing.Size(179, 183)
        Me.lvwChatList.TabIndex = 9
        Me.lvwChatList.View = System.Windows.Forms.View.Details
        '
        'btnRemFrChat
        '
        Me.btnRemFrChat.BackColor = System.Drawing.SystemColors.Control
        Me.btnRemFrChat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRemFrChat.Enabled = False
        Me.btnRemFrChat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemFrChat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRemFrChat.Location = New System.Drawing.Point(67, 204)
        Me.btnRemFrChat.Name = "btnRemFrChat"
        Me.btnRemFrChat.Size = New System.Drawing.Size(59, 20)
        Me.btnRemFrChat.TabIndex = 10
        '
        'btnChatSelectAll
        '
        Me.btnChatSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnChatSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnChatSelectAll.Enabled = False
        Me.btnChatSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChatSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnChatSelectAll.Location = New System.Drawing.Point(130, 204)
        Me.btnChatSelectAll.Name = "btnChatSelectAll"
        Me.btnChatSelectAll.Size = New System.Drawing.Size(59, 20)
        Me.btnChatSelectAll.TabIndex = 11
        '
        'panMsg
        '
        Me.panMsg.Controls.Add(Me.gbxMsgInput)
        Me.panMsg.Controls.Add(Me.gbxMsgDisp)
        Me.panMsg.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.panMsg.Location = New System.Drawing.Point(0, 0)
        Me.panMsg.Name = "panMsg"
        Me.panMsg.Size = New System.Drawing.Size(375, 498)
        Me.panMsg.TabIndex = 63
        '
        'gbxMsgInput
        '
        Me.gbxMsgInput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbxMsgInput.Controls.Add(Me.btnSend)
        Me.gbxMsgInput.Controls.Add(Me.labClock)
        Me.gbxMsgInput.Controls.Add(Me.cbxMsgInputWordWrap)
        Me.gbxMsgInput.Controls.Add(Me.labDate)
        Me.gbxMsgInput.Controls.Add(Me.rtbMsgInput)
        Me.gbxMsgInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxMsgInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxMsgInput.ForeColor = System.Drawing.Color.Black
        Me.gbxMsgInput.Location = New System.Drawing.Point(8, 337)
        Me.gbxMsgInput.Name = "gbxMsgInput"
        Me.gbxMsgInput.Size = New System.Drawing.Size(367, 160)
        Me.gbxMsgInput.TabIndex = 15
        Me.gbxMsgInput.TabStop = False
        '
        'btnSend
        '
        Me.btnSend.BackColor = System.Drawing.SystemColors.Control
        Me.btnSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSend.Enabled = False
        Me.btnSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSend.Location = New System.Drawing.Point(300, 132)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(59, 20)
        Me.btnSend.TabIndex = 1
        '
        'labClock
        '
        Me.labClock.BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.labClock.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labClock.ForeColor = System.Drawing.Color.White
        Me.labClock.Location = New System.Drawing.Point(185, 133)
        Me.labClock.Name = "labClock"
        Me.labClock.Size = New System.Drawing.Size(73, 18)
        Me.labClock.TabIndex = 55
        Me.labClock.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxMsgInputWordWrap
        '
        Me.cbxMsgInputWordWrap.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbxMsgInputWordWrap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxMsgInputWordWrap.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.cbxMsgInputWordWrap.Location = New System.Drawing.Point(281, 9)
        Me.cbxMsgInputWordWrap.Name = "cbxMsgInputWordWrap"
        Me.cbxMsgInputWordWrap.Size = New System.Drawing.Size(80, 16)
        Me.cbxMsgInputWordWrap.TabIndex = 13
        '
        'labDate
        '
        Me.labDate.BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.labDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labDate.ForeColor = System.Drawing.Color.White
        Me.labDate.Location = New System.Drawing.Point(8, 133)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(174, 18)
        Me.labDate.TabIndex = 53
        Me.labDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtbMsgInput
        '
        Me.rtbMsgInput.AcceptsTab = True
        Me.rtbMsgInput.BackColor = System.Drawing.Color.White
        Me.rtbMsgInput.ContextMenu = Me.mnuEditPopup
        Me.rtbMsgInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMsgInput.ForeColor = System.Drawing.Color.Black
        Me.rtbMsgInput.Location = New System.Drawing.Point(8, 26)
        Me.rtbMsgInput.Name = "rtbMsgInput"
        Me.rtbMsgInput.Size = New System.Drawing.Size(349, 99)
        Me.rtbMsgInput.TabIndex = 0
        Me.rtbMsgInput.Text = ""
        '
        'mnuEditPopup
        '
        Me.mnuEditPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniEditUndo, Me.mniEditRedo, Me.mniEditSeparator1, Me.mniEditCut, Me.mniEditCopy, Me.mniEditPaste, Me.mniEditDelete, Me.mniEditSeparator2, Me.mniEditSelectAll})
        '
        'mniEditUndo
        '
        Me.mniEditUndo.Index = 0
        Me.mniEditUndo.Text = "Undo"
        '
        'mniEditRedo
        '
        Me.mniEditRedo.Index = 1
        Me.mniEditRedo.Text = "Redo"
        '
        'mniEditSeparator1
        '
        Me.mniEditSeparator1.Index = 2
        Me.mniEditSeparator1.Text = "-"
        '
        'mniEditCut
        '
        Me.mniEditCut.Index = 3
        Me.mniEditCut.Text = "Cut"
        '
        'mniEditCopy
        '
        Me.mniEditCopy.Index = 4
        Me.mniEditCopy.Text = "Copy"
        '
        'mniEditPaste
        '
        Me.mniEditPaste.Index = 5
        Me.mniEditPaste.Text = "Paste"
        '
        'mniEditDelete
        '
        Me.mniEditDelete.Index = 6
        Me.mniEditDelete.Text = "Delete"
        '
        'mniEditSeparator2
        '
        Me.mniEditSeparator2.Index = 7
        Me.mniEditSeparator2.Text = "-"
        '
        'mniEditSelectAll
        '
        Me.mniEditSelectAll.Index = 8
        Me.mniEditSelectAll.Text = "Select All"
        '
        'gbxMsgDisp
        '
        Me.gbxMsgDisp.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.gbxMsgDisp.Controls.Add(Me.cbxChatListOnly)
        Me.gbxMsgDisp.Controls.Add(Me.cbxMsgDispWordWrap)
        Me.gbxMsgDisp.Controls.Add(Me.rtbMsgDisp)
        Me.gbxMsgDisp.Cursor = System.Windows.Forms.Cursors.Default
        Me.gbxMsgDisp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxMsgDisp.ForeColor = System.Drawing.Color.Black
        Me.gbxMsgDisp.Location = New System.Drawing.Point(8, 4)
        Me.gbxMsgDisp.Name = "gbxMsgDisp"
        Me.gbxMsgDisp.Size = New System.Drawing.Size(367, 330)
        Me.gbxMsgDisp.TabIndex = 15
        Me.gbxMsgDisp.TabStop = False
        '
        'cbxChatListOnly
        '
        Me.cbxChatListOnly.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbxChatListOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxChatListOnly.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.cbxChatListOnly.Location = New System.Drawing.Point(8, 310)
        Me.cbxChatListOnly.Name = "cbxChatListOnly"
        Me.cbxChatListOnly.Size = New System.Drawing.Size(220, 16)
        Me.cbxChatListOnly.TabIndex = 16
        '
        'cbxMsgDispWordWrap
        '
        Me.cbxMsgDispWordWrap.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cbxMsgDispWordWrap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxMsgDispWordWrap.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.cbxMsgDispWordWrap.Location = New System.Drawing.Point(281, 9)
        Me.cbxMsgDispWordWrap.Name = "cbxMsgDispWordWrap"
        Me.cbxMsgDispWordWrap.Size = New System.Drawing.Size(80, 16)
        Me.cbxMsgDispWordWrap.TabIndex = 12
        '
        'rtbMsgDisp
        '
        Me.rtbMsgDisp.BackColor = System.Drawing.Color.White
        Me.rtbMsgDisp.ContextMenu = Me.mniMainPopup
        Me.rtbMsgDisp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMsgDisp.ForeColor = System.Drawing.Color.Black
        Me.rtbMsgDisp.HideSelection = False
        Me.rtbMsgDisp.Location = New System.Drawing.Point(8, 26)
        Me.rtbMsgDisp.Name = "rtbMsgDisp"
        Me.rtbMsgDisp.ReadOnly = True
        Me.rtbMsgDisp.Size = New System.Drawing.Size(349, 282)
        Me.rtbMsgDisp.TabIndex = 15
        Me.rtbMsgDisp.TabStop = False
        Me.rtbMsgDisp.Text = ""
        '
        'tmrClock
        '
        Me.tmrClock.Enabled = True
        Me.tmrClock.Interval = 1000
        '
        'staMain
        '
        Me.staMain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.staMain.Location = New System.Drawing.Point(0, 531)
        Me.staMain.Name = "staMain"
        Me.staMain.Size = New System.Drawing.Size(792, 22)
        Me.staMain.TabIndex = 73
        '
        'tmrStatusLED
        '
        Me.tmrStatusLED.Interval = 25
        '
        'frmMessenger
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 553)
        Me.Controls.Add(Me.staMain)
        Me.Controls.Add(Me.panMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(535, 411)
        Me.Name = "frmMessenger"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panMain.ResumeLayout(False)
        Me.panButtons.ResumeLayout(False)
        Me.panSel.ResumeLayout(False)
        Me.panStatus.ResumeLayout(False)
        Me.gbxServerList.ResumeLayout(False)
        Me.panServerList.ResumeLayout(False)
        Me.gbxStatus.ResumeLayout(False)
        Me.panList.ResumeLayout(False)
        Me.gbxOnlineList.ResumeLayout(False)
        Me.gbxChatList.ResumeLayout(False)
        Me.panMsg.ResumeLayout(False)
        Me.gbxMsgInput.ResumeLayout(False)
        Me.gbxMsgDisp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
