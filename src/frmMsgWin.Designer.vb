Partial Friend Class frmMsgWin
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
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
    Friend WithEvents panMsgWin As System.Windows.Forms.Panel
    Friend WithEvents btnMsg3 As System.Windows.Forms.Button
    Friend WithEvents btnMsg2 As System.Windows.Forms.Button
    Friend WithEvents rtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnMsg1 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMsgWin))
        Me.panMsgWin = New System.Windows.Forms.Panel
        Me.btnMsg3 = New System.Windows.Forms.Button
        Me.btnMsg2 = New System.Windows.Forms.Button
        Me.rtbMessage = New System.Windows.Forms.RichTextBox
        Me.btnMsg1 = New System.Windows.Forms.Button
        Me.panMsgWin.SuspendLayout()
        Me.SuspendLayout()
        '
        'panMsgWin
        '
        Me.panMsgWin.Controls.Add(Me.btnMsg3)
        Me.panMsgWin.Controls.Add(Me.btnMsg2)
        Me.panMsgWin.Controls.Add(Me.rtbMessage)
        Me.panMsgWin.Controls.Add(Me.btnMsg1)
        Me.panMsgWin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panMsgWin.Location = New System.Drawing.Point(0, 0)
        Me.panMsgWin.Name = "panMsgWin"
        Me.panMsgWin.Size = New System.Drawing.Size(244, 145)
        Me.panMsgWin.TabIndex = 3
        '
        'btnMsg3
        '
        Me.btnMsg3.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsg3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMsg3.Location = New System.Drawing.Point(66, 118)
        Me.btnMsg3.Name = "btnMsg3"
        Me.btnMsg3.Size = New System.Drawing.Size(53, 20)
        Me.btnMsg3.TabIndex = 2
        Me.btnMsg3.Visible = False
        '
        'btnMsg2
        '
        Me.btnMsg2.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsg2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMsg2.Location = New System.Drawing.Point(124, 118)
        Me.btnMsg2.Name = "btnMsg2"
        Me.btnMsg2.Size = New System.Drawing.Size(53, 20)
        Me.btnMsg2.TabIndex = 1
        Me.btnMsg2.Visible = False
        '
        'rtbMessage
        '
        Me.rtbMessage.BackColor = System.Drawing.Color.White
        Me.rtbMessage.DetectUrls = False
        Me.rtbMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMessage.ForeColor = System.Drawing.Color.Black
        Me.rtbMessage.Location = New System.Drawing.Point(8, 8)
        Me.rtbMessage.Name = "rtbMessage"
        Me.rtbMessage.ReadOnly = True
        Me.rtbMessage.Size = New System.Drawing.Size(227, 102)
        Me.rtbMessage.TabIndex = 3
        Me.rtbMessage.TabStop = False
        Me.rtbMessage.Text = ""
        '
        'btnMsg1
        '
        Me.btnMsg1.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsg1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMsg1.Location = New System.Drawing.Point(182, 118)
        Me.btnMsg1.Name = "btnMsg1"
        Me.btnMsg1.Size = New System.Drawing.Size(53, 20)
        Me.btnMsg1.TabIndex = 0
        '
        'frmMsgWin
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(244, 145)
        Me.ControlBox = False
        Me.Controls.Add(Me.panMsgWin)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMsgWin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "*"
        Me.TopMost = True
        Me.panMsgWin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
