Imports System.Drawing.Printing
Imports dbAutoTrack
Imports System.Drawing.Drawing2D
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart7()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form2))
        '
        'UGM3
        '
        Me.UGM3.ImageAlign = CType(resources.GetObject("UGM3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.UGM3.ImageIndex = CType(resources.GetObject("UGM3.ImageIndex"), Integer)
        Me.UGM3.ImeMode = CType(resources.GetObject("UGM3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.UGM3.Location = CType(resources.GetObject("UGM3.Location"), System.Drawing.Point)
        Me.UGM3.Name = "UGM3"
        Me.UGM3.RightToLeft = CType(resources.GetObject("UGM3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.UGM3.Size = CType(resources.GetObject("UGM3.Size"), System.Drawing.Size)
        Me.UGM3.TabIndex = CType(resources.GetObject("UGM3.TabIndex"), Integer)
        Me.UGM3.Text = resources.GetString("UGM3.Text")
        Me.UGM3.TextAlign = CType(resources.GetObject("UGM3.TextAlign"), System.Drawing.ContentAlignment)
        Me.UGM3.Visible = CType(resources.GetObject("UGM3.Visible"), Boolean)
        '
        'UGM2
        '
        Me.UGM2.AccessibleDescription = resources.GetString("UGM2.AccessibleDescription")
        Me.UGM2.AccessibleName = resources.GetString("UGM2.AccessibleName")
        Me.UGM2.Anchor = CType(resources.GetObject("UGM2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.UGM2.Appearance = CType(resources.GetObject("UGM2.Appearance"), System.Windows.Forms.Appearance)
        Me.UGM2.BackgroundImage = CType(resources.GetObject("UGM2.BackgroundImage"), System.Drawing.Image)
        Me.UGM2.CheckAlign = CType(resources.GetObject("UGM2.CheckAlign"), System.Drawing.ContentAlignment)
        Me.UGM2.Dock = CType(resources.GetObject("UGM2.Dock"), System.Windows.Forms.DockStyle)
        Me.UGM2.Enabled = CType(resources.GetObject("UGM2.Enabled"), Boolean)
        Me.UGM2.FlatStyle = CType(resources.GetObject("UGM2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.UGM2.Font = CType(resources.GetObject("UGM2.Font"), System.Drawing.Font)
        Me.UGM2.Image = CType(resources.GetObject("UGM2.Image"), System.Drawing.Image)
        Me.UGM2.ImageAlign = CType(resources.GetObject("UGM2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.UGM2.ImageIndex = CType(resources.GetObject("UGM2.ImageIndex"), Integer)
        Me.UGM2.ImeMode = CType(resources.GetObject("UGM2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.UGM2.Location = CType(resources.GetObject("UGM2.Location"), System.Drawing.Point)
        Me.UGM2.Name = "UGM2"
        Me.UGM2.RightToLeft = CType(resources.GetObject("UGM2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.UGM2.Size = CType(resources.GetObject("UGM2.Size"), System.Drawing.Size)
        Me.UGM2.TabIndex = CType(resources.GetObject("UGM2.TabIndex"), Integer)
        Me.UGM2.Text = resources.GetString("UGM2.Text")
        Me.UGM2.TextAlign = CType(resources.GetObject("UGM2.TextAlign"), System.Drawing.ContentAlignment)
        Me.UGM2.Visible = CType(resources.GetObject("UGM2.Visible"), Boolean)
        '
        'UGM1
        '
        Me.UGM1.AccessibleDescription = resources.GetString("UGM1.AccessibleDescription")
        Me.UGM1.AccessibleName = resources.GetString("UGM1.AccessibleName")
        Me.UGM1.Anchor = CType(resources.GetObject("UGM1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.UGM1.Appearance = CType(resources.GetObject("UGM1.Appearance"), System.Windows.Forms.Appearance)
        Me.UGM1.AutoCheck = False
        Me.UGM1.BackgroundImage = CType(resources.GetObject("UGM1.BackgroundImage"), System.Drawing.Image)
        Me.UGM1.CheckAlign = CType(resources.GetObject("UGM1.CheckAlign"), System.Drawing.ContentAlignment)
        Me.UGM1.Dock = CType(resources.GetObject("UGM1.Dock"), System.Windows.Forms.DockStyle)
        Me.UGM1.Enabled = CType(resources.GetObject("UGM1.Enabled"), Boolean)
        Me.UGM1.FlatStyle = CType(resources.GetObject("UGM1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.UGM1.Font = CType(resources.GetObject("UGM1.Font"), System.Drawing.Font)
        Me.UGM1.Image = CType(resources.GetObject("UGM1.Image"), System.Drawing.Image)
        Me.UGM1.ImageAlign = CType(resources.GetObject("UGM1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.UGM1.ImageIndex = CType(resources.GetObject("UGM1.ImageIndex"), Integer)
        Me.UGM1.ImeMode = CType(resources.GetObject("UGM1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.UGM1.Location = CType(resources.GetObject("UGM1.Location"), System.Drawing.Point)
        Me.UGM1.Name = "UGM1"
        Me.UGM1.RightToLeft = CType(resources.GetObject("UGM1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.UGM1.Size = CType(resources.GetObject("UGM1.Size"), System.Drawing.Size)
        Me.UGM1.TabIndex = CType(resources.GetObject("UGM1.TabIndex"), Integer)
        Me.UGM1.Text = resources.GetString("UGM1.Text")
        Me.UGM1.TextAlign = CType(resources.GetObject("UGM1.TextAlign"), System.Drawing.ContentAlignment)
        Me.UGM1.Visible = CType(resources.GetObject("UGM1.Visible"), Boolean)
        '
        'UGMBox
        '
        Me.UGMBox.AccessibleDescription = resources.GetString("UGMBox.AccessibleDescription")
        Me.UGMBox.AccessibleName = resources.GetString("UGMBox.AccessibleName")
        Me.UGMBox.Anchor = CType(resources.GetObject("UGMBox.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.UGMBox.BackgroundImage = CType(resources.GetObject("UGMBox.BackgroundImage"), System.Drawing.Image)
        Me.UGMBox.Dock = CType(resources.GetObject("UGMBox.Dock"), System.Windows.Forms.DockStyle)
        Me.UGMBox.Enabled = CType(resources.GetObject("UGMBox.Enabled"), Boolean)
        Me.UGMBox.Font = CType(resources.GetObject("UGMBox.Font"), System.Drawing.Font)
        Me.UGMBox.Image = CType(resources.GetObject("UGMBox.Image"), System.Drawing.Image)
        Me.UGMBox.ImeMode = CType(resources.GetObject("UGMBox.ImeMode"), System.Windows.Forms.ImeMode)
        Me.UGMBox.Location = CType(resources.GetObject("UGMBox.Location"), System.Drawing.Point)
        Me.UGMBox.Name = "UGMBox"
        Me.UGMBox.RightToLeft = CType(resources.GetObject("UGMBox.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.UGMBox.Size = CType(resources.GetObject("UGMBox.Size"), System.Drawing.Size)
        Me.UGMBox.SizeMode = CType(resources.GetObject("UGMBox.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.UGMBox.TabIndex = CType(resources.GetObject("UGMBox.TabIndex"), Integer)
        Me.UGMBox.TabStop = False
        Me.UGMBox.Text = resources.GetString("UGMBox.Text")
        Me.UGMBox.Visible = CType(resources.GetObject("UGMBox.Visible"), Boolean)
        '
        'Form2
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScale = False
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(223, Byte), CType(223, Byte), CType(223, Byte))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.UGMPanel)
        Me.Controls.Add(Me.LSNPanel)
        Me.Controls.Add(Me.RMHPanel)
        Me.Controls.Add(Me.NacPanel)
        Me.Controls.Add(Me.BCPanel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Panel1)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KeyPreview = True
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "Form2"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.BCPanel.ResumeLayout(False)
        Me.NacPanel.ResumeLayout(False)
        Me.LSNPanel.ResumeLayout(False)
        Me.RMHPanel.ResumeLayout(False)
        Me.UGMPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
