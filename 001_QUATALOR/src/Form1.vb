Imports dbAutoTrack
Imports System.ComponentModel.Design
Imports System.Drawing.Printing
Imports DataSetHelper
Imports System.Threading
Imports dbAutoTrack.PDFWriter
Imports System.Diagnostics
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PlanPanel = New System.Windows.Forms.Panel
        Me.Plan = New System.Windows.Forms.PictureBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.ListBox1 = New QUATALOR.DListbox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.NormPanel = New QUATALOR.DPanel
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListPanel = New System.Windows.Forms.Panel
        Me.Stückliste = New System.Windows.Forms.DataGrid
        Me.ImageList4 = New System.Windows.Forms.ImageList(Me.components)
        Me.DataPanel = New System.Windows.Forms.Panel
        Me.StromPanel = New System.Windows.Forms.PictureBox
        Me.pdfbox = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ZoomLabel = New System.Windows.Forms.Label
        Me.StandardLabel = New System.Windows.Forms.Label
        Me.ModulList = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList5 = New System.Windows.Forms.ImageList(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Search = New System.Windows.Forms.TextBox
        Me.hiddenlabel = New System.Windows.Forms.Label
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.PlanPanel.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        CType(Me.Stückliste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DataPanel.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PlanPanel
        '
        Me.PlanPanel.AccessibleDescription = resources.GetString("PlanPanel.AccessibleDescription")
        Me.PlanPanel.AccessibleName = resources.GetString("PlanPanel.AccessibleName")
        Me.PlanPanel.Anchor = CType(resources.GetObject("PlanPanel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PlanPanel.AutoScroll = CType(resources.GetObject("PlanPanel.AutoScroll"), Boolean)
        Me.PlanPanel.AutoScrollMargin = CType(resources.GetObject("PlanPanel.AutoScrollMargin"), System.Drawing.Size)
        Me.PlanPanel.AutoScrollMinSize = CType(resources.GetObject("PlanPanel.AutoScrollMinSize"), System.Drawing.Size)
        Me.PlanPanel.BackColor = System.Drawing.Color.White
        Me.PlanPanel.BackgroundImage = CType(resources.GetObject("PlanPanel.BackgroundImage"), System.Drawing.Image)
        Me.PlanPanel.Controls.Add(Me.Plan)
        Me.PlanPanel.Dock = CType(resources.GetObject("PlanPanel.Dock"), System.Windows.Forms.DockStyle)
        Me.PlanPanel.Enabled = CType(resources.GetObject("PlanPanel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.PlanPanel, resources.GetString("PlanPanel.Error"))
        Me.PlanPanel.Font = CType(resources.GetObject("PlanPanel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.PlanPanel, CType(resources.GetObject("PlanPanel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.PlanPanel, CType(resources.GetObject("PlanPanel.IconPadding"), Integer))
        Me.PlanPanel.ImeMode = CType(resources.GetObject("PlanPanel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PlanPanel.Location = CType(resources.GetObject("PlanPanel.Location"), System.Drawing.Point)
        Me.PlanPanel.Name = "PlanPanel"
        Me.PlanPanel.RightToLeft = CType(resources.GetObject("PlanPanel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PlanPanel.Size = CType(resources.GetObject("PlanPanel.Size"), System.Drawing.Size)
        Me.PlanPanel.TabIndex = CType(resources.GetObject("PlanPanel.TabIndex"), Integer)
        Me.PlanPanel.Text = resources.GetString("PlanPanel.Text")
        Me.PlanPanel.Visible = CType(resources.GetObject("PlanPanel.Visible"), Boolean)
        '
        'Plan
        '
        Me.Plan.AccessibleDescription = resources.GetString("Plan.AccessibleDescription")
        Me.Plan.AccessibleName = resources.GetString("Plan.AccessibleName")
        Me.Plan.Anchor = CType(resources.GetObject("Plan.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Plan.BackgroundImage = CType(resources.GetObject("Plan.BackgroundImage"), System.Drawing.Image)
        Me.Plan.ContextMenu = Me.ContextMenu1
        Me.Plan.Dock = CType(resources.GetObject("Plan.Dock"), System.Windows.Forms.DockStyle)
        Me.Plan.Enabled = CType(resources.GetObject("Plan.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.Plan, resources.GetString("Plan.Error"))
        Me.Plan.Font = CType(resources.GetObject("Plan.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.Plan, CType(resources.GetObject("Plan.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.Plan, CType(resources.GetObject("Plan.IconPadding"), Integer))
        Me.Plan.Image = CType(resources.GetObject("Plan.Image"), System.Drawing.Image)
        Me.Plan.ImeMode = CType(resources.GetObject("Plan.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Plan.Location = CType(resources.GetObject("Plan.Location"), System.Drawing.Point)
        Me.Plan.Name = "Plan"
        Me.Plan.RightToLeft = CType(resources.GetObject("Plan.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Plan.Size = CType(resources.GetObject("Plan.Size"), System.Drawing.Size)
        Me.Plan.SizeMode = CType(resources.GetObject("Plan.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.Plan.TabIndex = CType(resources.GetObject("Plan.TabIndex"), Integer)
        Me.Plan.TabStop = False
        Me.Plan.Text = resources.GetString("Plan.Text")
        Me.Plan.Visible = CType(resources.GetObject("Plan.Visible"), Boolean)
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4})
        Me.ContextMenu1.RightToLeft = CType(resources.GetObject("ContextMenu1.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'MenuItem1
        '
        Me.MenuItem1.Enabled = CType(resources.GetObject("MenuItem1.Enabled"), Boolean)
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Shortcut = CType(resources.GetObject("MenuItem1.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem1.ShowShortcut = CType(resources.GetObject("MenuItem1.ShowShortcut"), Boolean)
        Me.MenuItem1.Text = resources.GetString("MenuItem1.Text")
        Me.MenuItem1.Visible = CType(resources.GetObject("MenuItem1.Visible"), Boolean)
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = CType(resources.GetObject("MenuItem2.Enabled"), Boolean)
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Shortcut = CType(resources.GetObject("MenuItem2.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem2.ShowShortcut = CType(resources.GetObject("MenuItem2.ShowShortcut"), Boolean)
        Me.MenuItem2.Text = resources.GetString("MenuItem2.Text")
        Me.MenuItem2.Visible = CType(resources.GetObject("MenuItem2.Visible"), Boolean)
        '
        'MenuItem3
        '
        Me.MenuItem3.Enabled = CType(resources.GetObject("MenuItem3.Enabled"), Boolean)
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Shortcut = CType(resources.GetObject("MenuItem3.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem3.ShowShortcut = CType(resources.GetObject("MenuItem3.ShowShortcut"), Boolean)
        Me.MenuItem3.Text = resources.GetString("MenuItem3.Text")
        Me.MenuItem3.Visible = CType(resources.GetObject("MenuItem3.Visible"), Boolean)
        '
        'ListBox1
        '
        Me.ListBox1.AccessibleDescription = resources.GetString("ListBox1.AccessibleDescription")
        Me.ListBox1.AccessibleName = resources.GetString("ListBox1.AccessibleName")
        Me.ListBox1.AllowDrop = True
        Me.ListBox1.Anchor = CType(resources.GetObject("ListBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.BackColor = System.Drawing.Color.White
        Me.ListBox1.BackgroundImage = CType(resources.GetObject("ListBox1.BackgroundImage"), System.Drawing.Image)
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBox1.ColumnWidth = CType(resources.GetObject("ListBox1.ColumnWidth"), Integer)
        Me.ListBox1.Dock = CType(resources.GetObject("ListBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.ListBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox1.Enabled = CType(resources.GetObject("ListBox1.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.ListBox1, resources.GetString("ListBox1.Error"))
        Me.ListBox1.Font = CType(resources.GetObject("ListBox1.Font"), System.Drawing.Font)
        Me.ListBox1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ListBox1.HorizontalExtent = CType(resources.GetObject("ListBox1.HorizontalExtent"), Integer)
        Me.ListBox1.HorizontalScrollbar = CType(resources.GetObject("ListBox1.HorizontalScrollbar"), Boolean)
        Me.ErrorProvider1.SetIconAlignment(Me.ListBox1, CType(resources.GetObject("ListBox1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.ListBox1, CType(resources.GetObject("ListBox1.IconPadding"), Integer))
        Me.ListBox1.ImeMode = CType(resources.GetObject("ListBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ListBox1.IntegralHeight = CType(resources.GetObject("ListBox1.IntegralHeight"), Boolean)
        Me.ListBox1.ItemHeight = CType(resources.GetObject("ListBox1.ItemHeight"), Integer)
        Me.ListBox1.Location = CType(resources.GetObject("ListBox1.Location"), System.Drawing.Point)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.RightToLeft = CType(resources.GetObject("ListBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ListBox1.ScrollAlwaysVisible = CType(resources.GetObject("ListBox1.ScrollAlwaysVisible"), Boolean)
        Me.ListBox1.Size = CType(resources.GetObject("ListBox1.Size"), System.Drawing.Size)
        Me.ListBox1.TabIndex = CType(resources.GetObject("ListBox1.TabIndex"), Integer)
        Me.ListBox1.Visible = CType(resources.GetObject("ListBox1.Visible"), Boolean)
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = CType(resources.GetObject("ImageList1.ImageSize"), System.Drawing.Size)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'NormPanel
        '
        Me.NormPanel.AccessibleDescription = resources.GetString("NormPanel.AccessibleDescription")
        Me.NormPanel.AccessibleName = resources.GetString("NormPanel.AccessibleName")
        Me.NormPanel.Anchor = CType(resources.GetObject("NormPanel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NormPanel.AutoScroll = CType(resources.GetObject("NormPanel.AutoScroll"), Boolean)
        Me.NormPanel.AutoScrollMargin = CType(resources.GetObject("NormPanel.AutoScrollMargin"), System.Drawing.Size)
        Me.NormPanel.AutoScrollMinSize = CType(resources.GetObject("NormPanel.AutoScrollMinSize"), System.Drawing.Size)
        Me.NormPanel.BackColor = System.Drawing.Color.Transparent
        Me.NormPanel.BackgroundImage = CType(resources.GetObject("NormPanel.BackgroundImage"), System.Drawing.Image)
        Me.NormPanel.Dock = CType(resources.GetObject("NormPanel.Dock"), System.Windows.Forms.DockStyle)
        Me.NormPanel.Enabled = CType(resources.GetObject("NormPanel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.NormPanel, resources.GetString("NormPanel.Error"))
        Me.NormPanel.Font = CType(resources.GetObject("NormPanel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.NormPanel, CType(resources.GetObject("NormPanel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.NormPanel, CType(resources.GetObject("NormPanel.IconPadding"), Integer))
        Me.NormPanel.ImeMode = CType(resources.GetObject("NormPanel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NormPanel.Location = CType(resources.GetObject("NormPanel.Location"), System.Drawing.Point)
        Me.NormPanel.Name = "NormPanel"
        Me.NormPanel.RightToLeft = CType(resources.GetObject("NormPanel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NormPanel.Size = CType(resources.GetObject("NormPanel.Size"), System.Drawing.Size)
        Me.NormPanel.TabIndex = CType(resources.GetObject("NormPanel.TabIndex"), Integer)
        Me.NormPanel.Text = resources.GetString("NormPanel.Text")
        Me.NormPanel.Visible = CType(resources.GetObject("NormPanel.Visible"), Boolean)
        '
        'ImageList3
        '
        Me.ImageList3.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList3.ImageSize = CType(resources.GetObject("ImageList3.ImageSize"), System.Drawing.Size)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListPanel
        '
        Me.ListPanel.AccessibleDescription = resources.GetString("ListPanel.AccessibleDescription")
        Me.ListPanel.AccessibleName = resources.GetString("ListPanel.AccessibleName")
        Me.ListPanel.Anchor = CType(resources.GetObject("ListPanel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ListPanel.AutoScroll = CType(resources.GetObject("ListPanel.AutoScroll"), Boolean)
        Me.ListPanel.AutoScrollMargin = CType(resources.GetObject("ListPanel.AutoScrollMargin"), System.Drawing.Size)
        Me.ListPanel.AutoScrollMinSize = CType(resources.GetObject("ListPanel.AutoScrollMinSize"), System.Drawing.Size)
        Me.ListPanel.BackgroundImage = CType(resources.GetObject("ListPanel.BackgroundImage"), System.Drawing.Image)
        Me.ListPanel.Controls.Add(Me.Stückliste)
        Me.ListPanel.Dock = CType(resources.GetObject("ListPanel.Dock"), System.Windows.Forms.DockStyle)
        Me.ListPanel.Enabled = CType(resources.GetObject("ListPanel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.ListPanel, resources.GetString("ListPanel.Error"))
        Me.ListPanel.Font = CType(resources.GetObject("ListPanel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.ListPanel, CType(resources.GetObject("ListPanel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.ListPanel, CType(resources.GetObject("ListPanel.IconPadding"), Integer))
        Me.ListPanel.ImeMode = CType(resources.GetObject("ListPanel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ListPanel.Location = CType(resources.GetObject("ListPanel.Location"), System.Drawing.Point)
        Me.ListPanel.Name = "ListPanel"
        Me.ListPanel.RightToLeft = CType(resources.GetObject("ListPanel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ListPanel.Size = CType(resources.GetObject("ListPanel.Size"), System.Drawing.Size)
        Me.ListPanel.TabIndex = CType(resources.GetObject("ListPanel.TabIndex"), Integer)
        Me.ListPanel.Text = resources.GetString("ListPanel.Text")
        Me.ListPanel.Visible = CType(resources.GetObject("ListPanel.Visible"), Boolean)
        '
        'Stückliste
        '
        Me.Stückliste.AccessibleDescription = resources.GetString("Stückliste.AccessibleDescription")
        Me.Stückliste.AccessibleName = resources.GetString("Stückliste.AccessibleName")
        Me.Stückliste.AlternatingBackColor = System.Drawing.Color.WhiteSmoke
        Me.Stückliste.Anchor = CType(resources.GetObject("Stückliste.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Stückliste.BackColor = System.Drawing.Color.White
        Me.Stückliste.BackgroundColor = System.Drawing.Color.White
        Me.Stückliste.BackgroundImage = CType(resources.GetObject("Stückliste.BackgroundImage"), System.Drawing.Image)
        Me.Stückliste.CaptionBackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.Stückliste.CaptionFont = CType(resources.GetObject("Stückliste.CaptionFont"), System.Drawing.Font)
        Me.Stückliste.CaptionText = resources.GetString("Stückliste.CaptionText")
        Me.Stückliste.CaptionVisible = False
        Me.Stückliste.DataMember = ""
        Me.Stückliste.Dock = CType(resources.GetObject("Stückliste.Dock"), System.Windows.Forms.DockStyle)
        Me.Stückliste.Enabled = CType(resources.GetObject("Stückliste.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.Stückliste, resources.GetString("Stückliste.Error"))
        Me.Stückliste.Font = CType(resources.GetObject("Stückliste.Font"), System.Drawing.Font)
        Me.Stückliste.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.ErrorProvider1.SetIconAlignment(Me.Stückliste, CType(resources.GetObject("Stückliste.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.Stückliste, CType(resources.GetObject("Stückliste.IconPadding"), Integer))
        Me.Stückliste.ImeMode = CType(resources.GetObject("Stückliste.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Stückliste.Location = CType(resources.GetObject("Stückliste.Location"), System.Drawing.Point)
        Me.Stückliste.Name = "Stückliste"
        Me.Stückliste.RightToLeft = CType(resources.GetObject("Stückliste.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Stückliste.Size = CType(resources.GetObject("Stückliste.Size"), System.Drawing.Size)
        Me.Stückliste.TabIndex = CType(resources.GetObject("Stückliste.TabIndex"), Integer)
        Me.Stückliste.Visible = CType(resources.GetObject("Stückliste.Visible"), Boolean)
        '
        'ImageList4
        '
        Me.ImageList4.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList4.ImageSize = CType(resources.GetObject("ImageList4.ImageSize"), System.Drawing.Size)
        Me.ImageList4.TransparentColor = System.Drawing.Color.Transparent
        '
        'DataPanel
        '
        Me.DataPanel.AccessibleDescription = resources.GetString("DataPanel.AccessibleDescription")
        Me.DataPanel.AccessibleName = resources.GetString("DataPanel.AccessibleName")
        Me.DataPanel.Anchor = CType(resources.GetObject("DataPanel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DataPanel.AutoScroll = CType(resources.GetObject("DataPanel.AutoScroll"), Boolean)
        Me.DataPanel.AutoScrollMargin = CType(resources.GetObject("DataPanel.AutoScrollMargin"), System.Drawing.Size)
        Me.DataPanel.AutoScrollMinSize = CType(resources.GetObject("DataPanel.AutoScrollMinSize"), System.Drawing.Size)
        Me.DataPanel.BackgroundImage = CType(resources.GetObject("DataPanel.BackgroundImage"), System.Drawing.Image)
        Me.DataPanel.Controls.Add(Me.StromPanel)
        Me.DataPanel.Controls.Add(Me.pdfbox)
        Me.DataPanel.Controls.Add(Me.PictureBox1)
        Me.DataPanel.Dock = CType(resources.GetObject("DataPanel.Dock"), System.Windows.Forms.DockStyle)
        Me.DataPanel.Enabled = CType(resources.GetObject("DataPanel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.DataPanel, resources.GetString("DataPanel.Error"))
        Me.DataPanel.Font = CType(resources.GetObject("DataPanel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.DataPanel, CType(resources.GetObject("DataPanel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.DataPanel, CType(resources.GetObject("DataPanel.IconPadding"), Integer))
        Me.DataPanel.ImeMode = CType(resources.GetObject("DataPanel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DataPanel.Location = CType(resources.GetObject("DataPanel.Location"), System.Drawing.Point)
        Me.DataPanel.Name = "DataPanel"
        Me.DataPanel.RightToLeft = CType(resources.GetObject("DataPanel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DataPanel.Size = CType(resources.GetObject("DataPanel.Size"), System.Drawing.Size)
        Me.DataPanel.TabIndex = CType(resources.GetObject("DataPanel.TabIndex"), Integer)
        Me.DataPanel.Text = resources.GetString("DataPanel.Text")
        Me.DataPanel.Visible = CType(resources.GetObject("DataPanel.Visible"), Boolean)
        '
        'StromPanel
        '
        Me.StromPanel.AccessibleDescription = resources.GetString("StromPanel.AccessibleDescription")
        Me.StromPanel.AccessibleName = resources.GetString("StromPanel.AccessibleName")
        Me.StromPanel.Anchor = CType(resources.GetObject("StromPanel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.StromPanel.BackgroundImage = CType(resources.GetObject("StromPanel.BackgroundImage"), System.Drawing.Image)
        Me.StromPanel.Dock = CType(resources.GetObject("StromPanel.Dock"), System.Windows.Forms.DockStyle)
        Me.StromPanel.Enabled = CType(resources.GetObject("StromPanel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.StromPanel, resources.GetString("StromPanel.Error"))
        Me.StromPanel.Font = CType(resources.GetObject("StromPanel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.StromPanel, CType(resources.GetObject("StromPanel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.StromPanel, CType(resources.GetObject("StromPanel.IconPadding"), Integer))
        Me.StromPanel.Image = CType(resources.GetObject("StromPanel.Image"), System.Drawing.Image)
        Me.StromPanel.ImeMode = CType(resources.GetObject("StromPanel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.StromPanel.Location = CType(resources.GetObject("StromPanel.Location"), System.Drawing.Point)
        Me.StromPanel.Name = "StromPanel"
        Me.StromPanel.RightToLeft = CType(resources.GetObject("StromPanel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StromPanel.Size = CType(resources.GetObject("StromPanel.Size"), System.Drawing.Size)
        Me.StromPanel.SizeMode = CType(resources.GetObject("StromPanel.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.StromPanel.TabIndex = CType(resources.GetObject("StromPanel.TabIndex"), Integer)
        Me.StromPanel.TabStop = False
        Me.StromPanel.Text = resources.GetString("StromPanel.Text")
        Me.StromPanel.Visible = CType(resources.GetObject("StromPanel.Visible"), Boolean)
        '
        'pdfbox
        '
        Me.pdfbox.AccessibleDescription = resources.GetString("pdfbox.AccessibleDescription")
        Me.pdfbox.AccessibleName = resources.GetString("pdfbox.AccessibleName")
        Me.pdfbox.Anchor = CType(resources.GetObject("pdfbox.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pdfbox.BackColor = System.Drawing.Color.White
        Me.pdfbox.BackgroundImage = CType(resources.GetObject("pdfbox.BackgroundImage"), System.Drawing.Image)
        Me.pdfbox.Dock = CType(resources.GetObject("pdfbox.Dock"), System.Windows.Forms.DockStyle)
        Me.pdfbox.Enabled = CType(resources.GetObject("pdfbox.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.pdfbox, resources.GetString("pdfbox.Error"))
        Me.pdfbox.Font = CType(resources.GetObject("pdfbox.Font"), System.Drawing.Font)
        Me.pdfbox.ForeColor = System.Drawing.Color.Black
        Me.ErrorProvider1.SetIconAlignment(Me.pdfbox, CType(resources.GetObject("pdfbox.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.pdfbox, CType(resources.GetObject("pdfbox.IconPadding"), Integer))
        Me.pdfbox.Image = CType(resources.GetObject("pdfbox.Image"), System.Drawing.Image)
        Me.pdfbox.ImeMode = CType(resources.GetObject("pdfbox.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pdfbox.Location = CType(resources.GetObject("pdfbox.Location"), System.Drawing.Point)
        Me.pdfbox.Name = "pdfbox"
        Me.pdfbox.RightToLeft = CType(resources.GetObject("pdfbox.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pdfbox.Size = CType(resources.GetObject("pdfbox.Size"), System.Drawing.Size)
        Me.pdfbox.SizeMode = CType(resources.GetObject("pdfbox.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.pdfbox.TabIndex = CType(resources.GetObject("pdfbox.TabIndex"), Integer)
        Me.pdfbox.TabStop = False
        Me.pdfbox.Text = resources.GetString("pdfbox.Text")
        Me.pdfbox.Visible = CType(resources.GetObject("pdfbox.Visible"), Boolean)
        '
        'PictureBox1
        '
        Me.PictureBox1.AccessibleDescription = resources.GetString("PictureBox1.AccessibleDescription")
        Me.PictureBox1.AccessibleName = resources.GetString("PictureBox1.AccessibleName")
        Me.PictureBox1.Anchor = CType(resources.GetObject("PictureBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.ContextMenu = Me.ContextMenu1
        Me.PictureBox1.Dock = CType(resources.GetObject("PictureBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.PictureBox1.Enabled = CType(resources.GetObject("PictureBox1.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.PictureBox1, resources.GetString("PictureBox1.Error"))
        Me.PictureBox1.Font = CType(resources.GetObject("PictureBox1.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.PictureBox1, CType(resources.GetObject("PictureBox1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.PictureBox1, CType(resources.GetObject("PictureBox1.IconPadding"), Integer))
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImeMode = CType(resources.GetObject("PictureBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PictureBox1.Location = CType(resources.GetObject("PictureBox1.Location"), System.Drawing.Point)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.RightToLeft = CType(resources.GetObject("PictureBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PictureBox1.Size = CType(resources.GetObject("PictureBox1.Size"), System.Drawing.Size)
        Me.PictureBox1.SizeMode = CType(resources.GetObject("PictureBox1.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.PictureBox1.TabIndex = CType(resources.GetObject("PictureBox1.TabIndex"), Integer)
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Text = resources.GetString("PictureBox1.Text")
        Me.PictureBox1.Visible = CType(resources.GetObject("PictureBox1.Visible"), Boolean)
        '
        'ZoomLabel
        '
        Me.ZoomLabel.AccessibleDescription = resources.GetString("ZoomLabel.AccessibleDescription")
        Me.ZoomLabel.AccessibleName = resources.GetString("ZoomLabel.AccessibleName")
        Me.ZoomLabel.Anchor = CType(resources.GetObject("ZoomLabel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ZoomLabel.AutoSize = CType(resources.GetObject("ZoomLabel.AutoSize"), Boolean)
        Me.ZoomLabel.Dock = CType(resources.GetObject("ZoomLabel.Dock"), System.Windows.Forms.DockStyle)
        Me.ZoomLabel.Enabled = CType(resources.GetObject("ZoomLabel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.ZoomLabel, resources.GetString("ZoomLabel.Error"))
        Me.ZoomLabel.Font = CType(resources.GetObject("ZoomLabel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.ZoomLabel, CType(resources.GetObject("ZoomLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.ZoomLabel, CType(resources.GetObject("ZoomLabel.IconPadding"), Integer))
        Me.ZoomLabel.Image = CType(resources.GetObject("ZoomLabel.Image"), System.Drawing.Image)
        Me.ZoomLabel.ImageAlign = CType(resources.GetObject("ZoomLabel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ZoomLabel.ImageIndex = CType(resources.GetObject("ZoomLabel.ImageIndex"), Integer)
        Me.ZoomLabel.ImeMode = CType(resources.GetObject("ZoomLabel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ZoomLabel.Location = CType(resources.GetObject("ZoomLabel.Location"), System.Drawing.Point)
        Me.ZoomLabel.Name = "ZoomLabel"
        Me.ZoomLabel.RightToLeft = CType(resources.GetObject("ZoomLabel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ZoomLabel.Size = CType(resources.GetObject("ZoomLabel.Size"), System.Drawing.Size)
        Me.ZoomLabel.TabIndex = CType(resources.GetObject("ZoomLabel.TabIndex"), Integer)
        Me.ZoomLabel.Text = resources.GetString("ZoomLabel.Text")
        Me.ZoomLabel.TextAlign = CType(resources.GetObject("ZoomLabel.TextAlign"), System.Drawing.ContentAlignment)
        Me.ZoomLabel.Visible = CType(resources.GetObject("ZoomLabel.Visible"), Boolean)
        '
        'StandardLabel
        '
        Me.StandardLabel.AccessibleDescription = resources.GetString("StandardLabel.AccessibleDescription")
        Me.StandardLabel.AccessibleName = resources.GetString("StandardLabel.AccessibleName")
        Me.StandardLabel.Anchor = CType(resources.GetObject("StandardLabel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.StandardLabel.AutoSize = CType(resources.GetObject("StandardLabel.AutoSize"), Boolean)
        Me.StandardLabel.Dock = CType(resources.GetObject("StandardLabel.Dock"), System.Windows.Forms.DockStyle)
        Me.StandardLabel.Enabled = CType(resources.GetObject("StandardLabel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.StandardLabel, resources.GetString("StandardLabel.Error"))
        Me.StandardLabel.Font = CType(resources.GetObject("StandardLabel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.StandardLabel, CType(resources.GetObject("StandardLabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.StandardLabel, CType(resources.GetObject("StandardLabel.IconPadding"), Integer))
        Me.StandardLabel.Image = CType(resources.GetObject("StandardLabel.Image"), System.Drawing.Image)
        Me.StandardLabel.ImageAlign = CType(resources.GetObject("StandardLabel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.StandardLabel.ImageIndex = CType(resources.GetObject("StandardLabel.ImageIndex"), Integer)
        Me.StandardLabel.ImeMode = CType(resources.GetObject("StandardLabel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.StandardLabel.Location = CType(resources.GetObject("StandardLabel.Location"), System.Drawing.Point)
        Me.StandardLabel.Name = "StandardLabel"
        Me.StandardLabel.RightToLeft = CType(resources.GetObject("StandardLabel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StandardLabel.Size = CType(resources.GetObject("StandardLabel.Size"), System.Drawing.Size)
        Me.StandardLabel.TabIndex = CType(resources.GetObject("StandardLabel.TabIndex"), Integer)
        Me.StandardLabel.Text = resources.GetString("StandardLabel.Text")
        Me.StandardLabel.TextAlign = CType(resources.GetObject("StandardLabel.TextAlign"), System.Drawing.ContentAlignment)
        Me.StandardLabel.Visible = CType(resources.GetObject("StandardLabel.Visible"), Boolean)
        '
        'ModulList
        '
        Me.ModulList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ModulList.ImageSize = CType(resources.GetObject("ModulList.ImageSize"), System.Drawing.Size)
        Me.ModulList.ImageStream = CType(resources.GetObject("ModulList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ModulList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList5
        '
        Me.ImageList5.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList5.ImageSize = CType(resources.GetObject("ImageList5.ImageSize"), System.Drawing.Size)
        Me.ImageList5.ImageStream = CType(resources.GetObject("ImageList5.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList5.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer2
        '
        Me.Timer2.Interval = 50
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.Icon = CType(resources.GetObject("ErrorProvider1.Icon"), System.Drawing.Icon)
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = resources.GetString("TabControl1.AccessibleDescription")
        Me.TabControl1.AccessibleName = resources.GetString("TabControl1.AccessibleName")
        Me.TabControl1.Alignment = CType(resources.GetObject("TabControl1.Alignment"), System.Windows.Forms.TabAlignment)
        Me.TabControl1.Anchor = CType(resources.GetObject("TabControl1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Appearance = CType(resources.GetObject("TabControl1.Appearance"), System.Windows.Forms.TabAppearance)
        Me.TabControl1.BackgroundImage = CType(resources.GetObject("TabControl1.BackgroundImage"), System.Drawing.Image)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = CType(resources.GetObject("TabControl1.Dock"), System.Windows.Forms.DockStyle)
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.Enabled = CType(resources.GetObject("TabControl1.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.TabControl1, resources.GetString("TabControl1.Error"))
        Me.TabControl1.Font = CType(resources.GetObject("TabControl1.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.TabControl1, CType(resources.GetObject("TabControl1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.TabControl1, CType(resources.GetObject("TabControl1.IconPadding"), Integer))
        Me.TabControl1.ImeMode = CType(resources.GetObject("TabControl1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabControl1.ItemSize = CType(resources.GetObject("TabControl1.ItemSize"), System.Drawing.Size)
        Me.TabControl1.Location = CType(resources.GetObject("TabControl1.Location"), System.Drawing.Point)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = CType(resources.GetObject("TabControl1.Padding"), System.Drawing.Point)
        Me.TabControl1.RightToLeft = CType(resources.GetObject("TabControl1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = CType(resources.GetObject("TabControl1.ShowToolTips"), Boolean)
        Me.TabControl1.Size = CType(resources.GetObject("TabControl1.Size"), System.Drawing.Size)
        Me.TabControl1.TabIndex = CType(resources.GetObject("TabControl1.TabIndex"), Integer)
        Me.TabControl1.Text = resources.GetString("TabControl1.Text")
        Me.TabControl1.Visible = CType(resources.GetObject("TabControl1.Visible"), Boolean)
        '
        'TabPage1
        '
        Me.TabPage1.AccessibleDescription = resources.GetString("TabPage1.AccessibleDescription")
        Me.TabPage1.AccessibleName = resources.GetString("TabPage1.AccessibleName")
        Me.TabPage1.Anchor = CType(resources.GetObject("TabPage1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabPage1.AutoScroll = CType(resources.GetObject("TabPage1.AutoScroll"), Boolean)
        Me.TabPage1.AutoScrollMargin = CType(resources.GetObject("TabPage1.AutoScrollMargin"), System.Drawing.Size)
        Me.TabPage1.AutoScrollMinSize = CType(resources.GetObject("TabPage1.AutoScrollMinSize"), System.Drawing.Size)
        Me.TabPage1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TabPage1.BackgroundImage = CType(resources.GetObject("TabPage1.BackgroundImage"), System.Drawing.Image)
        Me.TabPage1.Dock = CType(resources.GetObject("TabPage1.Dock"), System.Windows.Forms.DockStyle)
        Me.TabPage1.Enabled = CType(resources.GetObject("TabPage1.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.TabPage1, resources.GetString("TabPage1.Error"))
        Me.TabPage1.Font = CType(resources.GetObject("TabPage1.Font"), System.Drawing.Font)
        Me.TabPage1.ForeColor = System.Drawing.Color.Black
        Me.ErrorProvider1.SetIconAlignment(Me.TabPage1, CType(resources.GetObject("TabPage1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.TabPage1, CType(resources.GetObject("TabPage1.IconPadding"), Integer))
        Me.TabPage1.ImageIndex = CType(resources.GetObject("TabPage1.ImageIndex"), Integer)
        Me.TabPage1.ImeMode = CType(resources.GetObject("TabPage1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabPage1.Location = CType(resources.GetObject("TabPage1.Location"), System.Drawing.Point)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.RightToLeft = CType(resources.GetObject("TabPage1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabPage1.Size = CType(resources.GetObject("TabPage1.Size"), System.Drawing.Size)
        Me.TabPage1.TabIndex = CType(resources.GetObject("TabPage1.TabIndex"), Integer)
        Me.TabPage1.Text = resources.GetString("TabPage1.Text")
        Me.TabPage1.ToolTipText = resources.GetString("TabPage1.ToolTipText")
        Me.TabPage1.Visible = CType(resources.GetObject("TabPage1.Visible"), Boolean)
        '
        'Search
        '
        Me.Search.AccessibleDescription = resources.GetString("Search.AccessibleDescription")
        Me.Search.AccessibleName = resources.GetString("Search.AccessibleName")
        Me.Search.Anchor = CType(resources.GetObject("Search.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Search.AutoSize = CType(resources.GetObject("Search.AutoSize"), Boolean)
        Me.Search.BackgroundImage = CType(resources.GetObject("Search.BackgroundImage"), System.Drawing.Image)
        Me.Search.Dock = CType(resources.GetObject("Search.Dock"), System.Windows.Forms.DockStyle)
        Me.Search.Enabled = CType(resources.GetObject("Search.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.Search, resources.GetString("Search.Error"))
        Me.Search.Font = CType(resources.GetObject("Search.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.Search, CType(resources.GetObject("Search.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.Search, CType(resources.GetObject("Search.IconPadding"), Integer))
        Me.Search.ImeMode = CType(resources.GetObject("Search.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Search.Location = CType(resources.GetObject("Search.Location"), System.Drawing.Point)
        Me.Search.MaxLength = CType(resources.GetObject("Search.MaxLength"), Integer)
        Me.Search.Multiline = CType(resources.GetObject("Search.Multiline"), Boolean)
        Me.Search.Name = "Search"
        Me.Search.PasswordChar = CType(resources.GetObject("Search.PasswordChar"), Char)
        Me.Search.RightToLeft = CType(resources.GetObject("Search.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Search.ScrollBars = CType(resources.GetObject("Search.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.Search.Size = CType(resources.GetObject("Search.Size"), System.Drawing.Size)
        Me.Search.TabIndex = CType(resources.GetObject("Search.TabIndex"), Integer)
        Me.Search.Text = resources.GetString("Search.Text")
        Me.Search.TextAlign = CType(resources.GetObject("Search.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.Search.Visible = CType(resources.GetObject("Search.Visible"), Boolean)
        Me.Search.WordWrap = CType(resources.GetObject("Search.WordWrap"), Boolean)
        '
        'hiddenlabel
        '
        Me.hiddenlabel.AccessibleDescription = resources.GetString("hiddenlabel.AccessibleDescription")
        Me.hiddenlabel.AccessibleName = resources.GetString("hiddenlabel.AccessibleName")
        Me.hiddenlabel.Anchor = CType(resources.GetObject("hiddenlabel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.hiddenlabel.AutoSize = CType(resources.GetObject("hiddenlabel.AutoSize"), Boolean)
        Me.hiddenlabel.BackColor = System.Drawing.Color.Transparent
        Me.hiddenlabel.Dock = CType(resources.GetObject("hiddenlabel.Dock"), System.Windows.Forms.DockStyle)
        Me.hiddenlabel.Enabled = CType(resources.GetObject("hiddenlabel.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.hiddenlabel, resources.GetString("hiddenlabel.Error"))
        Me.hiddenlabel.Font = CType(resources.GetObject("hiddenlabel.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.hiddenlabel, CType(resources.GetObject("hiddenlabel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.hiddenlabel, CType(resources.GetObject("hiddenlabel.IconPadding"), Integer))
        Me.hiddenlabel.Image = CType(resources.GetObject("hiddenlabel.Image"), System.Drawing.Image)
        Me.hiddenlabel.ImageAlign = CType(resources.GetObject("hiddenlabel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.hiddenlabel.ImageIndex = CType(resources.GetObject("hiddenlabel.ImageIndex"), Integer)
        Me.hiddenlabel.ImeMode = CType(resources.GetObject("hiddenlabel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.hiddenlabel.Location = CType(resources.GetObject("hiddenlabel.Location"), System.Drawing.Point)
        Me.hiddenlabel.Name = "hiddenlabel"
        Me.hiddenlabel.RightToLeft = CType(resources.GetObject("hiddenlabel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.hiddenlabel.Size = CType(resources.GetObject("hiddenlabel.Size"), System.Drawing.Size)
        Me.hiddenlabel.TabIndex = CType(resources.GetObject("hiddenlabel.TabIndex"), Integer)
        Me.hiddenlabel.Text = resources.GetString("hiddenlabel.Text")
        Me.hiddenlabel.TextAlign = CType(resources.GetObject("hiddenlabel.TextAlign"), System.Drawing.ContentAlignment)
        Me.hiddenlabel.Visible = CType(resources.GetObject("hiddenlabel.Visible"), Boolean)
        '
        'Timer3
        '
        Me.Timer3.Interval = 50
        '
        'MenuItem4
        '
        Me.MenuItem4.Enabled = CType(resources.GetObject("MenuItem4.Enabled"), Boolean)
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Shortcut = CType(resources.GetObject("MenuItem4.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem4.ShowShortcut = CType(resources.GetObject("MenuItem4.ShowShortcut"), Boolean)
        Me.MenuItem4.Text = resources.GetString("MenuItem4.Text")
        Me.MenuItem4.Visible = CType(resources.GetObject("MenuItem4.Visible"), Boolean)
        '
        'Form1
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScale = False
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.hiddenlabel)
        Me.Controls.Add(Me.Search)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.NormPanel)
        Me.Controls.Add(Me.StandardLabel)
        Me.Controls.Add(Me.ZoomLabel)
        Me.Controls.Add(Me.PlanPanel)
        Me.Controls.Add(Me.ListPanel)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.DataPanel)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Silver
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "Form1"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.PlanPanel.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        CType(Me.Stückliste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DataPanel.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
