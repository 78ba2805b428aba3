Option Strict On
Option Explicit On 

Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents panAbout As System.Windows.Forms.Panel
    Friend WithEvents labRegisterStatus As System.Windows.Forms.Label
    Friend WithEvents labRegisterCompany As System.Windows.Forms.Label
    Friend WithEvents labRegisterName As System.Windows.Forms.Label
    Friend WithEvents labRegInfo As System.Windows.Forms.Label
    Friend WithEvents rtbCopyright As System.Windows.Forms.RichTextBox
    Friend WithEvents labAboutSPM As System.Windows.Forms.Label
    Friend WithEvents labAboutTitle As System.Windows.Forms.Label
    Friend WithEvents btnAboutOK As System.Windows.Forms.Button
    Friend WithEvents pbxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lnkObnoVio As System.Windows.Forms.LinkLabel
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.panAbout = New System.Windows.Forms.Panel()
        Me.pbxLogo = New System.Windows.Forms.PictureBox()
        Me.labRegisterStatus = New System.Windows.Forms.Label()
        Me.labRegisterCompany = New System.Windows.Forms.Label()
        Me.labRegisterName = New System.Windows.Forms.Label()
        Me.labRegInfo = New System.Windows.Forms.Label()
        Me.rtbCopyright = New System.Windows.Forms.RichTextBox()
        Me.labAboutSPM = New System.Windows.Forms.Label()
        Me.lnkObnoVio = New System.Windows.Forms.LinkLabel()
        Me.labAboutTitle = New System.Windows.Forms.Label()
        Me.btnAboutOK = New System.Windows.Forms.Button()
        Me.panAbout.SuspendLayout()
        Me.SuspendLayout()
        '
        'panAbout
        '
        Me.panAbout.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.panAbout.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAbout.Controls.Add(Me.pbxLogo)
        Me.panAbout.Controls.Add(Me.labRegisterStatus)
        Me.panAbout.Controls.Add(Me.labRegisterCompany)
        Me.panAbout.Controls.Add(Me.labRegisterName)
        Me.panAbout.Controls.Add(Me.labRegInfo)
        Me.panAbout.Controls.Add(Me.rtbCopyright)
        Me.panAbout.Controls.Add(Me.labAboutSPM)
        Me.panAbout.Controls.Add(Me.lnkObnoVio)
        Me.panAbout.Controls.Add(Me.labAboutTitle)
        Me.panAbout.Controls.Add(Me.btnAboutOK)
        Me.panAbout.Location = New System.Drawing.Point(0, 0)
        Me.panAbout.Name = "panAbout"
        Me.panAbout.Size = New System.Drawing.Size(327, 276)
        Me.panAbout.TabIndex = 1
        '
        'pbxLogo
        '
        Me.pbxLogo.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.pbxLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxLogo.Image = CType(resources.GetObject("pbxLogo.Image"), System.Drawing.Image)
        Me.pbxLogo.Location = New System.Drawing.Point(8, 37)
        Me.pbxLogo.Name = "pbxLogo"
        Me.pbxLogo.Size = New System.Drawing.Size(60, 60)
        Me.pbxLogo.TabIndex = 66
        Me.pbxLogo.TabStop = False
        '
        'labRegisterStatus
        '
        Me.labRegisterStatus.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.labRegisterStatus.ForeColor = System.Drawing.Color.White
        Me.labRegisterStatus.Location = New System.Drawing.Point(10, 140)
        Me.labRegisterStatus.Name = "labRegisterStatus"
        Me.labRegisterStatus.Size = New System.Drawing.Size(304, 16)
        Me.labRegisterStatus.TabIndex = 1
        Me.labRegisterStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labRegisterStatus.UseMnemonic = False
        '
        'labRegisterCompany
        '
        Me.labRegisterCompany.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.labRegisterCompany.ForeColor = System.Drawing.Color.White
        Me.labRegisterCompany.Location = New System.Drawing.Point(10, 122)
        Me.labRegisterCompany.Name = "labRegisterCompany"
        Me.labRegisterCompany.Size = New System.Drawing.Size(304, 16)
        Me.labRegisterCompany.TabIndex = 1
        Me.labRegisterCompany.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labRegisterCompany.UseMnemonic = False
        '
        'labRegisterName
        '
        Me.labRegisterName.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.labRegisterName.ForeColor = System.Drawing.Color.White
        Me.labRegisterName.Location = New System.Drawing.Point(10, 104)
        Me.labRegisterName.Name = "labRegisterName"
        Me.labRegisterName.Size = New System.Drawing.Size(304, 16)
        Me.labRegisterName.TabIndex = 1
        Me.labRegisterName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labRegisterName.UseMnemonic = False
        '
        'labRegInfo
        '
        Me.labRegInfo.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.labRegInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labRegInfo.ForeColor = System.Drawing.Color.White
        Me.labRegInfo.Location = New System.Drawing.Point(8, 100)
        Me.labRegInfo.Name = "labRegInfo"
        Me.labRegInfo.Size = New System.Drawing.Size(308, 60)
        Me.labRegInfo.TabIndex = 1
        '
        'rtbCopyright
        '
        Me.rtbCopyright.BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.rtbCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbCopyright.DetectUrls = False
        Me.rtbCopyright.ForeColor = System.Drawing.Color.White
        Me.rtbCopyright.Location = New System.Drawing.Point(8, 163)
        Me.rtbCopyright.Name = "rtbCopyright"
        Me.rtbCopyright.ReadOnly = True
        Me.rtbCopyright.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbCopyright.Size = New System.Drawing.Size(308, 75)
        Me.rtbCopyright.TabIndex = 1
        Me.rtbCopyright.TabStop = False
        Me.rtbCopyright.Text = ""
        '
        'labAboutSPM
        '
        Me.labAboutSPM.BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.labAboutSPM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labAboutSPM.ForeColor = System.Drawing.Color.White
        Me.labAboutSPM.Location = New System.Drawing.Point(71, 37)
        Me.labAboutSPM.Name = "labAboutSPM"
        Me.labAboutSPM.Size = New System.Drawing.Size(245, 60)
        Me.labAboutSPM.TabIndex = 1
        Me.labAboutSPM.UseMnemonic = False
        '
        'lnkObnoVio
        '
        Me.lnkObnoVio.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.lnkObnoVio.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkObnoVio.LinkColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.lnkObnoVio.Location = New System.Drawing.Point(8, 248)
        Me.lnkObnoVio.Name = "lnkObnoVio"
        Me.lnkObnoVio.Size = New System.Drawing.Size(120, 15)
        Me.lnkObnoVio.TabIndex = 1
        Me.lnkObnoVio.TabStop = True
        Me.lnkObnoVio.Text = "www.obnovio.example"
        Me.lnkObnoVio.UseMnemonic = False
        '
        'labAboutTitle
        '
        Me.labAboutTitle.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.labAboutTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.labAboutTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labAboutTitle.ForeColor = System.Drawing.Color.Blue
        Me.labAboutTitle.Location = New System.Drawing.Point(8, 8)
        Me.labAboutTitle.Name = "labAboutTitle"
        Me.labAboutTitle.Size = New System.Drawing.Size(307, 21)
        Me.labAboutTitle.TabIndex = 1
        Me.labAboutTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labAboutTitle.UseMnemonic = False
        '
        'btnAboutOK
        '
        Me.btnAboutOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnAboutOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAboutOK.Location = New System.Drawing.Point(263, 246)
        Me.btnAboutOK.Name = "btnAboutOK"
        Me.btnAboutOK.Size = New System.Drawing.Size(53, 20)
        Me.btnAboutOK.TabIndex = 0
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(327, 276)
        Me.Controls.Add(Me.panAbout)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(333, 308)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(333, 308)
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panAbout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
