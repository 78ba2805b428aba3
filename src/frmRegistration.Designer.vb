Partial Class frmRegistration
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

    Friend WithEvents panReg As System.Windows.Forms.Panel
    Friend WithEvents rtbRegNote As System.Windows.Forms.RichTextBox
    Friend WithEvents labRegError As System.Windows.Forms.Label
    Friend WithEvents labRegKey As System.Windows.Forms.Label
    Friend WithEvents labRegCompany As System.Windows.Forms.Label
    Friend WithEvents labRegName As System.Windows.Forms.Label
    Friend WithEvents tbxRegKey4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegKey3 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegKey2 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegKey1 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegCompany As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegName As System.Windows.Forms.TextBox
    Friend WithEvents btnRegCancel As System.Windows.Forms.Button
    Friend WithEvents labReg As System.Windows.Forms.Label
    Friend WithEvents btnRegOK As System.Windows.Forms.Button
    Friend WithEvents tbxRegID As System.Windows.Forms.TextBox
    Friend WithEvents labRegID As System.Windows.Forms.Label
    Friend WithEvents lnkObnoVio As System.Windows.Forms.LinkLabel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRegistration))
        Me.panReg = New System.Windows.Forms.Panel
        Me.tbxRegID = New System.Windows.Forms.TextBox
        Me.labRegID = New System.Windows.Forms.Label
        Me.btnRegOK = New System.Windows.Forms.Button
        Me.btnRegCancel = New System.Windows.Forms.Button
        Me.tbxRegKey4 = New System.Windows.Forms.TextBox
        Me.tbxRegKey3 = New System.Windows.Forms.TextBox
        Me.tbxRegKey2 = New System.Windows.Forms.TextBox
        Me.tbxRegKey1 = New System.Windows.Forms.TextBox
        Me.tbxRegCompany = New System.Windows.Forms.TextBox
        Me.tbxRegName = New System.Windows.Forms.TextBox
        Me.rtbRegNote = New System.Windows.Forms.RichTextBox
        Me.lnkObnoVio = New System.Windows.Forms.LinkLabel
        Me.labRegError = New System.Windows.Forms.Label
        Me.labRegKey = New System.Windows.Forms.Label
        Me.labRegCompany = New System.Windows.Forms.Label
        Me.labRegName = New System.Windows.Forms.Label
        Me.labReg = New System.Windows.Forms.Label
        Me.panReg.SuspendLayout()
        Me.SuspendLayout()
        '
        'panReg
        '
        Me.panReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panReg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panReg.Controls.Add(Me.tbxRegID)
        Me.panReg.Controls.Add(Me.labRegID)
        Me.panReg.Controls.Add(Me.btnRegOK)
        Me.panReg.Controls.Add(Me.btnRegCancel)
        Me.panReg.Controls.Add(Me.tbxRegKey4)
        Me.panReg.Controls.Add(Me.tbxRegKey3)
        Me.panReg.Controls.Add(Me.tbxRegKey2)
        Me.panReg.Controls.Add(Me.tbxRegKey1)
        Me.panReg.Controls.Add(Me.tbxRegCompany)
        Me.panReg.Controls.Add(Me.tbxRegName)
        Me.panReg.Controls.Add(Me.rtbRegNote)
        Me.panReg.Controls.Add(Me.lnkObnoVio)
        Me.panReg.Controls.Add(Me.labRegError)
        Me.panReg.Controls.Add(Me.labRegKey)
        Me.panReg.Controls.Add(Me.labRegCompany)
        Me.panReg.Controls.Add(Me.labRegName)
        Me.panReg.Controls.Add(Me.labReg)
        Me.panReg.Location = New System.Drawing.Point(0, 0)
        Me.panReg.Name = "panReg"
        Me.panReg.Size = New System.Drawing.Size(286, 307)
        Me.panReg.TabIndex = 10
        '
        'tbxRegID
        '
        Me.tbxRegID.AutoSize = False
        Me.tbxRegID.BackColor = System.Drawing.Color.White
        Me.tbxRegID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegID.ForeColor = System.Drawing.Color.Black
        Me.tbxRegID.Location = New System.Drawing.Point(8, 188)
        Me.tbxRegID.MaxLength = 20
        Me.tbxRegID.Name = "tbxRegID"
        Me.tbxRegID.Size = New System.Drawing.Size(132, 21)
        Me.tbxRegID.TabIndex = 2
        Me.tbxRegID.Text = ""
        Me.tbxRegID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegID.WordWrap = False
        '
        'labRegID
        '
        Me.labRegID.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labRegID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegID.ForeColor = System.Drawing.Color.Black
        Me.labRegID.Location = New System.Drawing.Point(8, 174)
        Me.labRegID.Name = "labRegID"
        Me.labRegID.Size = New System.Drawing.Size(132, 14)
        Me.labRegID.TabIndex = 15
        Me.labRegID.UseMnemonic = False
        '
        'btnRegOK
        '
        Me.btnRegOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRegOK.Enabled = False
        Me.btnRegOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegOK.Location = New System.Drawing.Point(223, 277)
        Me.btnRegOK.Name = "btnRegOK"
        Me.btnRegOK.Size = New System.Drawing.Size(53, 20)
        Me.btnRegOK.TabIndex = 7
        '
        'btnRegCancel
        '
        Me.btnRegCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRegCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegCancel.Location = New System.Drawing.Point(166, 277)
        Me.btnRegCancel.Name = "btnRegCancel"
        Me.btnRegCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnRegCancel.TabIndex = 8
        '
        'tbxRegKey4
        '
        Me.tbxRegKey4.AutoSize = False
        Me.tbxRegKey4.BackColor = System.Drawing.Color.White
        Me.tbxRegKey4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey4.Location = New System.Drawing.Point(209, 227)
        Me.tbxRegKey4.MaxLength = 6
        Me.tbxRegKey4.Name = "tbxRegKey4"
        Me.tbxRegKey4.Size = New System.Drawing.Size(65, 20)
        Me.tbxRegKey4.TabIndex = 6
        Me.tbxRegKey4.Text = ""
        Me.tbxRegKey4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey4.WordWrap = False
        '
        'tbxRegKey3
        '
        Me.tbxRegKey3.AutoSize = False
        Me.tbxRegKey3.BackColor = System.Drawing.Color.White
        Me.tbxRegKey3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey3.Location = New System.Drawing.Point(142, 227)
        Me.tbxRegKey3.MaxLength = 6
        Me.tbxRegKey3.Name = "tbxRegKey3"
        Me.tbxRegKey3.Size = New System.Drawing.Size(65, 20)
        Me.tbxRegKey3.TabIndex = 5
        Me.tbxRegKey3.Text = ""
        Me.tbxRegKey3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey3.WordWrap = False
        '
        'tbxRegKey2
        '
        Me.tbxRegKey2.AutoSize = False
        Me.tbxRegKey2.BackColor = System.Drawing.Color.White
        Me.tbxRegKey2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey2.Location = New System.Drawing.Point(75, 227)
        Me.tbxRegKey2.MaxLength = 6
        Me.tbxRegKey2.Name = "tbxRegKey2"
        Me.tbxRegKey2.Size = New System.Drawing.Size(65, 20)
        Me.tbxRegKey2.TabIndex = 4
        Me.tbxRegKey2.Text = ""
        Me.tbxRegKey2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey2.WordWrap = False
        '
        'tbxRegKey1
        '
        Me.tbxRegKey1.AutoSize = False
        Me.tbxRegKey1.BackColor = System.Drawing.Color.White
        Me.tbxRegKey1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey1.Location = New System.Drawing.Point(8, 227)
        Me.tbxRegKey1.MaxLength = 6
        Me.tbxRegKey1.Name = "tbxRegKey1"
        Me.tbxRegKey1.Size = New System.Drawing.Size(65, 20)
        Me.tbxRegKey1.TabIndex = 3
        Me.tbxRegKey1.Text = ""
        Me.tbxRegKey1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey1.WordWrap = False
        '
        'tbxRegCompany
        '
        Me.tbxRegCompany.AutoSize = False
        Me.tbxRegCompany.BackColor = System.Drawing.Color.White
        Me.tbxRegCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegCompany.ForeColor = System.Drawing.Color.Black
        Me.tbxRegCompany.Location = New System.Drawing.Point(8, 149)
        Me.tbxRegCompany.MaxLength = 150
        Me.tbxRegCompany.Name = "tbxRegCompany"
        Me.tbxRegCompany.Size = New System.Drawing.Size(266, 21)
        Me.tbxRegCompany.TabIndex = 1
        Me.tbxRegCompany.Text = ""
        Me.tbxRegCompany.WordWrap = False
        '
        'tbxRegName
        '
        Me.tbxRegName.AutoSize = False
        Me.tbxRegName.BackColor = System.Drawing.Color.White
        Me.tbxRegName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegName.ForeColor = System.Drawing.Color.Black
        Me.tbxRegName.Location = New System.Drawing.Point(8, 109)
        Me.tbxRegName.MaxLength = 150
        Me.tbxRegName.Name = "tbxRegName"
        Me.tbxRegName.Size = New System.Drawing.Size(266, 21)
        Me.tbxRegName.TabIndex = 0
        Me.tbxRegName.Text = ""
        Me.tbxRegName.WordWrap = False
        '
        'rtbRegNote
        '
        Me.rtbRegNote.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rtbRegNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbRegNote.DetectUrls = False
        Me.rtbRegNote.ForeColor = System.Drawing.Color.White
        Me.rtbRegNote.Location = New System.Drawing.Point(8, 37)
        Me.rtbRegNote.Name = "rtbRegNote"
        Me.rtbRegNote.ReadOnly = True
        Me.rtbRegNote.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbRegNote.Size = New System.Drawing.Size(267, 48)
        Me.rtbRegNote.TabIndex = 12
        Me.rtbRegNote.TabStop = False
        Me.rtbRegNote.Text = ""
        '
        'lnkObnoVio
        '
        Me.lnkObnoVio.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lnkObnoVio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkObnoVio.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lnkObnoVio.Location = New System.Drawing.Point(9, 279)
        Me.lnkObnoVio.Name = "lnkObnoVio"
        Me.lnkObnoVio.Size = New System.Drawing.Size(100, 14)
        Me.lnkObnoVio.TabIndex = 9
        Me.lnkObnoVio.TabStop = True
        Me.lnkObnoVio.Text = "www.vendor.example"
        Me.lnkObnoVio.VisitedLinkColor = System.Drawing.Color.Purple
        '
        'labRegError
        '
        Me.labRegError.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labRegError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegError.ForeColor = System.Drawing.Color.Red
        Me.labRegError.Location = New System.Drawing.Point(8, 254)
        Me.labRegError.Name = "labRegError"
        Me.labRegError.Size = New System.Drawing.Size(266, 14)
        Me.labRegError.TabIndex = 17
        Me.labRegError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labRegError.UseMnemonic = False
        '
        'labRegKey
        '
        Me.labRegKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labRegKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegKey.ForeColor = System.Drawing.Color.Black
        Me.labRegKey.Location = New System.Drawing.Point(8, 213)
        Me.labRegKey.Name = "labRegKey"
        Me.labRegKey.Size = New System.Drawing.Size(266, 14)
        Me.labRegKey.TabIndex = 16
        Me.labRegKey.UseMnemonic = False
        '
        'labRegCompany
        '
        Me.labRegCompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labRegCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegCompany.ForeColor = System.Drawing.Color.Black
        Me.labRegCompany.Location = New System.Drawing.Point(8, 135)
        Me.labRegCompany.Name = "labRegCompany"
        Me.labRegCompany.Size = New System.Drawing.Size(266, 14)
        Me.labRegCompany.TabIndex = 14
        Me.labRegCompany.UseMnemonic = False
        '
        'labRegName
        '
        Me.labRegName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labRegName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegName.ForeColor = System.Drawing.Color.Black
        Me.labRegName.Location = New System.Drawing.Point(8, 95)
        Me.labRegName.Name = "labRegName"
        Me.labRegName.Size = New System.Drawing.Size(266, 14)
        Me.labRegName.TabIndex = 13
        Me.labRegName.UseMnemonic = False
        '
        'labReg
        '
        Me.labReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labReg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labReg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labReg.ForeColor = System.Drawing.Color.Blue
        Me.labReg.Location = New System.Drawing.Point(8, 8)
        Me.labReg.Name = "labReg"
        Me.labReg.Size = New System.Drawing.Size(266, 21)
        Me.labReg.TabIndex = 11
        Me.labReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labReg.UseMnemonic = False
        '
        'frmRegistration
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(286, 307)
        Me.Controls.Add(Me.panReg)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegistration"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.panReg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
