Partial Friend Class frmSetAppPass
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
    Friend WithEvents labError As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tbxAppPass As System.Windows.Forms.TextBox
    Friend WithEvents labInstruction As System.Windows.Forms.Label
    Friend WithEvents labAppPass As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tbxConfirm As System.Windows.Forms.TextBox
    Friend WithEvents labConfirm As System.Windows.Forms.Label
    Friend WithEvents labPassHint As System.Windows.Forms.Label
    Friend WithEvents tbxPassHint As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetAppPass))
        Me.labError = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.tbxAppPass = New System.Windows.Forms.TextBox
        Me.labInstruction = New System.Windows.Forms.Label
        Me.labAppPass = New System.Windows.Forms.Label
        Me.labConfirm = New System.Windows.Forms.Label
        Me.tbxConfirm = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.labPassHint = New System.Windows.Forms.Label
        Me.tbxPassHint = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'labError
        '
        Me.labError.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labError.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labError.ForeColor = System.Drawing.Color.Red
        Me.labError.Location = New System.Drawing.Point(3, 162)
        Me.labError.Name = "labError"
        Me.labError.Size = New System.Drawing.Size(231, 14)
        Me.labError.TabIndex = 7
        Me.labError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labError.UseMnemonic = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(184, 179)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(52, 19)
        Me.btnOK.TabIndex = 3
        '
        'tbxAppPass
        '
        Me.tbxAppPass.AutoSize = False
        Me.tbxAppPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxAppPass.Location = New System.Drawing.Point(8, 55)
        Me.tbxAppPass.MaxLength = 100
        Me.tbxAppPass.Name = "tbxAppPass"
        Me.tbxAppPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxAppPass.Size = New System.Drawing.Size(227, 20)
        Me.tbxAppPass.TabIndex = 0
        Me.tbxAppPass.Text = ""
        Me.tbxAppPass.WordWrap = False
        '
        'labInstruction
        '
        Me.labInstruction.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labInstruction.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labInstruction.ForeColor = System.Drawing.Color.Black
        Me.labInstruction.Location = New System.Drawing.Point(8, 8)
        Me.labInstruction.Name = "labInstruction"
        Me.labInstruction.Size = New System.Drawing.Size(226, 27)
        Me.labInstruction.TabIndex = 4
        Me.labInstruction.UseMnemonic = False
        '
        'labAppPass
        '
        Me.labAppPass.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labAppPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAppPass.ForeColor = System.Drawing.Color.Blue
        Me.labAppPass.Location = New System.Drawing.Point(8, 40)
        Me.labAppPass.Name = "labAppPass"
        Me.labAppPass.Size = New System.Drawing.Size(226, 14)
        Me.labAppPass.TabIndex = 5
        Me.labAppPass.UseMnemonic = False
        '
        'labConfirm
        '
        Me.labConfirm.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labConfirm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labConfirm.ForeColor = System.Drawing.Color.Blue
        Me.labConfirm.Location = New System.Drawing.Point(8, 80)
        Me.labConfirm.Name = "labConfirm"
        Me.labConfirm.Size = New System.Drawing.Size(226, 14)
        Me.labConfirm.TabIndex = 6
        Me.labConfirm.UseMnemonic = False
        '
        'tbxConfirm
        '
        Me.tbxConfirm.AutoSize = False
        Me.tbxConfirm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxConfirm.Location = New System.Drawing.Point(8, 95)
        Me.tbxConfirm.MaxLength = 100
        Me.tbxConfirm.Name = "tbxConfirm"
        Me.tbxConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxConfirm.Size = New System.Drawing.Size(227, 20)
        Me.tbxConfirm.TabIndex = 1
        Me.tbxConfirm.Text = ""
        Me.tbxConfirm.WordWrap = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(127, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(52, 19)
        Me.btnCancel.TabIndex = 2
        '
        'labPassHint
        '
        Me.labPassHint.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labPassHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPassHint.ForeColor = System.Drawing.Color.Blue
        Me.labPassHint.Location = New System.Drawing.Point(8, 120)
        Me.labPassHint.Name = "labPassHint"
        Me.labPassHint.Size = New System.Drawing.Size(226, 14)
        Me.labPassHint.TabIndex = 8
        Me.labPassHint.UseMnemonic = False
        '
        'tbxPassHint
        '
        Me.tbxPassHint.AutoSize = False
        Me.tbxPassHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxPassHint.Location = New System.Drawing.Point(8, 135)
        Me.tbxPassHint.MaxLength = 40
        Me.tbxPassHint.Name = "tbxPassHint"
        Me.tbxPassHint.Size = New System.Drawing.Size(227, 20)
        Me.tbxPassHint.TabIndex = 9
        Me.tbxPassHint.Text = ""
        Me.tbxPassHint.WordWrap = False
        '
        'frmSetAppPass
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(244, 206)
        Me.ControlBox = False
        Me.Controls.Add(Me.tbxPassHint)
        Me.Controls.Add(Me.tbxConfirm)
        Me.Controls.Add(Me.tbxAppPass)
        Me.Controls.Add(Me.labPassHint)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.labConfirm)
        Me.Controls.Add(Me.labAppPass)
        Me.Controls.Add(Me.labError)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.labInstruction)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetAppPass"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "*"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
