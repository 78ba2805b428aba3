Partial Class frmConnectionList
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend imgLED As New System.Windows.Forms.ImageList
    Private btn52x20 As New System.Windows.Forms.ImageList
    Private btn58x20 As New System.Windows.Forms.ImageList
    Private btn114x20 As New System.Windows.Forms.ImageList
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents labConnectionList As System.Windows.Forms.Label
    Friend WithEvents panCloseConnection As System.Windows.Forms.Panel
    Friend WithEvents btnCloseConnection As System.Windows.Forms.Button
    Friend WithEvents lvwConList As System.Windows.Forms.ListView
    Friend WithEvents labListCount As System.Windows.Forms.Label
    Friend WithEvents labConListCount As System.Windows.Forms.Label
    Friend WithEvents labSelectCount As System.Windows.Forms.Label
    Friend WithEvents labConListSelect As System.Windows.Forms.Label
    Friend WithEvents btnListSelectAll As System.Windows.Forms.Button
    Friend WithEvents mnuConListPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mniConListAddToAccept As System.Windows.Forms.MenuItem
    Friend WithEvents mniConListAddToRefuse As System.Windows.Forms.MenuItem
    Friend WithEvents picStatusLED As System.Windows.Forms.PictureBox
    Friend WithEvents tmrStatusLED As System.Windows.Forms.Timer
    Friend WithEvents labNote As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConnectionList))
        Me.panCloseConnection = New System.Windows.Forms.Panel
        Me.labNote = New System.Windows.Forms.Label
        Me.picStatusLED = New System.Windows.Forms.PictureBox
        Me.btnListSelectAll = New System.Windows.Forms.Button
        Me.labSelectCount = New System.Windows.Forms.Label
        Me.labConListSelect = New System.Windows.Forms.Label
        Me.labListCount = New System.Windows.Forms.Label
        Me.labConListCount = New System.Windows.Forms.Label
        Me.labConnectionList = New System.Windows.Forms.Label
        Me.btnCloseConnection = New System.Windows.Forms.Button
        Me.lvwConList = New System.Windows.Forms.ListView
        Me.mnuConListPopup = New System.Windows.Forms.ContextMenu
        Me.mniConListAddToAccept = New System.Windows.Forms.MenuItem
        Me.mniConListAddToRefuse = New System.Windows.Forms.MenuItem
        Me.btnOK = New System.Windows.Forms.Button
        Me.tmrStatusLED = New System.Windows.Forms.Timer(Me.components)
        Me.panCloseConnection.SuspendLayout()
        Me.SuspendLayout()
        '
        'panCloseConnection
        '
        Me.panCloseConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panCloseConnection.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panCloseConnection.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panCloseConnection.Controls.Add(Me.labNote)
        Me.panCloseConnection.Controls.Add(Me.picStatusLED)
        Me.panCloseConnection.Controls.Add(Me.btnListSelectAll)
        Me.panCloseConnection.Controls.Add(Me.labSelectCount)
        Me.panCloseConnection.Controls.Add(Me.labConListSelect)
        Me.panCloseConnection.Controls.Add(Me.labListCount)
        Me.panCloseConnection.Controls.Add(Me.labConListCount)
        Me.panCloseConnection.Controls.Add(Me.labConnectionList)
        Me.panCloseConnection.Controls.Add(Me.btnCloseConnection)
        Me.panCloseConnection.Controls.Add(Me.lvwConList)
        Me.panCloseConnection.Controls.Add(Me.btnOK)
        Me.panCloseConnection.Location = New System.Drawing.Point(0, 0)
        Me.panCloseConnection.Name = "panCloseConnection"
        Me.panCloseConnection.Size = New System.Drawing.Size(434, 268)
        Me.panCloseConnection.TabIndex = 7
        '
        'labNote
        '
        Me.labNote.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labNote.ForeColor = System.Drawing.Color.Blue
        Me.labNote.Location = New System.Drawing.Point(126, 238)
        Me.labNote.Name = "labNote"
        Me.labNote.Size = New System.Drawing.Size(110, 16)
        Me.labNote.TabIndex = 27
        Me.labNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labNote.UseMnemonic = False
        '
        'picStatusLED
        '
        Me.picStatusLED.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picStatusLED.Image = CType(resources.GetObject("picStatusLED.Image"), System.Drawing.Image)
        Me.picStatusLED.Location = New System.Drawing.Point(8, 228)
        Me.picStatusLED.Name = "picStatusLED"
        Me.picStatusLED.Size = New System.Drawing.Size(15, 6)
        Me.picStatusLED.TabIndex = 26
        Me.picStatusLED.TabStop = False
        '
        'btnListSelectAll
        '
        Me.btnListSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnListSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnListSelectAll.Enabled = False
        Me.btnListSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnListSelectAll.Location = New System.Drawing.Point(246, 236)
        Me.btnListSelectAll.Name = "btnListSelectAll"
        Me.btnListSelectAll.Size = New System.Drawing.Size(59, 20)
        Me.btnListSelectAll.TabIndex = 6
        '
        'labSelectCount
        '
        Me.labSelectCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labSelectCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSelectCount.ForeColor = System.Drawing.Color.Green
        Me.labSelectCount.Location = New System.Drawing.Point(393, 10)
        Me.labSelectCount.Name = "labSelectCount"
        Me.labSelectCount.Size = New System.Drawing.Size(32, 16)
        Me.labSelectCount.TabIndex = 7
        Me.labSelectCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labSelectCount.UseMnemonic = False
        '
        'labConListSelect
        '
        Me.labConListSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labConListSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labConListSelect.ForeColor = System.Drawing.Color.Blue
        Me.labConListSelect.Location = New System.Drawing.Point(327, 10)
        Me.labConListSelect.Name = "labConListSelect"
        Me.labConListSelect.Size = New System.Drawing.Size(64, 16)
        Me.labConListSelect.TabIndex = 7
        Me.labConListSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.labConListSelect.UseMnemonic = False
        '
        'labListCount
        '
        Me.labListCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labListCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labListCount.ForeColor = System.Drawing.Color.Green
        Me.labListCount.Location = New System.Drawing.Point(299, 10)
        Me.labListCount.Name = "labListCount"
        Me.labListCount.Size = New System.Drawing.Size(32, 16)
        Me.labListCount.TabIndex = 7
        Me.labListCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labListCount.UseMnemonic = False
        '
        'labConListCount
        '
        Me.labConListCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labConListCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labConListCount.ForeColor = System.Drawing.Color.Blue
        Me.labConListCount.Location = New System.Drawing.Point(233, 10)
        Me.labConListCount.Name = "labConListCount"
        Me.labConListCount.Size = New System.Drawing.Size(64, 16)
        Me.labConListCount.TabIndex = 7
        Me.labConListCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.labConListCount.UseMnemonic = False
        '
        'labConnectionList
        '
        Me.labConnectionList.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labConnectionList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labConnectionList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labConnectionList.ForeColor = System.Drawing.Color.White
        Me.labConnectionList.Location = New System.Drawing.Point(8, 8)
        Me.labConnectionList.Name = "labConnectionList"
        Me.labConnectionList.Size = New System.Drawing.Size(217, 21)
        Me.labConnectionList.TabIndex = 7
        Me.labConnectionList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCloseConnection
        '
        Me.btnCloseConnection.BackColor = System.Drawing.SystemColors.Control
        Me.btnCloseConnection.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCloseConnection.Enabled = False
        Me.btnCloseConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseConnection.Location = New System.Drawing.Point(8, 236)
        Me.btnCloseConnection.Name = "btnCloseConnection"
        Me.btnCloseConnection.Size = New System.Drawing.Size(113, 20)
        Me.btnCloseConnection.TabIndex = 1
        '
        'lvwConList
        '
        Me.lvwConList.AllowColumnReorder = True
        Me.lvwConList.AutoArrange = False
        Me.lvwConList.BackColor = System.Drawing.Color.White
        Me.lvwConList.ContextMenu = Me.mnuConListPopup
        Me.lvwConList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwConList.ForeColor = System.Drawing.Color.Black
        Me.lvwConList.FullRowSelect = True
        Me.lvwConList.HideSelection = False
        Me.lvwConList.LabelWrap = False
        Me.lvwConList.Location = New System.Drawing.Point(8, 38)
        Me.lvwConList.Name = "lvwConList"
        Me.lvwConList.Size = New System.Drawing.Size(414, 188)
        Me.lvwConList.TabIndex = 2
        Me.lvwConList.View = System.Windows.Forms.View.Details
        '
        'mnuConListPopup
        '
        Me.mnuConListPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniConListAddToAccept, Me.mniConListAddToRefuse})
        '
        'mniConListAddToAccept
        '
        Me.mniConListAddToAccept.Index = 0
        Me.mniConListAddToAccept.Text = "Add To Accept-Only List"
        '
        'mniConListAddToRefuse
        '
        Me.mniConListAddToRefuse.Index = 1
        Me.mniConListAddToRefuse.Text = "Add To Lock-Out List"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Location = New System.Drawing.Point(370, 236)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 0
        '
        'tmrStatusLED
        '
        Me.tmrStatusLED.Interval = 25
        '
        'frmConnectionList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(434, 268)
        Me.Controls.Add(Me.panCloseConnection)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(442, 192)
        Me.Name = "frmConnectionList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panCloseConnection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
