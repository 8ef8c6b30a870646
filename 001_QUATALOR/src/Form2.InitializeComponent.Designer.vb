Partial Class Form2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        dim resources as System.resources.ResourceManager = New System.resources.ResourceManager(GetType(Form2))
        Me.DataGrid1 = New QUATALOR.Form2.xDatagrid
        Me.Panel1 = New DPanel
        Me.chkLWLOut = New System.Windows.Forms.CheckBox
        Me.Redundant = New System.Windows.Forms.CheckBox
        Me.AlarmstromZAux = New System.Windows.Forms.Label
        Me.RuhestromzAux = New System.Windows.Forms.Label
        Me.Neunzehnzoll = New System.Windows.Forms.CheckBox
        Me.DIN = New System.Windows.Forms.CheckBox
        Me.EigenAlarm = New System.Windows.Forms.Label
        Me.EigenRuhe = New System.Windows.Forms.Label
        Me.LabelAUXHead = New System.Windows.Forms.Label
        Me.Alarmstrom = New System.Windows.Forms.Label
        Me.Ruhestrom = New System.Windows.Forms.Label
        Me.AlarmstromZ = New System.Windows.Forms.Label
        Me.RuhestromZ = New System.Windows.Forms.Label
        Me.AlarmstromAux = New System.Windows.Forms.Label
        Me.RuhestromAux = New System.Windows.Forms.Label
        Me.LabelASaux = New System.Windows.Forms.Label
        Me.LabelRSaux = New System.Windows.Forms.Label
        Me.LabelAS = New System.Windows.Forms.Label
        Me.LabelRS = New System.Windows.Forms.Label
        Me.ZName = New System.Windows.Forms.TextBox
        Me.LName = New System.Windows.Forms.TextBox
        Me.Anzahl = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lLSNi = New System.Windows.Forms.Label
        Me.LabelSP = New System.Windows.Forms.Label
        Me.LabelLSNHead = New System.Windows.Forms.Label
        Me.LabelVoltAux = New System.Windows.Forms.Label
        Me.LabelVoltLSN = New System.Windows.Forms.Label
        Me.LabelRL = New System.Windows.Forms.Label
        Me.LabelMeterAux = New System.Windows.Forms.Label
        Me.LabelMeterLSN = New System.Windows.Forms.Label
        Me.LSNMeter = New System.Windows.Forms.Label
        Me.LSNVolt = New System.Windows.Forms.Label
        Me.AuxMeter = New System.Windows.Forms.Label
        Me.AuxVolt = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lID = New System.Windows.Forms.Label
        Me.LabelLWL = New System.Windows.Forms.Label
        Me.chkLWLIN = New System.Windows.Forms.CheckBox
        Me.chkVAS = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.EN54_1 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CZMAux = New System.Windows.Forms.TextBox
        Me.Line4 = New System.Windows.Forms.CheckBox
        Me.Line3 = New System.Windows.Forms.CheckBox
        Me.Line2 = New System.Windows.Forms.CheckBox
        Me.Line1 = New System.Windows.Forms.CheckBox
        Me.ModBox = New System.Windows.Forms.PictureBox
        Me.CZMRuhe = New System.Windows.Forms.TextBox
        Me.EN54_2 = New System.Windows.Forms.Label
        Me.EN54_3 = New System.Windows.Forms.Label
        Me.EN54_4 = New System.Windows.Forms.Label
        Me.BCPanel = New System.Windows.Forms.Panel
        Me.chkBattery = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.BCAuxunbuffered = New System.Windows.Forms.TextBox
        Me.BCAuxstromRuhe = New System.Windows.Forms.TextBox
        Me.BCAuxstromAlarm = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ModBox1 = New System.Windows.Forms.PictureBox
        Me.chkMain = New System.Windows.Forms.CheckBox
        Me.chkSum = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.NacPanel = New System.Windows.Forms.Panel
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.NAC2 = New System.Windows.Forms.TextBox
        Me.zlabel2 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.NAC1 = New System.Windows.Forms.TextBox
        Me.zlabel1 = New System.Windows.Forms.Label
        Me.Zone2Check = New System.Windows.Forms.CheckBox
        Me.Zone1Check = New System.Windows.Forms.CheckBox
        Me.LSNPanel = New DPanel
        Me.Label21 = New System.Windows.Forms.Label
        Me.LSNStiche = New System.Windows.Forms.TextBox
        Me.CheckATEX = New System.Windows.Forms.CheckBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.GLTmax = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.LSNGLT = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.CheckSymmetry = New System.Windows.Forms.CheckBox
        Me.LSNAUXR = New System.Windows.Forms.TextBox
        Me.LSNAUXA = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Modbox2 = New System.Windows.Forms.PictureBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.chkLoesch = New System.Windows.Forms.CheckBox
        Me.RMHPanel = New System.Windows.Forms.Panel
        Me.Feedback = New System.Windows.Forms.CheckBox
        Me.RMHBox = New System.Windows.Forms.PictureBox
        Me.UGMPanel = New System.Windows.Forms.Panel
        Me.UGM3 = New System.Windows.Forms.CheckBox
        Me.UGM2 = New System.Windows.Forms.CheckBox
        Me.UGM1 = New System.Windows.Forms.CheckBox
        Me.UGMBox = New System.Windows.Forms.PictureBox
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.BCPanel.SuspendLayout()
        Me.NacPanel.SuspendLayout()
        Me.LSNPanel.SuspendLayout()
        Me.RMHPanel.SuspendLayout()
        Me.UGMPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGrid1
        '
        Me.DataGrid1.AccessibleDescription = resources.GetString("DataGrid1.AccessibleDescription")
        Me.DataGrid1.AccessibleName = resources.GetString("DataGrid1.AccessibleName")
        Me.DataGrid1.Anchor = CType(resources.GetObject("DataGrid1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.White
        Me.DataGrid1.BackgroundImage = CType(resources.GetObject("DataGrid1.BackgroundImage"), System.Drawing.Image)
        Me.DataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid1.CaptionBackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.DataGrid1.CaptionFont = CType(resources.GetObject("DataGrid1.CaptionFont"), System.Drawing.Font)
        Me.DataGrid1.CaptionText = resources.GetString("DataGrid1.CaptionText")
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Dock = CType(resources.GetObject("DataGrid1.Dock"), System.Windows.Forms.DockStyle)
        Me.DataGrid1.Enabled = CType(resources.GetObject("DataGrid1.Enabled"), Boolean)
        Me.DataGrid1.Font = CType(resources.GetObject("DataGrid1.Font"), System.Drawing.Font)
        Me.DataGrid1.GridLineColor = System.Drawing.Color.WhiteSmoke
        Me.DataGrid1.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.ImeMode = CType(resources.GetObject("DataGrid1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DataGrid1.Location = CType(resources.GetObject("DataGrid1.Location"), System.Drawing.Point)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.RightToLeft = CType(resources.GetObject("DataGrid1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DataGrid1.Size = CType(resources.GetObject("DataGrid1.Size"), System.Drawing.Size)
        Me.DataGrid1.TabIndex = CType(resources.GetObject("DataGrid1.TabIndex"), Integer)
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.Visible = CType(resources.GetObject("DataGrid1.Visible"), Boolean)
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = resources.GetString("Panel1.AccessibleDescription")
        Me.Panel1.AccessibleName = resources.GetString("Panel1.AccessibleName")
        Me.Panel1.Anchor = CType(resources.GetObject("Panel1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = CType(resources.GetObject("Panel1.AutoScroll"), Boolean)
        Me.Panel1.AutoScrollMargin = CType(resources.GetObject("Panel1.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel1.AutoScrollMinSize = CType(resources.GetObject("Panel1.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.chkLWLOut)
        Me.Panel1.Controls.Add(Me.Redundant)
        Me.Panel1.Controls.Add(Me.AlarmstromZAux)
        Me.Panel1.Controls.Add(Me.RuhestromzAux)
        Me.Panel1.Controls.Add(Me.Neunzehnzoll)
        Me.Panel1.Controls.Add(Me.DIN)
        Me.Panel1.Controls.Add(Me.EigenAlarm)
        Me.Panel1.Controls.Add(Me.EigenRuhe)
        Me.Panel1.Controls.Add(Me.LabelAUXHead)
        Me.Panel1.Controls.Add(Me.Alarmstrom)
        Me.Panel1.Controls.Add(Me.Ruhestrom)
        Me.Panel1.Controls.Add(Me.AlarmstromZ)
        Me.Panel1.Controls.Add(Me.RuhestromZ)
        Me.Panel1.Controls.Add(Me.AlarmstromAux)
        Me.Panel1.Controls.Add(Me.RuhestromAux)
        Me.Panel1.Controls.Add(Me.LabelASaux)
        Me.Panel1.Controls.Add(Me.LabelRSaux)
        Me.Panel1.Controls.Add(Me.LabelAS)
        Me.Panel1.Controls.Add(Me.LabelRS)
        Me.Panel1.Controls.Add(Me.ZName)
        Me.Panel1.Controls.Add(Me.LName)
        Me.Panel1.Controls.Add(Me.Anzahl)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lLSNi)
        Me.Panel1.Controls.Add(Me.LabelSP)
        Me.Panel1.Controls.Add(Me.LabelLSNHead)
        Me.Panel1.Controls.Add(Me.LabelVoltAux)
        Me.Panel1.Controls.Add(Me.LabelVoltLSN)
        Me.Panel1.Controls.Add(Me.LabelRL)
        Me.Panel1.Controls.Add(Me.LabelMeterAux)
        Me.Panel1.Controls.Add(Me.LabelMeterLSN)
        Me.Panel1.Controls.Add(Me.LSNMeter)
        Me.Panel1.Controls.Add(Me.LSNVolt)
        Me.Panel1.Controls.Add(Me.AuxMeter)
        Me.Panel1.Controls.Add(Me.AuxVolt)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.lID)
        Me.Panel1.Controls.Add(Me.LabelLWL)
        Me.Panel1.Controls.Add(Me.chkLWLIN)
        Me.Panel1.Controls.Add(Me.chkVAS)
        Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel1.Enabled = CType(resources.GetObject("Panel1.Enabled"), Boolean)
        Me.Panel1.Font = CType(resources.GetObject("Panel1.Font"), System.Drawing.Font)
        Me.Panel1.ImeMode = CType(resources.GetObject("Panel1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel1.Location = CType(resources.GetObject("Panel1.Location"), System.Drawing.Point)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = CType(resources.GetObject("Panel1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.TabIndex = CType(resources.GetObject("Panel1.TabIndex"), Integer)
        Me.Panel1.Text = resources.GetString("Panel1.Text")
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'chkLWLOut
        '
        Me.chkLWLOut.AccessibleDescription = resources.GetString("chkLWLOut.AccessibleDescription")
        Me.chkLWLOut.AccessibleName = resources.GetString("chkLWLOut.AccessibleName")
        Me.chkLWLOut.Anchor = CType(resources.GetObject("chkLWLOut.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkLWLOut.Appearance = CType(resources.GetObject("chkLWLOut.Appearance"), System.Windows.Forms.Appearance)
        Me.chkLWLOut.BackgroundImage = CType(resources.GetObject("chkLWLOut.BackgroundImage"), System.Drawing.Image)
        Me.chkLWLOut.CheckAlign = CType(resources.GetObject("chkLWLOut.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkLWLOut.Dock = CType(resources.GetObject("chkLWLOut.Dock"), System.Windows.Forms.DockStyle)
        Me.chkLWLOut.Enabled = CType(resources.GetObject("chkLWLOut.Enabled"), Boolean)
        Me.chkLWLOut.FlatStyle = CType(resources.GetObject("chkLWLOut.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkLWLOut.Font = CType(resources.GetObject("chkLWLOut.Font"), System.Drawing.Font)
        Me.chkLWLOut.Image = CType(resources.GetObject("chkLWLOut.Image"), System.Drawing.Image)
        Me.chkLWLOut.ImageAlign = CType(resources.GetObject("chkLWLOut.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkLWLOut.ImageIndex = CType(resources.GetObject("chkLWLOut.ImageIndex"), Integer)
        Me.chkLWLOut.ImeMode = CType(resources.GetObject("chkLWLOut.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkLWLOut.Location = CType(resources.GetObject("chkLWLOut.Location"), System.Drawing.Point)
        Me.chkLWLOut.Name = "chkLWLOut"
        Me.chkLWLOut.RightToLeft = CType(resources.GetObject("chkLWLOut.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkLWLOut.Size = CType(resources.GetObject("chkLWLOut.Size"), System.Drawing.Size)
        Me.chkLWLOut.TabIndex = CType(resources.GetObject("chkLWLOut.TabIndex"), Integer)
        Me.chkLWLOut.Text = resources.GetString("chkLWLOut.Text")
        Me.chkLWLOut.TextAlign = CType(resources.GetObject("chkLWLOut.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkLWLOut.Visible = CType(resources.GetObject("chkLWLOut.Visible"), Boolean)
        '
        'Redundant
        '
        Me.Redundant.AccessibleDescription = resources.GetString("Redundant.AccessibleDescription")
        Me.Redundant.AccessibleName = resources.GetString("Redundant.AccessibleName")
        Me.Redundant.Anchor = CType(resources.GetObject("Redundant.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Redundant.Appearance = CType(resources.GetObject("Redundant.Appearance"), System.Windows.Forms.Appearance)
        Me.Redundant.AutoCheck = False
        Me.Redundant.BackgroundImage = CType(resources.GetObject("Redundant.BackgroundImage"), System.Drawing.Image)
        Me.Redundant.CheckAlign = CType(resources.GetObject("Redundant.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Redundant.Dock = CType(resources.GetObject("Redundant.Dock"), System.Windows.Forms.DockStyle)
        Me.Redundant.Enabled = CType(resources.GetObject("Redundant.Enabled"), Boolean)
        Me.Redundant.FlatStyle = CType(resources.GetObject("Redundant.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Redundant.Font = CType(resources.GetObject("Redundant.Font"), System.Drawing.Font)
        Me.Redundant.Image = CType(resources.GetObject("Redundant.Image"), System.Drawing.Image)
        Me.Redundant.ImageAlign = CType(resources.GetObject("Redundant.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Redundant.ImageIndex = CType(resources.GetObject("Redundant.ImageIndex"), Integer)
        Me.Redundant.ImeMode = CType(resources.GetObject("Redundant.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Redundant.Location = CType(resources.GetObject("Redundant.Location"), System.Drawing.Point)
        Me.Redundant.Name = "Redundant"
        Me.Redundant.RightToLeft = CType(resources.GetObject("Redundant.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Redundant.Size = CType(resources.GetObject("Redundant.Size"), System.Drawing.Size)
        Me.Redundant.TabIndex = CType(resources.GetObject("Redundant.TabIndex"), Integer)
        Me.Redundant.Text = resources.GetString("Redundant.Text")
        Me.Redundant.TextAlign = CType(resources.GetObject("Redundant.TextAlign"), System.Drawing.ContentAlignment)
        Me.Redundant.Visible = CType(resources.GetObject("Redundant.Visible"), Boolean)
        '
        'AlarmstromZAux
        '
        Me.AlarmstromZAux.AccessibleDescription = resources.GetString("AlarmstromZAux.AccessibleDescription")
        Me.AlarmstromZAux.AccessibleName = resources.GetString("AlarmstromZAux.AccessibleName")
        Me.AlarmstromZAux.Anchor = CType(resources.GetObject("AlarmstromZAux.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AlarmstromZAux.AutoSize = CType(resources.GetObject("AlarmstromZAux.AutoSize"), Boolean)
        Me.AlarmstromZAux.BackColor = System.Drawing.Color.Transparent
        Me.AlarmstromZAux.Dock = CType(resources.GetObject("AlarmstromZAux.Dock"), System.Windows.Forms.DockStyle)
        Me.AlarmstromZAux.Enabled = CType(resources.GetObject("AlarmstromZAux.Enabled"), Boolean)
        Me.AlarmstromZAux.Font = CType(resources.GetObject("AlarmstromZAux.Font"), System.Drawing.Font)
        Me.AlarmstromZAux.Image = CType(resources.GetObject("AlarmstromZAux.Image"), System.Drawing.Image)
        Me.AlarmstromZAux.ImageAlign = CType(resources.GetObject("AlarmstromZAux.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AlarmstromZAux.ImageIndex = CType(resources.GetObject("AlarmstromZAux.ImageIndex"), Integer)
        Me.AlarmstromZAux.ImeMode = CType(resources.GetObject("AlarmstromZAux.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AlarmstromZAux.Location = CType(resources.GetObject("AlarmstromZAux.Location"), System.Drawing.Point)
        Me.AlarmstromZAux.Name = "AlarmstromZAux"
        Me.AlarmstromZAux.RightToLeft = CType(resources.GetObject("AlarmstromZAux.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AlarmstromZAux.Size = CType(resources.GetObject("AlarmstromZAux.Size"), System.Drawing.Size)
        Me.AlarmstromZAux.TabIndex = CType(resources.GetObject("AlarmstromZAux.TabIndex"), Integer)
        Me.AlarmstromZAux.Text = resources.GetString("AlarmstromZAux.Text")
        Me.AlarmstromZAux.TextAlign = CType(resources.GetObject("AlarmstromZAux.TextAlign"), System.Drawing.ContentAlignment)
        Me.AlarmstromZAux.Visible = CType(resources.GetObject("AlarmstromZAux.Visible"), Boolean)
        '
        'RuhestromzAux
        '
        Me.RuhestromzAux.AccessibleDescription = resources.GetString("RuhestromzAux.AccessibleDescription")
        Me.RuhestromzAux.AccessibleName = resources.GetString("RuhestromzAux.AccessibleName")
        Me.RuhestromzAux.Anchor = CType(resources.GetObject("RuhestromzAux.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.RuhestromzAux.AutoSize = CType(resources.GetObject("RuhestromzAux.AutoSize"), Boolean)
        Me.RuhestromzAux.BackColor = System.Drawing.Color.Transparent
        Me.RuhestromzAux.Dock = CType(resources.GetObject("RuhestromzAux.Dock"), System.Windows.Forms.DockStyle)
        Me.RuhestromzAux.Enabled = CType(resources.GetObject("RuhestromzAux.Enabled"), Boolean)
        Me.RuhestromzAux.Font = CType(resources.GetObject("RuhestromzAux.Font"), System.Drawing.Font)
        Me.RuhestromzAux.Image = CType(resources.GetObject("RuhestromzAux.Image"), System.Drawing.Image)
        Me.RuhestromzAux.ImageAlign = CType(resources.GetObject("RuhestromzAux.ImageAlign"), System.Drawing.ContentAlignment)
        Me.RuhestromzAux.ImageIndex = CType(resources.GetObject("RuhestromzAux.ImageIndex"), Integer)
        Me.RuhestromzAux.ImeMode = CType(resources.GetObject("RuhestromzAux.ImeMode"), System.Windows.Forms.ImeMode)
        Me.RuhestromzAux.Location = CType(resources.GetObject("RuhestromzAux.Location"), System.Drawing.Point)
        Me.RuhestromzAux.Name = "RuhestromzAux"
        Me.RuhestromzAux.RightToLeft = CType(resources.GetObject("RuhestromzAux.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.RuhestromzAux.Size = CType(resources.GetObject("RuhestromzAux.Size"), System.Drawing.Size)
        Me.RuhestromzAux.TabIndex = CType(resources.GetObject("RuhestromzAux.TabIndex"), Integer)
        Me.RuhestromzAux.Text = resources.GetString("RuhestromzAux.Text")
        Me.RuhestromzAux.TextAlign = CType(resources.GetObject("RuhestromzAux.TextAlign"), System.Drawing.ContentAlignment)
        Me.RuhestromzAux.Visible = CType(resources.GetObject("RuhestromzAux.Visible"), Boolean)
        '
        'Neunzehnzoll
        '
        Me.Neunzehnzoll.AccessibleDescription = resources.GetString("Neunzehnzoll.AccessibleDescription")
        Me.Neunzehnzoll.AccessibleName = resources.GetString("Neunzehnzoll.AccessibleName")
        Me.Neunzehnzoll.Anchor = CType(resources.GetObject("Neunzehnzoll.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Neunzehnzoll.Appearance = CType(resources.GetObject("Neunzehnzoll.Appearance"), System.Windows.Forms.Appearance)
        Me.Neunzehnzoll.AutoCheck = False
        Me.Neunzehnzoll.BackgroundImage = CType(resources.GetObject("Neunzehnzoll.BackgroundImage"), System.Drawing.Image)
        Me.Neunzehnzoll.CheckAlign = CType(resources.GetObject("Neunzehnzoll.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Neunzehnzoll.Dock = CType(resources.GetObject("Neunzehnzoll.Dock"), System.Windows.Forms.DockStyle)
        Me.Neunzehnzoll.Enabled = CType(resources.GetObject("Neunzehnzoll.Enabled"), Boolean)
        Me.Neunzehnzoll.FlatStyle = CType(resources.GetObject("Neunzehnzoll.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Neunzehnzoll.Font = CType(resources.GetObject("Neunzehnzoll.Font"), System.Drawing.Font)
        Me.Neunzehnzoll.Image = CType(resources.GetObject("Neunzehnzoll.Image"), System.Drawing.Image)
        Me.Neunzehnzoll.ImageAlign = CType(resources.GetObject("Neunzehnzoll.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Neunzehnzoll.ImageIndex = CType(resources.GetObject("Neunzehnzoll.ImageIndex"), Integer)
        Me.Neunzehnzoll.ImeMode = CType(resources.GetObject("Neunzehnzoll.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Neunzehnzoll.Location = CType(resources.GetObject("Neunzehnzoll.Location"), System.Drawing.Point)
        Me.Neunzehnzoll.Name = "Neunzehnzoll"
        Me.Neunzehnzoll.RightToLeft = CType(resources.GetObject("Neunzehnzoll.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Neunzehnzoll.Size = CType(resources.GetObject("Neunzehnzoll.Size"), System.Drawing.Size)
        Me.Neunzehnzoll.TabIndex = CType(resources.GetObject("Neunzehnzoll.TabIndex"), Integer)
        Me.Neunzehnzoll.Text = resources.GetString("Neunzehnzoll.Text")
        Me.Neunzehnzoll.TextAlign = CType(resources.GetObject("Neunzehnzoll.TextAlign"), System.Drawing.ContentAlignment)
        Me.Neunzehnzoll.Visible = CType(resources.GetObject("Neunzehnzoll.Visible"), Boolean)
        '
        'DIN
        '
        Me.DIN.AccessibleDescription = resources.GetString("DIN.AccessibleDescription")
        Me.DIN.AccessibleName = resources.GetString("DIN.AccessibleName")
        Me.DIN.Anchor = CType(resources.GetObject("DIN.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DIN.Appearance = CType(resources.GetObject("DIN.Appearance"), System.Windows.Forms.Appearance)
        Me.DIN.BackgroundImage = CType(resources.GetObject("DIN.BackgroundImage"), System.Drawing.Image)
        Me.DIN.CheckAlign = CType(resources.GetObject("DIN.CheckAlign"), System.Drawing.ContentAlignment)
        Me.DIN.Dock = CType(resources.GetObject("DIN.Dock"), System.Windows.Forms.DockStyle)
        Me.DIN.Enabled = CType(resources.GetObject("DIN.Enabled"), Boolean)
        Me.DIN.FlatStyle = CType(resources.GetObject("DIN.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.DIN.Font = CType(resources.GetObject("DIN.Font"), System.Drawing.Font)
        Me.DIN.Image = CType(resources.GetObject("DIN.Image"), System.Drawing.Image)
        Me.DIN.ImageAlign = CType(resources.GetObject("DIN.ImageAlign"), System.Drawing.ContentAlignment)
        Me.DIN.ImageIndex = CType(resources.GetObject("DIN.ImageIndex"), Integer)
        Me.DIN.ImeMode = CType(resources.GetObject("DIN.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DIN.Location = CType(resources.GetObject("DIN.Location"), System.Drawing.Point)
        Me.DIN.Name = "DIN"
        Me.DIN.RightToLeft = CType(resources.GetObject("DIN.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DIN.Size = CType(resources.GetObject("DIN.Size"), System.Drawing.Size)
        Me.DIN.TabIndex = CType(resources.GetObject("DIN.TabIndex"), Integer)
        Me.DIN.Text = resources.GetString("DIN.Text")
        Me.DIN.TextAlign = CType(resources.GetObject("DIN.TextAlign"), System.Drawing.ContentAlignment)
        Me.DIN.Visible = CType(resources.GetObject("DIN.Visible"), Boolean)
        '
        'EigenAlarm
        '
        Me.EigenAlarm.AccessibleDescription = resources.GetString("EigenAlarm.AccessibleDescription")
        Me.EigenAlarm.AccessibleName = resources.GetString("EigenAlarm.AccessibleName")
        Me.EigenAlarm.Anchor = CType(resources.GetObject("EigenAlarm.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EigenAlarm.AutoSize = CType(resources.GetObject("EigenAlarm.AutoSize"), Boolean)
        Me.EigenAlarm.BackColor = System.Drawing.Color.Transparent
        Me.EigenAlarm.Dock = CType(resources.GetObject("EigenAlarm.Dock"), System.Windows.Forms.DockStyle)
        Me.EigenAlarm.Enabled = CType(resources.GetObject("EigenAlarm.Enabled"), Boolean)
        Me.EigenAlarm.Font = CType(resources.GetObject("EigenAlarm.Font"), System.Drawing.Font)
        Me.EigenAlarm.Image = CType(resources.GetObject("EigenAlarm.Image"), System.Drawing.Image)
        Me.EigenAlarm.ImageAlign = CType(resources.GetObject("EigenAlarm.ImageAlign"), System.Drawing.ContentAlignment)
        Me.EigenAlarm.ImageIndex = CType(resources.GetObject("EigenAlarm.ImageIndex"), Integer)
        Me.EigenAlarm.ImeMode = CType(resources.GetObject("EigenAlarm.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EigenAlarm.Location = CType(resources.GetObject("EigenAlarm.Location"), System.Drawing.Point)
        Me.EigenAlarm.Name = "EigenAlarm"
        Me.EigenAlarm.RightToLeft = CType(resources.GetObject("EigenAlarm.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EigenAlarm.Size = CType(resources.GetObject("EigenAlarm.Size"), System.Drawing.Size)
        Me.EigenAlarm.TabIndex = CType(resources.GetObject("EigenAlarm.TabIndex"), Integer)
        Me.EigenAlarm.Text = resources.GetString("EigenAlarm.Text")
        Me.EigenAlarm.TextAlign = CType(resources.GetObject("EigenAlarm.TextAlign"), System.Drawing.ContentAlignment)
        Me.EigenAlarm.Visible = CType(resources.GetObject("EigenAlarm.Visible"), Boolean)
        '
        'EigenRuhe
        '
        Me.EigenRuhe.AccessibleDescription = resources.GetString("EigenRuhe.AccessibleDescription")
        Me.EigenRuhe.AccessibleName = resources.GetString("EigenRuhe.AccessibleName")
        Me.EigenRuhe.Anchor = CType(resources.GetObject("EigenRuhe.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EigenRuhe.AutoSize = CType(resources.GetObject("EigenRuhe.AutoSize"), Boolean)
        Me.EigenRuhe.BackColor = System.Drawing.Color.Transparent
        Me.EigenRuhe.Dock = CType(resources.GetObject("EigenRuhe.Dock"), System.Windows.Forms.DockStyle)
        Me.EigenRuhe.Enabled = CType(resources.GetObject("EigenRuhe.Enabled"), Boolean)
        Me.EigenRuhe.Font = CType(resources.GetObject("EigenRuhe.Font"), System.Drawing.Font)
        Me.EigenRuhe.Image = CType(resources.GetObject("EigenRuhe.Image"), System.Drawing.Image)
        Me.EigenRuhe.ImageAlign = CType(resources.GetObject("EigenRuhe.ImageAlign"), System.Drawing.ContentAlignment)
        Me.EigenRuhe.ImageIndex = CType(resources.GetObject("EigenRuhe.ImageIndex"), Integer)
        Me.EigenRuhe.ImeMode = CType(resources.GetObject("EigenRuhe.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EigenRuhe.Location = CType(resources.GetObject("EigenRuhe.Location"), System.Drawing.Point)
        Me.EigenRuhe.Name = "EigenRuhe"
        Me.EigenRuhe.RightToLeft = CType(resources.GetObject("EigenRuhe.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EigenRuhe.Size = CType(resources.GetObject("EigenRuhe.Size"), System.Drawing.Size)
        Me.EigenRuhe.TabIndex = CType(resources.GetObject("EigenRuhe.TabIndex"), Integer)
        Me.EigenRuhe.Text = resources.GetString("EigenRuhe.Text")
        Me.EigenRuhe.TextAlign = CType(resources.GetObject("EigenRuhe.TextAlign"), System.Drawing.ContentAlignment)
        Me.EigenRuhe.Visible = CType(resources.GetObject("EigenRuhe.Visible"), Boolean)
        '
        'LabelAUXHead
        '
        Me.LabelAUXHead.AccessibleDescription = resources.GetString("LabelAUXHead.AccessibleDescription")
        Me.LabelAUXHead.AccessibleName = resources.GetString("LabelAUXHead.AccessibleName")
        Me.LabelAUXHead.Anchor = CType(resources.GetObject("LabelAUXHead.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelAUXHead.AutoSize = CType(resources.GetObject("LabelAUXHead.AutoSize"), Boolean)
        Me.LabelAUXHead.Dock = CType(resources.GetObject("LabelAUXHead.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelAUXHead.Enabled = CType(resources.GetObject("LabelAUXHead.Enabled"), Boolean)
        Me.LabelAUXHead.Font = CType(resources.GetObject("LabelAUXHead.Font"), System.Drawing.Font)
        Me.LabelAUXHead.Image = CType(resources.GetObject("LabelAUXHead.Image"), System.Drawing.Image)
        Me.LabelAUXHead.ImageAlign = CType(resources.GetObject("LabelAUXHead.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelAUXHead.ImageIndex = CType(resources.GetObject("LabelAUXHead.ImageIndex"), Integer)
        Me.LabelAUXHead.ImeMode = CType(resources.GetObject("LabelAUXHead.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelAUXHead.Location = CType(resources.GetObject("LabelAUXHead.Location"), System.Drawing.Point)
        Me.LabelAUXHead.Name = "LabelAUXHead"
        Me.LabelAUXHead.RightToLeft = CType(resources.GetObject("LabelAUXHead.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelAUXHead.Size = CType(resources.GetObject("LabelAUXHead.Size"), System.Drawing.Size)
        Me.LabelAUXHead.TabIndex = CType(resources.GetObject("LabelAUXHead.TabIndex"), Integer)
        Me.LabelAUXHead.Text = resources.GetString("LabelAUXHead.Text")
        Me.LabelAUXHead.TextAlign = CType(resources.GetObject("LabelAUXHead.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelAUXHead.Visible = CType(resources.GetObject("LabelAUXHead.Visible"), Boolean)
        '
        'Alarmstrom
        '
        Me.Alarmstrom.AccessibleDescription = resources.GetString("Alarmstrom.AccessibleDescription")
        Me.Alarmstrom.AccessibleName = resources.GetString("Alarmstrom.AccessibleName")
        Me.Alarmstrom.Anchor = CType(resources.GetObject("Alarmstrom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Alarmstrom.AutoSize = CType(resources.GetObject("Alarmstrom.AutoSize"), Boolean)
        Me.Alarmstrom.BackColor = System.Drawing.Color.Transparent
        Me.Alarmstrom.Dock = CType(resources.GetObject("Alarmstrom.Dock"), System.Windows.Forms.DockStyle)
        Me.Alarmstrom.Enabled = CType(resources.GetObject("Alarmstrom.Enabled"), Boolean)
        Me.Alarmstrom.Font = CType(resources.GetObject("Alarmstrom.Font"), System.Drawing.Font)
        Me.Alarmstrom.Image = CType(resources.GetObject("Alarmstrom.Image"), System.Drawing.Image)
        Me.Alarmstrom.ImageAlign = CType(resources.GetObject("Alarmstrom.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Alarmstrom.ImageIndex = CType(resources.GetObject("Alarmstrom.ImageIndex"), Integer)
        Me.Alarmstrom.ImeMode = CType(resources.GetObject("Alarmstrom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Alarmstrom.Location = CType(resources.GetObject("Alarmstrom.Location"), System.Drawing.Point)
        Me.Alarmstrom.Name = "Alarmstrom"
        Me.Alarmstrom.RightToLeft = CType(resources.GetObject("Alarmstrom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Alarmstrom.Size = CType(resources.GetObject("Alarmstrom.Size"), System.Drawing.Size)
        Me.Alarmstrom.TabIndex = CType(resources.GetObject("Alarmstrom.TabIndex"), Integer)
        Me.Alarmstrom.Text = resources.GetString("Alarmstrom.Text")
        Me.Alarmstrom.TextAlign = CType(resources.GetObject("Alarmstrom.TextAlign"), System.Drawing.ContentAlignment)
        Me.Alarmstrom.Visible = CType(resources.GetObject("Alarmstrom.Visible"), Boolean)
        '
        'Ruhestrom
        '
        Me.Ruhestrom.AccessibleDescription = resources.GetString("Ruhestrom.AccessibleDescription")
        Me.Ruhestrom.AccessibleName = resources.GetString("Ruhestrom.AccessibleName")
        Me.Ruhestrom.Anchor = CType(resources.GetObject("Ruhestrom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Ruhestrom.AutoSize = CType(resources.GetObject("Ruhestrom.AutoSize"), Boolean)
        Me.Ruhestrom.BackColor = System.Drawing.Color.Transparent
        Me.Ruhestrom.Dock = CType(resources.GetObject("Ruhestrom.Dock"), System.Windows.Forms.DockStyle)
        Me.Ruhestrom.Enabled = CType(resources.GetObject("Ruhestrom.Enabled"), Boolean)
        Me.Ruhestrom.Font = CType(resources.GetObject("Ruhestrom.Font"), System.Drawing.Font)
        Me.Ruhestrom.Image = CType(resources.GetObject("Ruhestrom.Image"), System.Drawing.Image)
        Me.Ruhestrom.ImageAlign = CType(resources.GetObject("Ruhestrom.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Ruhestrom.ImageIndex = CType(resources.GetObject("Ruhestrom.ImageIndex"), Integer)
        Me.Ruhestrom.ImeMode = CType(resources.GetObject("Ruhestrom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Ruhestrom.Location = CType(resources.GetObject("Ruhestrom.Location"), System.Drawing.Point)
        Me.Ruhestrom.Name = "Ruhestrom"
        Me.Ruhestrom.RightToLeft = CType(resources.GetObject("Ruhestrom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Ruhestrom.Size = CType(resources.GetObject("Ruhestrom.Size"), System.Drawing.Size)
        Me.Ruhestrom.TabIndex = CType(resources.GetObject("Ruhestrom.TabIndex"), Integer)
        Me.Ruhestrom.Text = resources.GetString("Ruhestrom.Text")
        Me.Ruhestrom.TextAlign = CType(resources.GetObject("Ruhestrom.TextAlign"), System.Drawing.ContentAlignment)
        Me.Ruhestrom.Visible = CType(resources.GetObject("Ruhestrom.Visible"), Boolean)
        '
        'AlarmstromZ
        '
        Me.AlarmstromZ.AccessibleDescription = resources.GetString("AlarmstromZ.AccessibleDescription")
        Me.AlarmstromZ.AccessibleName = resources.GetString("AlarmstromZ.AccessibleName")
        Me.AlarmstromZ.Anchor = CType(resources.GetObject("AlarmstromZ.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AlarmstromZ.AutoSize = CType(resources.GetObject("AlarmstromZ.AutoSize"), Boolean)
        Me.AlarmstromZ.BackColor = System.Drawing.Color.Transparent
        Me.AlarmstromZ.Dock = CType(resources.GetObject("AlarmstromZ.Dock"), System.Windows.Forms.DockStyle)
        Me.AlarmstromZ.Enabled = CType(resources.GetObject("AlarmstromZ.Enabled"), Boolean)
        Me.AlarmstromZ.Font = CType(resources.GetObject("AlarmstromZ.Font"), System.Drawing.Font)
        Me.AlarmstromZ.Image = CType(resources.GetObject("AlarmstromZ.Image"), System.Drawing.Image)
        Me.AlarmstromZ.ImageAlign = CType(resources.GetObject("AlarmstromZ.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AlarmstromZ.ImageIndex = CType(resources.GetObject("AlarmstromZ.ImageIndex"), Integer)
        Me.AlarmstromZ.ImeMode = CType(resources.GetObject("AlarmstromZ.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AlarmstromZ.Location = CType(resources.GetObject("AlarmstromZ.Location"), System.Drawing.Point)
        Me.AlarmstromZ.Name = "AlarmstromZ"
        Me.AlarmstromZ.RightToLeft = CType(resources.GetObject("AlarmstromZ.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AlarmstromZ.Size = CType(resources.GetObject("AlarmstromZ.Size"), System.Drawing.Size)
        Me.AlarmstromZ.TabIndex = CType(resources.GetObject("AlarmstromZ.TabIndex"), Integer)
        Me.AlarmstromZ.Text = resources.GetString("AlarmstromZ.Text")
        Me.AlarmstromZ.TextAlign = CType(resources.GetObject("AlarmstromZ.TextAlign"), System.Drawing.ContentAlignment)
        Me.AlarmstromZ.Visible = CType(resources.GetObject("AlarmstromZ.Visible"), Boolean)
        '
        'RuhestromZ
        '
        Me.RuhestromZ.AccessibleDescription = resources.GetString("RuhestromZ.AccessibleDescription")
        Me.RuhestromZ.AccessibleName = resources.GetString("RuhestromZ.AccessibleName")
        Me.RuhestromZ.Anchor = CType(resources.GetObject("RuhestromZ.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.RuhestromZ.AutoSize = CType(resources.GetObject("RuhestromZ.AutoSize"), Boolean)
        Me.RuhestromZ.BackColor = System.Drawing.Color.Transparent
        Me.RuhestromZ.Dock = CType(resources.GetObject("RuhestromZ.Dock"), System.Windows.Forms.DockStyle)
        Me.RuhestromZ.Enabled = CType(resources.GetObject("RuhestromZ.Enabled"), Boolean)
        Me.RuhestromZ.Font = CType(resources.GetObject("RuhestromZ.Font"), System.Drawing.Font)
        Me.RuhestromZ.Image = CType(resources.GetObject("RuhestromZ.Image"), System.Drawing.Image)
        Me.RuhestromZ.ImageAlign = CType(resources.GetObject("RuhestromZ.ImageAlign"), System.Drawing.ContentAlignment)
        Me.RuhestromZ.ImageIndex = CType(resources.GetObject("RuhestromZ.ImageIndex"), Integer)
        Me.RuhestromZ.ImeMode = CType(resources.GetObject("RuhestromZ.ImeMode"), System.Windows.Forms.ImeMode)
        Me.RuhestromZ.Location = CType(resources.GetObject("RuhestromZ.Location"), System.Drawing.Point)
        Me.RuhestromZ.Name = "RuhestromZ"
        Me.RuhestromZ.RightToLeft = CType(resources.GetObject("RuhestromZ.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.RuhestromZ.Size = CType(resources.GetObject("RuhestromZ.Size"), System.Drawing.Size)
        Me.RuhestromZ.TabIndex = CType(resources.GetObject("RuhestromZ.TabIndex"), Integer)
        Me.RuhestromZ.Text = resources.GetString("RuhestromZ.Text")
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
    End Sub
End Class
