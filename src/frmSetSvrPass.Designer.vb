Partial Friend Class frmSetSvrPass
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents tbxNewSvrPass As System.Windows.Forms.TextBox
	Friend WithEvents labNewSvrPass As System.Windows.Forms.Label
	Friend WithEvents labCurrentSvrPass As System.Windows.Forms.Label
	Friend WithEvents tbxCurrentSvrPass As System.Windows.Forms.TextBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetSvrPass))
        Me.tbxNewSvrPass = New System.Windows.Forms.TextBox
        Me.labNewSvrPass = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.labCurrentSvrPass = New System.Windows.Forms.Label
        Me.tbxCurrentSvrPass = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tbxNewSvrPass
        '
        Me.tbxNewSvrPass.AutoSize = False
        Me.tbxNewSvrPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxNewSvrPass.Location = New System.Drawing.Point(8, 63)
        Me.tbxNewSvrPass.MaxLength = 100
        Me.tbxNewSvrPass.Name = "tbxNewSvrPass"
        Me.tbxNewSvrPass.Size = New System.Drawing.Size(227, 20)
        Me.tbxNewSvrPass.TabIndex = 0
        Me.tbxNewSvrPass.Text = ""
        Me.tbxNewSvrPass.WordWrap = False
        '
        'labNewSvrPass
        '
        Me.labNewSvrPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labNewSvrPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labNewSvrPass.ForeColor = System.Drawing.Color.Blue
        Me.labNewSvrPass.Location = New System.Drawing.Point(8, 48)
        Me.labNewSvrPass.Name = "labNewSvrPass"
        Me.labNewSvrPass.Size = New System.Drawing.Size(226, 14)
        Me.labNewSvrPass.TabIndex = 5
        Me.labNewSvrPass.UseMnemonic = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(127, 92)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(52, 19)
        Me.btnCancel.TabIndex = 2
        '
        'labCurrentSvrPass
        '
        Me.labCurrentSvrPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labCurrentSvrPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labCurrentSvrPass.ForeColor = System.Drawing.Color.Blue
        Me.labCurrentSvrPass.Location = New System.Drawing.Point(8, 8)
        Me.labCurrentSvrPass.Name = "labCurrentSvrPass"
        Me.labCurrentSvrPass.Size = New System.Drawing.Size(226, 14)
        Me.labCurrentSvrPass.TabIndex = 3
        Me.labCurrentSvrPass.UseMnemonic = False
        '
        'tbxCurrentSvrPass
        '
        Me.tbxCurrentSvrPass.AutoSize = False
        Me.tbxCurrentSvrPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.tbxCurrentSvrPass.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbxCurrentSvrPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxCurrentSvrPass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbxCurrentSvrPass.Location = New System.Drawing.Point(8, 23)
        Me.tbxCurrentSvrPass.MaxLength = 100
        Me.tbxCurrentSvrPass.Name = "tbxCurrentSvrPass"
        Me.tbxCurrentSvrPass.ReadOnly = True
        Me.tbxCurrentSvrPass.Size = New System.Drawing.Size(227, 20)
        Me.tbxCurrentSvrPass.TabIndex = 4
        Me.tbxCurrentSvrPass.TabStop = False
        Me.tbxCurrentSvrPass.Text = ""
        Me.tbxCurrentSvrPass.WordWrap = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(183, 92)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(52, 19)
        Me.btnOK.TabIndex = 1
        '
        'frmSetSvrPass
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(244, 119)
        Me.ControlBox = False
        Me.Controls.Add(Me.tbxNewSvrPass)
        Me.Controls.Add(Me.labNewSvrPass)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.labCurrentSvrPass)
        Me.Controls.Add(Me.tbxCurrentSvrPass)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetSvrPass"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "*"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
