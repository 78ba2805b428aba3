Option Strict On
Option Explicit On

Partial Class frmRunMode
	Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Form Controls"
    Friend WithEvents panRunMode As System.Windows.Forms.Panel
    Friend WithEvents labRunMode As System.Windows.Forms.Label
    Friend WithEvents radClientMode As System.Windows.Forms.RadioButton
    Friend WithEvents radServerMode As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
#End Region

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRunMode))
        Me.panRunMode = New System.Windows.Forms.Panel
        Me.radServerMode = New System.Windows.Forms.RadioButton
        Me.radClientMode = New System.Windows.Forms.RadioButton
        Me.labRunMode = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.panRunMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'panRunMode
        '
        Me.panRunMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panRunMode.Controls.Add(Me.radServerMode)
        Me.panRunMode.Controls.Add(Me.radClientMode)
        Me.panRunMode.Controls.Add(Me.labRunMode)
        Me.panRunMode.Controls.Add(Me.btnCancel)
        Me.panRunMode.Controls.Add(Me.btnOK)
        Me.panRunMode.Location = New System.Drawing.Point(0, 0)
        Me.panRunMode.Name = "panRunMode"
        Me.panRunMode.Size = New System.Drawing.Size(174, 110)
        Me.panRunMode.TabIndex = 4
        '
        'radServerMode
        '
        Me.radServerMode.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.radServerMode.Location = New System.Drawing.Point(60, 53)
        Me.radServerMode.Name = "radServerMode"
        Me.radServerMode.Size = New System.Drawing.Size(70, 15)
        Me.radServerMode.TabIndex = 1
        '
        'radClientMode
        '
        Me.radClientMode.Checked = True
        Me.radClientMode.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.radClientMode.Location = New System.Drawing.Point(60, 37)
        Me.radClientMode.Name = "radClientMode"
        Me.radClientMode.Size = New System.Drawing.Size(70, 15)
        Me.radClientMode.TabIndex = 0
        Me.radClientMode.TabStop = True
        '
        'labRunMode
        '
        Me.labRunMode.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labRunMode.ForeColor = System.Drawing.Color.Black
        Me.labRunMode.Location = New System.Drawing.Point(8, 8)
        Me.labRunMode.Name = "labRunMode"
        Me.labRunMode.Size = New System.Drawing.Size(154, 24)
        Me.labRunMode.TabIndex = 4
        Me.labRunMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(31, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Location = New System.Drawing.Point(88, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(53, 20)
        Me.btnOK.TabIndex = 2
        '
        'frmRunMode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(174, 110)
        Me.Controls.Add(Me.panRunMode)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRunMode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panRunMode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
