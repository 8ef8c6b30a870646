Partial Class splash

#Region " Windows Form Designer generated code "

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
    Friend WithEvents P1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents P2 As System.Windows.Forms.PictureBox
    Friend WithEvents VScreen As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LoadLabel As System.Windows.Forms.Label
    Friend WithEvents vlabel As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(splash))
        Me.P1 = New System.Windows.Forms.PictureBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.P2 = New System.Windows.Forms.PictureBox
        Me.VScreen = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.LoadLabel = New System.Windows.Forms.Label
        Me.vlabel = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'P1
        '
        Me.P1.Image = CType(resources.GetObject("P1.Image"), System.Drawing.Image)
        Me.P1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.P1.Location = New System.Drawing.Point(144, 408)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(87, 87)
        Me.P1.TabIndex = 17
        Me.P1.TabStop = False
        Me.P1.Tag = "0"
        Me.P1.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(87, 87)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'P2
        '
        Me.P2.Image = CType(resources.GetObject("P2.Image"), System.Drawing.Image)
        Me.P2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.P2.Location = New System.Drawing.Point(384, 408)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(87, 87)
        Me.P2.TabIndex = 18
        Me.P2.TabStop = False
        Me.P2.Tag = "1"
        Me.P2.Visible = False
        '
        'VScreen
        '
        Me.VScreen.BackColor = System.Drawing.Color.White
        Me.VScreen.Location = New System.Drawing.Point(0, 0)
        Me.VScreen.Name = "VScreen"
        Me.VScreen.Size = New System.Drawing.Size(640, 384)
        Me.VScreen.TabIndex = 19
        Me.VScreen.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(464, 136)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 40)
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(0, 383)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(640, 4)
        Me.PictureBox2.TabIndex = 21
        Me.PictureBox2.TabStop = False
        '
        'LoadLabel
        '
        Me.LoadLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoadLabel.ForeColor = System.Drawing.SystemColors.ActiveBorder
        Me.LoadLabel.Location = New System.Drawing.Point(240, 440)
        Me.LoadLabel.Name = "LoadLabel"
        Me.LoadLabel.Size = New System.Drawing.Size(136, 24)
        Me.LoadLabel.TabIndex = 22
        Me.LoadLabel.Text = "Initializing ..."
        Me.LoadLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LoadLabel.Visible = False
        '
        'vlabel
        '
        Me.vlabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vlabel.ForeColor = System.Drawing.SystemColors.ActiveBorder
        Me.vlabel.Location = New System.Drawing.Point(8, 512)
        Me.vlabel.Name = "vlabel"
        Me.vlabel.Size = New System.Drawing.Size(256, 16)
        Me.vlabel.TabIndex = 23
        Me.vlabel.Text = "Label1"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 4000
        '
        'splash
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(639, 534)
        Me.Controls.Add(Me.vlabel)
        Me.Controls.Add(Me.LoadLabel)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.VScreen)
        Me.Controls.Add(Me.P2)
        Me.Controls.Add(Me.P1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "splash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
