<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetClientIP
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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tbxIP4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxIP3 As System.Windows.Forms.TextBox
    Friend WithEvents tbxIP2 As System.Windows.Forms.TextBox
    Friend WithEvents tbxIP1 As System.Windows.Forms.TextBox
    Friend WithEvents labIPdot3 As System.Windows.Forms.Label
    Friend WithEvents labIPdot2 As System.Windows.Forms.Label
    Friend WithEvents labIPdot1 As System.Windows.Forms.Label
    Friend WithEvents rtbInstruction As System.Windows.Forms.RichTextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents panSetClientIP As System.Windows.Forms.Panel
    Friend WithEvents labError As System.Windows.Forms.Label
    Friend WithEvents labClientIP As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSetClientIP))
        Me.panSetClientIP = New System.Windows.Forms.Panel
        Me.picStatusLED = New System.Windows.Forms.PictureBox
        Me.btnGetIP = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tbxIP4 = New System.Windows.Forms.TextBox
        Me.tbxIP3 = New System.Windows.Forms.TextBox
        Me.tbxIP2 = New System.Windows.Forms.TextBox
        Me.tbxIP1 = New System.Windows.Forms.TextBox
        Me.labIPdot3 = New System.Windows.Forms.Label
        Me.labIPdot2 = New System.Windows.Forms.Label
        Me.labIPdot1 = New System.Windows.Forms.Label
        Me.rtbInstruction = New System.Windows.Forms.RichTextBox
        Me.labError = New System.Windows.Forms.Label
        Me.labClientIP = New System.Windows.Forms.Label
        Me.tmrStatusLED = New System.Windows.Forms.Timer(Me.components)
        Me.panSetClientIP.SuspendLayout()
        Me.SuspendLayout()
        '
        'panSetClientIP
        '
        Me.panSetClientIP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panSetClientIP.Controls.Add(Me.picStatusLED)
        Me.panSetClientIP.Controls.Add(Me.btnGetIP)
        Me.panSetClientIP.Controls.Add(Me.btnOK)
        Me.panSetClientIP.Controls.Add(Me.btnCancel)
        Me.panSetClientIP.Controls.Add(Me.tbxIP4)
        Me.panSetClientIP.Controls.Add(Me.tbxIP3)
        Me.panSetClientIP.Controls.Add(Me.tbxIP2)
        Me.panSetClientIP.Controls.Add(Me.tbxIP1)
        Me.panSetClientIP.Controls.Add(Me.labIPdot3)
        Me.panSetClientIP.Controls.Add(Me.labIPdot2)
        Me.panSetClientIP.Controls.Add(Me.labIPdot1)
        Me.panSetClientIP.Controls.Add(Me.rtbInstruction)
        Me.panSetClientIP.Controls.Add(Me.labError)
        Me.panSetClientIP.Controls.Add(Me.labClientIP)
        Me.panSetClientIP.Location = New System.Drawing.Point(0, 0)
        Me.panSetClientIP.Name = "panSetClientIP"
        Me.panSetClientIP.Size = New System.Drawing.Size(268, 120)
        Me.panSetClientIP.TabIndex = 6
        '
        'picStatusLED
        '
        Me.picStatusLED.Cursor = System.Windows.Forms.Cursors.Default
        Me.picStatusLED.Image = CType(resources.GetObject("picStatusLED.Image"), System.Drawing.Image)
        Me.picStatusLED.Location = New System.Drawing.Point(145, 55)
        Me.picStatusLED.Name = "picStatusLED"
        Me.picStatusLED.Size = New System.Drawing.Size(15, 6)
        Me.picStatusLED.TabIndex = 23
        Me.picStatusLED.TabStop = False
        '
        'btnGetIP
        '
        Me.btnGetIP.BackColor = System.Drawing.SystemColors.Control
        Me.btnGetIP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGetIP.Location = New System.Drawing.Point(145, 63)
        Me.btnGetIP.Name = "btnGetIP"
        Me.btnGetIP.Size = New System.Drawing.Size(53, 20)
        Me.btnGetIP.TabIndex = 22
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(203, 88)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Location = New System.Drawing.Point(203, 63)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 5
        '
        'tbxIP4
        '
        Me.tbxIP4.AutoSize = False
        Me.tbxIP4.BackColor = System.Drawing.Color.White
        Me.tbxIP4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP4.ForeColor = System.Drawing.Color.Black
        Me.tbxIP4.Location = New System.Drawing.Point(110, 62)
        Me.tbxIP4.MaxLength = 3
        Me.tbxIP4.Name = "tbxIP4"
        Me.tbxIP4.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP4.TabIndex = 4
        Me.tbxIP4.Text = ""
        Me.tbxIP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP4.WordWrap = False
        '
        'tbxIP3
        '
        Me.tbxIP3.AutoSize = False
        Me.tbxIP3.BackColor = System.Drawing.Color.White
        Me.tbxIP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP3.ForeColor = System.Drawing.Color.Black
        Me.tbxIP3.Location = New System.Drawing.Point(76, 62)
        Me.tbxIP3.MaxLength = 3
        Me.tbxIP3.Name = "tbxIP3"
        Me.tbxIP3.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP3.TabIndex = 3
        Me.tbxIP3.Text = ""
        Me.tbxIP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP3.WordWrap = False
        '
        'tbxIP2
        '
        Me.tbxIP2.AutoSize = False
        Me.tbxIP2.BackColor = System.Drawing.Color.White
        Me.tbxIP2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP2.ForeColor = System.Drawing.Color.Black
        Me.tbxIP2.Location = New System.Drawing.Point(42, 62)
        Me.tbxIP2.MaxLength = 3
        Me.tbxIP2.Name = "tbxIP2"
        Me.tbxIP2.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP2.TabIndex = 2
        Me.tbxIP2.Text = ""
        Me.tbxIP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP2.WordWrap = False
        '
        'tbxIP1
        '
        Me.tbxIP1.AutoSize = False
        Me.tbxIP1.BackColor = System.Drawing.Color.White
        Me.tbxIP1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxIP1.ForeColor = System.Drawing.Color.Black
        Me.tbxIP1.Location = New System.Drawing.Point(8, 62)
        Me.tbxIP1.MaxLength = 3
        Me.tbxIP1.Name = "tbxIP1"
        Me.tbxIP1.Size = New System.Drawing.Size(30, 21)
        Me.tbxIP1.TabIndex = 1
        Me.tbxIP1.Text = ""
        Me.tbxIP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxIP1.WordWrap = False
        '
        'labIPdot3
        '
        Me.labIPdot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot3.Location = New System.Drawing.Point(107, 66)
        Me.labIPdot3.Name = "labIPdot3"
        Me.labIPdot3.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot3.TabIndex = 21
        Me.labIPdot3.Text = "."
        Me.labIPdot3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labIPdot2
        '
        Me.labIPdot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot2.Location = New System.Drawing.Point(73, 66)
        Me.labIPdot2.Name = "labIPdot2"
        Me.labIPdot2.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot2.TabIndex = 20
        Me.labIPdot2.Text = "."
        Me.labIPdot2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labIPdot1
        '
        Me.labIPdot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labIPdot1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labIPdot1.Location = New System.Drawing.Point(39, 66)
        Me.labIPdot1.Name = "labIPdot1"
        Me.labIPdot1.Size = New System.Drawing.Size(3, 14)
        Me.labIPdot1.TabIndex = 19
        Me.labIPdot1.Text = "."
        Me.labIPdot1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rtbInstruction
        '
        Me.rtbInstruction.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rtbInstruction.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInstruction.DetectUrls = False
        Me.rtbInstruction.ForeColor = System.Drawing.Color.White
        Me.rtbInstruction.Location = New System.Drawing.Point(8, 8)
        Me.rtbInstruction.Name = "rtbInstruction"
        Me.rtbInstruction.ReadOnly = True
        Me.rtbInstruction.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInstruction.Size = New System.Drawing.Size(248, 35)
        Me.rtbInstruction.TabIndex = 7
        Me.rtbInstruction.TabStop = False
        Me.rtbInstruction.Text = ""
        '
        'labError
        '
        Me.labError.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labError.ForeColor = System.Drawing.Color.Red
        Me.labError.Location = New System.Drawing.Point(8, 86)
        Me.labError.Name = "labError"
        Me.labError.Size = New System.Drawing.Size(195, 16)
        Me.labError.TabIndex = 9
        Me.labError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labError.UseMnemonic = False
        '
        'labClientIP
        '
        Me.labClientIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labClientIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labClientIP.ForeColor = System.Drawing.Color.Black
        Me.labClientIP.Location = New System.Drawing.Point(8, 46)
        Me.labClientIP.Name = "labClientIP"
        Me.labClientIP.Size = New System.Drawing.Size(132, 16)
        Me.labClientIP.TabIndex = 8
        Me.labClientIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labClientIP.UseMnemonic = False
        '
        'tmrStatusLED
        '
        Me.tmrStatusLED.Interval = 25
        '
        'frmSetClientIP
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(268, 120)
        Me.ControlBox = False
        Me.Controls.Add(Me.panSetClientIP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetClientIP"
        Me.ShowInTaskbar = False
        Me.Text = "*"
        Me.panSetClientIP.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrStatusLED As System.Windows.Forms.Timer
    Friend WithEvents picStatusLED As System.Windows.Forms.PictureBox
    Friend WithEvents btnGetIP As System.Windows.Forms.Button

End Class
