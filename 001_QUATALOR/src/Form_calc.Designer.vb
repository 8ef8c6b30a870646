Partial Class Form_calc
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cLength As System.Windows.Forms.Label
    Friend WithEvents cDiameter As System.Windows.Forms.TextBox
    Friend WithEvents btnCalcCANBUS As System.Windows.Forms.Button
    Friend WithEvents pLength As System.Windows.Forms.Label
    Friend WithEvents btnCalcFMR As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cCross As System.Windows.Forms.TextBox
    Friend WithEvents pCross As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pDiameter As System.Windows.Forms.TextBox
    Friend WithEvents labelLD1 As System.Windows.Forms.Label
    Friend WithEvents labelcross1 As System.Windows.Forms.Label
    Friend WithEvents labelLD2 As System.Windows.Forms.Label
    Friend WithEvents labelcross2 As System.Windows.Forms.Label
    Friend WithEvents labelmcl1 As System.Windows.Forms.Label
    Friend WithEvents labelmcl2 As System.Windows.Forms.Label
    Friend WithEvents tAnzahl As System.Windows.Forms.TextBox
    Friend WithEvents LabelAnz As System.Windows.Forms.Label
    Friend WithEvents labelAnz1 As System.Windows.Forms.Label
    Friend WithEvents checkRing As System.Windows.Forms.CheckBox
    Friend WithEvents checkBus As System.Windows.Forms.CheckBox
    Friend WithEvents checkLWL As System.Windows.Forms.CheckBox
    Friend WithEvents PBRing As System.Windows.Forms.PictureBox
    Friend WithEvents PBBus As System.Windows.Forms.PictureBox
    Friend WithEvents LabelCabling As System.Windows.Forms.Label
    Friend WithEvents checkCopper As System.Windows.Forms.CheckBox
    Friend WithEvents labelcopper As System.Windows.Forms.Label
    Friend WithEvents labellwl As System.Windows.Forms.Label
    Friend WithEvents clengthlwl As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_calc))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.labelcopper = New System.Windows.Forms.Label
        Me.checkCopper = New System.Windows.Forms.CheckBox
        Me.btnCalcCANBUS = New System.Windows.Forms.Button
        Me.checkLWL = New System.Windows.Forms.CheckBox
        Me.labelAnz1 = New System.Windows.Forms.Label
        Me.tAnzahl = New System.Windows.Forms.TextBox
        Me.cLength = New System.Windows.Forms.Label
        Me.labelmcl1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.labelLD1 = New System.Windows.Forms.Label
        Me.cDiameter = New System.Windows.Forms.TextBox
        Me.cCross = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.labelcross1 = New System.Windows.Forms.Label
        Me.LabelAnz = New System.Windows.Forms.Label
        Me.checkRing = New System.Windows.Forms.CheckBox
        Me.checkBus = New System.Windows.Forms.CheckBox
        Me.PBBus = New System.Windows.Forms.PictureBox
        Me.PBRing = New System.Windows.Forms.PictureBox
        Me.LabelCabling = New System.Windows.Forms.Label
        Me.labellwl = New System.Windows.Forms.Label
        Me.clengthlwl = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.pLength = New System.Windows.Forms.Label
        Me.labelmcl2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.labelLD2 = New System.Windows.Forms.Label
        Me.pDiameter = New System.Windows.Forms.TextBox
        Me.btnCalcFMR = New System.Windows.Forms.Button
        Me.pCross = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.labelcross2 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBox1.Controls.Add(Me.labelcopper)
        Me.GroupBox1.Controls.Add(Me.checkCopper)
        Me.GroupBox1.Controls.Add(Me.btnCalcCANBUS)
        Me.GroupBox1.Controls.Add(Me.checkLWL)
        Me.GroupBox1.Controls.Add(Me.labelAnz1)
        Me.GroupBox1.Controls.Add(Me.tAnzahl)
        Me.GroupBox1.Controls.Add(Me.cLength)
        Me.GroupBox1.Controls.Add(Me.labelmcl1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.labelLD1)
        Me.GroupBox1.Controls.Add(Me.cDiameter)
        Me.GroupBox1.Controls.Add(Me.cCross)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.labelcross1)
        Me.GroupBox1.Controls.Add(Me.LabelAnz)
        Me.GroupBox1.Controls.Add(Me.checkRing)
        Me.GroupBox1.Controls.Add(Me.checkBus)
        Me.GroupBox1.Controls.Add(Me.PBBus)
        Me.GroupBox1.Controls.Add(Me.PBRing)
        Me.GroupBox1.Controls.Add(Me.LabelCabling)
        Me.GroupBox1.Controls.Add(Me.labellwl)
        Me.GroupBox1.Controls.Add(Me.clengthlwl)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 168)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "CAN BUS"
        '
        'labelcopper
        '
        Me.labelcopper.Location = New System.Drawing.Point(112, 38)
        Me.labelcopper.Name = "labelcopper"
        Me.labelcopper.Size = New System.Drawing.Size(64, 16)
        Me.labelcopper.TabIndex = 19
        Me.labelcopper.Text = "copper"
        Me.labelcopper.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'checkCopper
        '
        Me.checkCopper.Checked = True
        Me.checkCopper.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkCopper.Location = New System.Drawing.Point(88, 139)
        Me.checkCopper.Name = "checkCopper"
        Me.checkCopper.Size = New System.Drawing.Size(80, 16)
        Me.checkCopper.TabIndex = 17
        Me.checkCopper.Text = "Copper"
        '
        'btnCalcCANBUS
        '
        Me.btnCalcCANBUS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCalcCANBUS.Location = New System.Drawing.Point(176, 136)
        Me.btnCalcCANBUS.Name = "btnCalcCANBUS"
        Me.btnCalcCANBUS.Size = New System.Drawing.Size(88, 23)
        Me.btnCalcCANBUS.TabIndex = 6
        Me.btnCalcCANBUS.Text = "calculate"
        '
        'checkLWL
        '
        Me.checkLWL.Location = New System.Drawing.Point(8, 139)
        Me.checkLWL.Name = "checkLWL"
        Me.checkLWL.Size = New System.Drawing.Size(80, 16)
        Me.checkLWL.TabIndex = 15
        Me.checkLWL.Text = "LWL"
        '
        'labelAnz1
        '
        Me.labelAnz1.Location = New System.Drawing.Point(62, 99)
        Me.labelAnz1.Name = "labelAnz1"
        Me.labelAnz1.Size = New System.Drawing.Size(66, 16)
        Me.labelAnz1.TabIndex = 13
        '
        'tAnzahl
        '
        Me.tAnzahl.Location = New System.Drawing.Point(8, 96)
        Me.tAnzahl.Name = "tAnzahl"
        Me.tAnzahl.Size = New System.Drawing.Size(40, 20)
        Me.tAnzahl.TabIndex = 12
        Me.tAnzahl.Text = ""
        '
        'cLength
        '
        Me.cLength.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cLength.Location = New System.Drawing.Point(184, 37)
        Me.cLength.Name = "cLength"
        Me.cLength.Size = New System.Drawing.Size(72, 16)
        Me.cLength.TabIndex = 11
        Me.cLength.Text = "-"
        '
        'labelmcl1
        '
        Me.labelmcl1.BackColor = System.Drawing.Color.Transparent
        Me.labelmcl1.Location = New System.Drawing.Point(128, 18)
        Me.labelmcl1.Name = "labelmcl1"
        Me.labelmcl1.Size = New System.Drawing.Size(136, 16)
        Me.labelmcl1.TabIndex = 10
        Me.labelmcl1.Text = "max. cable length"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(56, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "mm"
        '
        'labelLD1
        '
        Me.labelLD1.BackColor = System.Drawing.Color.Transparent
        Me.labelLD1.Location = New System.Drawing.Point(6, 14)
        Me.labelLD1.Name = "labelLD1"
        Me.labelLD1.Size = New System.Drawing.Size(120, 16)
        Me.labelLD1.TabIndex = 8
        Me.labelLD1.Text = "line diameter"
        '
        'cDiameter
        '
        Me.cDiameter.Location = New System.Drawing.Point(8, 30)
        Me.cDiameter.Name = "cDiameter"
        Me.cDiameter.Size = New System.Drawing.Size(40, 20)
        Me.cDiameter.TabIndex = 7
        Me.cDiameter.Text = ""
        '
        'cCross
        '
        Me.cCross.Location = New System.Drawing.Point(8, 63)
        Me.cCross.Name = "cCross"
        Me.cCross.Size = New System.Drawing.Size(40, 20)
        Me.cCross.TabIndex = 7
        Me.cCross.Text = ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(56, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "mm²"
        '
        'labelcross1
        '
        Me.labelcross1.BackColor = System.Drawing.Color.Transparent
        Me.labelcross1.Location = New System.Drawing.Point(7, 50)
        Me.labelcross1.Name = "labelcross1"
        Me.labelcross1.Size = New System.Drawing.Size(120, 16)
        Me.labelcross1.TabIndex = 8
        Me.labelcross1.Text = "line cross section"
        '
        'LabelAnz
        '
        Me.LabelAnz.BackColor = System.Drawing.Color.Transparent
        Me.LabelAnz.Location = New System.Drawing.Point(8, 83)
        Me.LabelAnz.Name = "LabelAnz"
        Me.LabelAnz.Size = New System.Drawing.Size(120, 16)
        Me.LabelAnz.TabIndex = 8
        Me.LabelAnz.Text = "count MPC / FMR"
        '
        'checkRing
        '
        Me.checkRing.AutoCheck = False
        Me.checkRing.Location = New System.Drawing.Point(136, 112)
        Me.checkRing.Name = "checkRing"
        Me.checkRing.Size = New System.Drawing.Size(56, 16)
        Me.checkRing.TabIndex = 14
        Me.checkRing.Text = "Ring"
        '
        'checkBus
        '
        Me.checkBus.AutoCheck = False
        Me.checkBus.Location = New System.Drawing.Point(192, 112)
        Me.checkBus.Name = "checkBus"
        Me.checkBus.Size = New System.Drawing.Size(56, 16)
        Me.checkBus.TabIndex = 14
        Me.checkBus.Text = "BUS"
        '
        'PBBus
        '
        Me.PBBus.Image = CType(resources.GetObject("PBBus.Image"), System.Drawing.Image)
        Me.PBBus.Location = New System.Drawing.Point(128, 80)
        Me.PBBus.Name = "PBBus"
        Me.PBBus.Size = New System.Drawing.Size(136, 24)
        Me.PBBus.TabIndex = 16
        Me.PBBus.TabStop = False
        '
        'PBRing
        '
        Me.PBRing.Image = CType(resources.GetObject("PBRing.Image"), System.Drawing.Image)
        Me.PBRing.Location = New System.Drawing.Point(128, 80)
        Me.PBRing.Name = "PBRing"
        Me.PBRing.Size = New System.Drawing.Size(136, 24)
        Me.PBRing.TabIndex = 16
        Me.PBRing.TabStop = False
        '
        'LabelCabling
        '
        Me.LabelCabling.Location = New System.Drawing.Point(8, 120)
        Me.LabelCabling.Name = "LabelCabling"
        Me.LabelCabling.Size = New System.Drawing.Size(168, 16)
        Me.LabelCabling.TabIndex = 18
        Me.LabelCabling.Text = "CAN BUS cabling:"
        '
        'labellwl
        '
        Me.labellwl.Location = New System.Drawing.Point(112, 57)
        Me.labellwl.Name = "labellwl"
        Me.labellwl.Size = New System.Drawing.Size(64, 16)
        Me.labellwl.TabIndex = 19
        Me.labellwl.Text = "FOC"
        Me.labellwl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'clengthlwl
        '
        Me.clengthlwl.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clengthlwl.Location = New System.Drawing.Point(184, 56)
        Me.clengthlwl.Name = "clengthlwl"
        Me.clengthlwl.Size = New System.Drawing.Size(72, 16)
        Me.clengthlwl.TabIndex = 11
        Me.clengthlwl.Text = "-"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBox2.Controls.Add(Me.pLength)
        Me.GroupBox2.Controls.Add(Me.labelmcl2)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.labelLD2)
        Me.GroupBox2.Controls.Add(Me.pDiameter)
        Me.GroupBox2.Controls.Add(Me.btnCalcFMR)
        Me.GroupBox2.Controls.Add(Me.pCross)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.labelcross2)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 256)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(272, 88)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Power cable FMR-5000"
        '
        'pLength
        '
        Me.pLength.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pLength.Location = New System.Drawing.Point(167, 35)
        Me.pLength.Name = "pLength"
        Me.pLength.Size = New System.Drawing.Size(100, 16)
        Me.pLength.TabIndex = 11
        Me.pLength.Text = "- m"
        '
        'labelmcl2
        '
        Me.labelmcl2.BackColor = System.Drawing.Color.Transparent
        Me.labelmcl2.Location = New System.Drawing.Point(128, 18)
        Me.labelmcl2.Name = "labelmcl2"
        Me.labelmcl2.Size = New System.Drawing.Size(136, 16)
        Me.labelmcl2.TabIndex = 10
        Me.labelmcl2.Text = "max. cable length"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(55, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "mm"
        '
        'labelLD2
        '
        Me.labelLD2.BackColor = System.Drawing.Color.Transparent
        Me.labelLD2.Location = New System.Drawing.Point(5, 13)
        Me.labelLD2.Name = "labelLD2"
        Me.labelLD2.Size = New System.Drawing.Size(120, 16)
        Me.labelLD2.TabIndex = 8
        Me.labelLD2.Text = "line diameter"
        '
        'pDiameter
        '
        Me.pDiameter.Location = New System.Drawing.Point(7, 29)
        Me.pDiameter.Name = "pDiameter"
        Me.pDiameter.Size = New System.Drawing.Size(40, 20)
        Me.pDiameter.TabIndex = 7
        Me.pDiameter.Text = ""
        '
        'btnCalcFMR
        '
        Me.btnCalcFMR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCalcFMR.Location = New System.Drawing.Point(176, 56)
        Me.btnCalcFMR.Name = "btnCalcFMR"
        Me.btnCalcFMR.Size = New System.Drawing.Size(88, 23)
        Me.btnCalcFMR.TabIndex = 6
        Me.btnCalcFMR.Text = "calculate"
        '
        'pCross
        '
        Me.pCross.Location = New System.Drawing.Point(7, 64)
        Me.pCross.Name = "pCross"
        Me.pCross.Size = New System.Drawing.Size(40, 20)
        Me.pCross.TabIndex = 7
        Me.pCross.Text = ""
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(56, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "mm²"
        '
        'labelcross2
        '
        Me.labelcross2.BackColor = System.Drawing.Color.Transparent
        Me.labelcross2.Location = New System.Drawing.Point(8, 49)
        Me.labelcross2.Name = "labelcross2"
        Me.labelcross2.Size = New System.Drawing.Size(120, 16)
        Me.labelcross2.TabIndex = 12
        Me.labelcross2.Text = "line cross section"
        '
        'Form_calc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 352)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_calc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
