Option Strict Off
Option Explicit On 
Partial Friend Class frmFlash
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
    Friend WithEvents panFlash As System.Windows.Forms.Panel
    Friend WithEvents labFlash As System.Windows.Forms.Label
    Friend WithEvents btn52x20 As System.Windows.Forms.ImageList
    Friend WithEvents btn58x20 As System.Windows.Forms.ImageList
    Friend WithEvents btn68x20 As System.Windows.Forms.ImageList
    Friend WithEvents btn75x20 As System.Windows.Forms.ImageList
    Friend WithEvents btn114x20 As System.Windows.Forms.ImageList
    Friend WithEvents imgLED As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFlash))
        Me.panFlash = New System.Windows.Forms.Panel
        Me.labFlash = New System.Windows.Forms.Label
        Me.btn52x20 = New System.Windows.Forms.ImageList(Me.components)
        Me.btn58x20 = New System.Windows.Forms.ImageList(Me.components)
        Me.btn68x20 = New System.Windows.Forms.ImageList(Me.components)
        Me.btn75x20 = New System.Windows.Forms.ImageList(Me.components)
        Me.btn114x20 = New System.Windows.Forms.ImageList(Me.components)
        Me.imgLED = New System.Windows.Forms.ImageList(Me.components)
        Me.panFlash.SuspendLayout()
        Me.SuspendLayout()
        '
        'panFlash
        '
        Me.panFlash.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.panFlash.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFlash.Controls.Add(Me.labFlash)
        Me.panFlash.Location = New System.Drawing.Point(5, 5)
        Me.panFlash.Name = "panFlash"
        Me.panFlash.Size = New System.Drawing.Size(188, 68)
        Me.panFlash.TabIndex = 1
        '
        'labFlash
        '
        Me.labFlash.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.labFlash.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labFlash.ForeColor = System.Drawing.Color.Black
        Me.labFlash.Location = New System.Drawing.Point(2, 7)
        Me.labFlash.Name = "labFlash"
        Me.labFlash.Size = New System.Drawing.Size(180, 50)
        Me.labFlash.TabIndex = 1
        Me.labFlash.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labFlash.UseMnemonic = False
        '
        'btn52x20
        '
        Me.btn52x20.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.btn52x20.ImageSize = New System.Drawing.Size(52, 20)
        Me.btn52x20.ImageStream = CType(resources.GetObject("btn52x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.btn52x20.TransparentColor = System.Drawing.Color.Transparent
        '
        'btn58x20
        '
        Me.btn58x20.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.btn58x20.ImageSize = New System.Drawing.Size(58, 20)
        Me.btn58x20.ImageStream = CType(resources.GetObject("btn58x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.btn58x20.TransparentColor = System.Drawing.Color.Transparent
        '
        'btn68x20
        '
        Me.btn68x20.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.btn68x20.ImageSize = New System.Drawing.Size(68, 20)
        Me.btn68x20.ImageStream = CType(resources.GetObject("btn68x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.btn68x20.TransparentColor = System.Drawing.Color.Transparent
        '
        'btn75x20
        '
        Me.btn75x20.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.btn75x20.ImageSize = New System.Drawing.Size(75, 20)
        Me.btn75x20.ImageStream = CType(resources.GetObject("btn75x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.btn75x20.TransparentColor = System.Drawing.Color.Transparent
        '
        'btn114x20
        '
        Me.btn114x20.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.btn114x20.ImageSize = New System.Drawing.Size(114, 20)
        Me.btn114x20.ImageStream = CType(resources.GetObject("btn114x20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.btn114x20.TransparentColor = System.Drawing.Color.Transparent
        '
        'imgLED
        '
        Me.imgLED.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgLED.ImageSize = New System.Drawing.Size(15, 6)
        Me.imgLED.ImageStream = CType(resources.GetObject("imgLED.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLED.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmFlash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(198, 78)
        Me.ControlBox = False
        Me.Controls.Add(Me.panFlash)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Blue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFlash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.panFlash.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
