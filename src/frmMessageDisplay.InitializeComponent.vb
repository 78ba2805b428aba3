Partial Friend Class frmMessageDisplay
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

	<DebuggerStepThrough()>
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		Dim resources As New System.Resources.ResourceManager(GetType(frmMessageDisplay))
		Me.panMsgDisp = New System.Windows.Forms.Panel()
		Me.labSim = New System.Windows.Forms.Label()
		Me.panListSelection = New System.Windows.Forms.Panel()
		Me.gbxReply = New System.Windows.Forms.GroupBox()
		Me.cbxReplyWordWrap = New System.Windows.Forms.CheckBox()
		Me.rtbReply = New System.Windows.Forms.RichTextBox()
		Me.mnuEditPopup = New System.Windows.Forms.ContextMenu()
		Me.mniEditUndo = New System.Windows.Forms.MenuItem()
		Me.mniEditRedo = New System.Windows.Forms.MenuItem()
		Me.mniEditSeparator1 = New System.Windows.Forms.MenuItem()
		Me.mniEditCut = New System.Windows.Forms.MenuItem()
		Me.mniEditCopy = New System.Windows.Forms.MenuItem()
		Me.mniEditPaste = New System.Windows.Forms.MenuItem()
		Me.mniEditDelete = New System.Windows.Forms.MenuItem()
		Me.mniEditSeparator2 = New System.Windows.Forms.MenuItem()
		Me.mniEditSelectAll = New System.Windows.Forms.MenuItem()
		Me.panSelection = New System.Windows.Forms.Panel()
		Me.gbxSenderList = New System.Windows.Forms.GroupBox()
		Me.btnSelectAll = New System.Windows.Forms.Button()
		Me.lvwSenderList = New System.Windows.Forms.ListView()
		Me.mnuListPopup = New System.Windows.Forms.ContextMenu()
		Me.mniListAddToAccept = New System.Windows.Forms.MenuItem()
		Me.mniListAddToRefuse = New System.Windows.Forms.MenuItem()
		Me.mniListSeparator1 = New System.Windows.Forms.MenuItem()
		Me.mniListCopy = New System.Windows.Forms.MenuItem()
		Me.mniListSeparator2 = New System.Windows.Forms.MenuItem()
		Me.mniListSaveAs = New System.Windows.Forms.MenuItem()
		Me.gbxMsgDisp = New System.Windows.Forms.GroupBox()
		Me.cbxMsgDispWordWrap = New System.Windows.Forms.CheckBox()
		Me.rtbMsgDisp = New System.Windows.Forms.RichTextBox()
		Me.mniMainPopup = New System.Windows.Forms.ContextMenu()
		Me.mniMainSelectAll = New System.Windows.Forms.MenuItem()
		Me.mniMainSeparator1 = New System.Windows.Forms.MenuItem()
		Me.mniMainCopy = New System.Windows.Forms.MenuItem()
		Me.mniMainSeparator2 = New System.Windows.Forms.MenuItem()
		Me.mniMainSaveAs = New System.Windows.Forms.MenuItem()
		Me.btnReply = New System.Windows.Forms.Button()
		Me.btnClose = New System.Windows.Forms.Button()
		Me.tmrMain = New System.Windows.Forms.Timer(components)
		Me.panMsgDisp.SuspendLayout()
		Me.panListSelection.SuspendLayout()
		Me.gbxReply.SuspendLayout()
		Me.panSelection.SuspendLayout()
		Me.gbxSenderList.SuspendLayout()
		Me.gbxMsgDisp.SuspendLayout()
		Me.SuspendLayout()
		'
		'panMsgDisp
		'
		Me.panMsgDisp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.panMsgDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.panMsgDisp.Controls.Add(Me.labSim)
		Me.panMsgDisp.Controls.Add(Me.panListSelection)
		Me.panMsgDisp.Controls.Add(Me.btnReply)
		Me.panMsgDisp.Controls.Add(Me.btnClose)
		Me.panMsgDisp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.panMsgDisp.Location = New System.Drawing.Point(0, 0)
		Me.panMsgDisp.Name = "panMsgDisp"
		Me.panMsgDisp.Size = New System.Drawing.Size(506, 372)
		Me.panMsgDisp.TabIndex = 8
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
		Me.labSim.TabIndex = 9
		Me.labSim.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.labSim.UseMnemonic = False
		'
		'panListSelection
		'
		Me.panListSelection.Controls.Add(Me.gbxReply)
		Me.panListSelection.Controls.Add(Me.panSelection)
		Me.panListSelection.Cursor = System.Windows.Forms.Cursors.HSplit
		Me.panListSelection.Location = New System.Drawing.Point(8, 32)
		Me.panListSelection.Name = "panListSelection"
		Me.panListSelection.Size = New System.Drawing.Size(488, 301)
		Me.panListSelection.TabIndex = 28
		'
		'gbxReply
		'
		Me.gbxReply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.gbxReply.Controls.Add(Me.cbxReplyWordWrap)
		Me.gbxReply.Controls.Add(Me.rtbReply)
		Me.gbxReply.Cursor = System.Windows.Forms.Cursors.Default
		Me.gbxReply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.gbxReply.ForeColor = System.Drawing.Color.Black
		Me.gbxReply.Location = New System.Drawing.Point(0, 161)
		Me.gbxReply.Name = "gbxReply"
		Me.gbxReply.Size = New System.Drawing.Size(488, 140)
		Me.gbxReply.TabIndex = 12
		Me.gbxReply.TabStop = False
		'
		'cbxReplyWordWrap
		'
		Me.cbxReplyWordWrap.Cursor = System.Windows.Forms.Cursors.Hand
		Me.cbxReplyWordWrap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbxReplyWordWrap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.cbxReplyWordWrap.Location = New System.Drawing.Point(401, 9)
		Me.cbxReplyWordWrap.Name = "cbxReplyWordWrap"
		Me.cbxReplyWordWrap.Size = New System.Drawing.Size(80, 16)
		Me.cbxReplyWordWrap.TabIndex = 7
		'
		'rtbReply
		'
		Me.rtbReply.AcceptsTab = True
		Me.rtbReply.BackColor = System.Drawing.Color.White
		Me.rtbReply.ContextMenu = Me.mnuEditPopup
		Me.rtbReply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rtbReply.ForeColor = System.Drawing.Color.Black
		Me.rtbReply.Location = New System.Drawing.Point(8, 26)
		Me.rtbReply.Name = "rtbReply"
		Me.rtbReply.Size = New System.Drawing.Size(471, 104)
		Me.rtbReply.TabIndex = 1
		Me.rtbReply.Text = ""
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
		'panSelection
		'
		Me.panSelection.Controls.Add(Me.gbxSenderList)
		Me.panSelection.Controls.Add(Me.gbxMsgDisp)
		Me.panSelection.Cursor = System.Windows.Forms.Cursors.VSplit
		Me.panSelection.Location = New System.Drawing.Point(0, 0)
		Me.panSelection.Name = "panSelection"
		Me.panSelection.Size = New System.Drawing.Size(488, 158)
		Me.panSelection.TabIndex = 11
		'
		'gbxSenderList
		'
		Me.gbxSenderList.Controls.Add(Me.btnSelectAll)
		Me.gbxSenderList.Controls.Add(Me.lvwSenderList)
		Me.gbxSenderList.Cursor = System.Windows.Forms.Cursors.Default
		Me.gbxSenderList.ForeColor = System.Drawing.Color.Black
		Me.gbxSenderList.Location = New System.Drawing.Point(0, 0)
		Me.gbxSenderList.Name = "gbxSenderList"
		Me.gbxSenderList.Size = New System.Drawing.Size(240, 158)
		Me.gbxSenderList.TabIndex = 10
		Me.gbxSenderList.TabStop = False
		'
		'btnSelectAll
		'
		Me.btnSelectAll.BackColor = System.Drawing.SystemColors.Control
		Me.btnSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
		Me.btnSelectAll.Enabled = False
		Me.btnSelectAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnSelectAll.Location = New System.Drawing.Point(8, 129)
		Me.btnSelectAll.Name = "btnSelectAll"
		Me.btnSelectAll.Size = New System.Drawing.Size(59, 20)
		Me.btnSelectAll.TabIndex = 4
		'
		'lvwSenderList
		'
		Me.lvwSenderList.AllowColumnReorder = True
		Me.lvwSenderList.AutoArrange = False
		Me.lvwSenderList.BackColor = System.Drawing.Color.White
		Me.lvwSenderList.ContextMenu = Me.mnuListPopup
		Me.lvwSenderList.Cursor = System.Windows.Forms.Cursors.Hand
		Me.lvwSenderList.ForeColor = System.Drawing.Color.Black
		Me.lvwSenderList.FullRowSelect = True
		Me.lvwSenderList.HideSelection = False
		Me.lvwSenderList.LabelWrap = False
		Me.lvwSenderList.Location = New System.Drawing.Point(8, 26)
		Me.lvwSenderList.Name = "lvwSenderList"
		Me.lvwSenderList.Size = New System.Drawing.Size(223, 96)
		Me.lvwSenderList.TabIndex = 2
		Me.lvwSenderList.View = System.Windows.Forms.View.Details
		'
		'mnuListPopup
		'
		Me.mnuListPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniListAddToAccept, Me.mniListAddToRefuse, Me.mniListSeparator1, Me.mniListCopy, Me.mniListSeparator2, Me.mniListSaveAs})
		'
		'mniListAddToAccept
		'
		Me.mniListAddToAccept.Index = 0
		Me.mniListAddToAccept.Text = "Add To Accept-Only List"
		'
		'mniListAddToRefuse
		'
		Me.mniListAddToRefuse.Index = 1
		Me.mniListAddToRefuse.Text = "Add To Lock-Out List"
		'
		'mniListSeparator1
		'
		Me.mniListSeparator1.Index = 2
		Me.mniListSeparator1.Text = "-"
		'
		'mniListCopy
		'
		Me.mniListCopy.Index = 3
		Me.mniListCopy.Text = "Copy Selection Data"
		'
		'mniListSeparator2
		'
		Me.mniListSeparator2.Index = 4
		Me.mniListSeparator2.Text = "-"
		'
		'mniListSaveAs
		'
		Me.mniListSaveAs.Index = 5
		Me.mniListSaveAs.Text = "Save Selection Data As..."
		'
		'gbxMsgDisp
		'
		Me.gbxMsgDisp.Controls.Add(Me.cbxMsgDispWordWrap)
		Me.gbxMsgDisp.Controls.Add(Me.rtbMsgDisp)
		Me.gbxMsgDisp.Cursor = System.Windows.Forms.Cursors.Default
		Me.gbxMsgDisp.ForeColor = System.Drawing.Color.Black
		Me.gbxMsgDisp.Location = New System.Drawing.Point(248, 0)
		Me.gbxMsgDisp.Name = "gbxMsgDisp"
		Me.gbxMsgDisp.Size = New System.Drawing.Size(240, 158)
		Me.gbxMsgDisp.TabIndex = 11
		Me.gbxMsgDisp.TabStop = False
		'
		'cbxMsgDispWordWrap
		'
		Me.cbxMsgDispWordWrap.Cursor = System.Windows.Forms.Cursors.Hand
		Me.cbxMsgDispWordWrap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbxMsgDispWordWrap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.cbxMsgDispWordWrap.Location = New System.Drawing.Point(153, 9)
		Me.cbxMsgDispWordWrap.Name = "cbxMsgDispWordWrap"
		Me.cbxMsgDispWordWrap.Size = New System.Drawing.Size(80, 16)
		Me.cbxMsgDispWordWrap.TabIndex = 5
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
		Me.rtbMsgDisp.Size = New System.Drawing.Size(223, 121)
		Me.rtbMsgDisp.TabIndex = 6
		Me.rtbMsgDisp.TabStop = False
		Me.rtbMsgDisp.Text = ""
		'
		'mniMainPopup
		'
		Me.mniMainPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniMainSelectAll, Me.mniMainSeparator1, Me.mniMainCopy, Me.mniMainSeparator2, Me.mniMainSaveAs})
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
		'mniMainSeparator2
		'
		Me.mniMainSeparator2.Index = 3
		Me.mniMainSeparator2.Text = "-"
		'
		'mniMainSaveAs
		'
		Me.mniMainSaveAs.Index = 4
		Me.mniMainSaveAs.Text = "Save As..."
		'
		'btnReply
		'
		Me.btnReply.BackColor = System.Drawing.SystemColors.Control
		Me.btnReply.Cursor = System.Windows.Forms.Cursors.Hand
		Me.btnReply.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnReply.Location = New System.Drawing.Point(226, 341)
		Me.btnReply.Name = "btnReply"
		Me.btnReply.Size = New System.Drawing.Size(53, 20)
		Me.btnReply.TabIndex = 3
		'
		'btnClose
		'
		Me.btnClose.BackColor = System.Drawing.SystemColors.Control
		Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
		Me.btnClose.Location = New System.Drawing.Point(442, 341)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(53, 20)
		Me.btnClose.TabIndex = 0
		'
		'tmrMain
		'
		Me.tmrMain.Enabled = True
		'
		'frmMessageDisplay
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(506, 371)
		Me.Controls.Add(Me.panMsgDisp)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(290, 240)
		Me.Name = "frmMessageDisplay"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.panMsgDisp.ResumeLayout(False)
		Me.panListSelection.ResumeLayout(False)
		Me.gbxReply.ResumeLayout(False)
		Me.panSelection.ResumeLayout(False)
		Me.gbxSenderList.ResumeLayout(False)
		Me.gbxMsgDisp.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
