<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAppLogin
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

    Friend WithEvents panLogin As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents labError As System.Windows.Forms.Label
    Friend WithEvents labPassHint As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents labAppPass As System.Windows.Forms.Label
    Friend WithEvents tbxAppPass As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAppLogin))
        Me.panLogin = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tbxAppPass = New System.Windows.Forms.TextBox()
        Me.labPassHint = New System.Windows.Forms.Label()
        Me.labError = New System.Windows.Forms.Label()
        Me.labAppPass = New System.Windows.Forms.Label()
        Me.panLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'panLogin
        '
        Me.panLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panLogin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panLogin.Controls.Add(Me.btnOK)
        Me.panLogin.Controls.Add(Me.btnCancel)
        Me.panLogin.Controls.Add(Me.tbxAppPass)
        Me.panLogin.Controls.Add(Me.labPassHint)
        Me.panLogin.Controls.Add(Me.labError)
        Me.panLogin.Controls.Add(Me.labAppPass)
        Me.panLogin.Location = New System.Drawing.Point(0, 0)
        Me.panLogin.Name = "panLogin"
        Me.panLogin.Size = New System.Drawing.Size(242, 92)
        Me.panLogin.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(179, 62)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(122, 62)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 3
        '
        'tbxAppPass
        '
        Me.tbxAppPass.AutoSize = False
        Me.tbxAppPass.BackColor = System.Drawing.Color.White
        Me.tbxAppPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxAppPass.ForeColor = System.Drawing.Color.Black
        Me.tbxAppPass.Location = New System.Drawing.Point(8, 22)
        Me.tbxAppPass.MaxLength = 100
        Me.tbxAppPass.Name = "tbxAppPass"
        Me.tbxAppPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxAppPass.Size = New System.Drawing.Size(223, 20)
        Me.tbxAppPass.TabIndex = 1
        Me.tbxAppPass.Text = ""
        Me.tbxAppPass.WordWrap = False
        '
        'labPassHint
        '
        Me.labPassHint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labPassHint.ForeColor = System.Drawing.Color.Green
        Me.labPassHint.Location = New System.Drawing.Point(205, 6)
        Me.labPassHint.Name = "labPassHint"
        Me.labPassHint.Size = New System.Drawing.Size(33, 16)
        Me.labPassHint.TabIndex = 4
        Me.labPassHint.UseMnemonic = False
        Me.labPassHint.Visible = False
        '
        'labError
        '
        Me.labError.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labError.ForeColor = System.Drawing.Color.Red
        Me.labError.Location = New System.Drawing.Point(5, 44)
        Me.labError.Name = "labError"
        Me.labError.Size = New System.Drawing.Size(228, 16)
        Me.labError.TabIndex = 5
        Me.labError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labError.UseMnemonic = False
        '
        'labAppPass
        '
        Me.labAppPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labAppPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAppPass.ForeColor = System.Drawing.Color.Black
        Me.labAppPass.Location = New System.Drawing.Point(7, 6)
        Me.labAppPass.Name = "labAppPass"
        Me.labAppPass.Size = New System.Drawing.Size(160, 16)
        Me.labAppPass.TabIndex = 5
        Me.labAppPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labAppPass.UseMnemonic = False
        '
        'frmAppLogin
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(242, 92)
        Me.Controls.Add(Me.panLogin)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAppLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panLogin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
