Partial Friend Class frmSetDispLimit
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If (Not components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
    Friend WithEvents panSetDispLimit As System.Windows.Forms.Panel
    Friend WithEvents gbxSetDispLimit As System.Windows.Forms.GroupBox
    Friend WithEvents tbrSetDispLimit As System.Windows.Forms.TrackBar
    Friend WithEvents labSetDispLimit As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetDispLimit))
        Me.panSetDispLimit = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbxSetDispLimit = New System.Windows.Forms.GroupBox()
        Me.labSetDispLimit = New System.Windows.Forms.Label()
        Me.tbrSetDispLimit = New System.Windows.Forms.TrackBar()
        Me.panSetDispLimit.SuspendLayout()
        Me.gbxSetDispLimit.SuspendLayout()
        CType(Me.tbrSetDispLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panSetDispLimit
        '
        Me.panSetDispLimit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panSetDispLimit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panSetDispLimit.Controls.Add(Me.btnOK)
        Me.panSetDispLimit.Controls.Add(Me.btnCancel)
        Me.panSetDispLimit.Controls.Add(Me.gbxSetDispLimit)
        Me.panSetDispLimit.Location = New System.Drawing.Point(0, 0)
        Me.panSetDispLimit.Name = "panSetDispLimit"
        Me.panSetDispLimit.Size = New System.Drawing.Size(269, 132)
        Me.panSetDispLimit.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(204, 101)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 27
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(146, 101)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 28
        '
        'gbxSetDispLimit
        '
        Me.gbxSetDispLimit.Controls.Add(Me.labSetDispLimit)
        Me.gbxSetDispLimit.Controls.Add(Me.tbrSetDispLimit)
        Me.gbxSetDispLimit.Location = New System.Drawing.Point(8, 8)
        Me.gbxSetDispLimit.Name = "gbxSetDispLimit"
        Me.gbxSetDispLimit.Size = New System.Drawing.Size(250, 84)
        Me.gbxSetDispLimit.TabIndex = 25
        Me.gbxSetDispLimit.TabStop = False
        '
        'labSetDispLimit
        '
        Me.labSetDispLimit.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labSetDispLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSetDispLimit.ForeColor = System.Drawing.Color.Black
        Me.labSetDispLimit.Location = New System.Drawing.Point(8, 17)
        Me.labSetDispLimit.Name = "labSetDispLimit"
        Me.labSetDispLimit.Size = New System.Drawing.Size(233, 16)
        Me.labSetDispLimit.TabIndex = 23
        Me.labSetDispLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labSetDispLimit.UseMnemonic = False
        '
        'tbrSetDispLimit
        '
        Me.tbrSetDispLimit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tbrSetDispLimit.LargeChange = 1
        Me.tbrSetDispLimit.Location = New System.Drawing.Point(25, 34)
        Me.tbrSetDispLimit.Maximum = 6
        Me.tbrSetDispLimit.Minimum = 1
        Me.tbrSetDispLimit.Name = "tbrSetDispLimit"
        Me.tbrSetDispLimit.Size = New System.Drawing.Size(200, 45)
        Me.tbrSetDispLimit.TabIndex = 0
        Me.tbrSetDispLimit.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tbrSetDispLimit.Value = 1
        '
        'frmSetDispLimit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(269, 132)
        Me.Controls.Add(Me.panSetDispLimit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetDispLimit"
        Me.ShowInTaskbar = False
        Me.panSetDispLimit.ResumeLayout(False)
        Me.gbxSetDispLimit.ResumeLayout(False)
        CType(Me.tbrSetDispLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
