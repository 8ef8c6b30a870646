Partial Class PL
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Melderlabel As System.Windows.Forms.Label
    Friend WithEvents Deviceslabel As System.Windows.Forms.Label
    Friend WithEvents MPLabel As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Melderlabel = New System.Windows.Forms.Label
        Me.Deviceslabel = New System.Windows.Forms.Label
        Me.MPLabel = New System.Windows.Forms.Label
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.ListBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(16, 72)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(344, 212)
        Me.ListBox1.TabIndex = 0
        '
        'Melderlabel
        '
        Me.Melderlabel.BackColor = System.Drawing.Color.Transparent
        Me.Melderlabel.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Melderlabel.Location = New System.Drawing.Point(9, 319)
        Me.Melderlabel.Name = "Melderlabel"
        Me.Melderlabel.Size = New System.Drawing.Size(343, 16)
        Me.Melderlabel.TabIndex = 15
        Me.Melderlabel.Text = "Melder:"
        '
        'Deviceslabel
        '
        Me.Deviceslabel.BackColor = System.Drawing.Color.Transparent
        Me.Deviceslabel.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Deviceslabel.Location = New System.Drawing.Point(112, 319)
        Me.Deviceslabel.Name = "Deviceslabel"
        Me.Deviceslabel.Size = New System.Drawing.Size(128, 16)
        Me.Deviceslabel.TabIndex = 16
        Me.Deviceslabel.Text = "Devices:"
        '
        'MPLabel
        '
        Me.MPLabel.BackColor = System.Drawing.Color.Transparent
        Me.MPLabel.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MPLabel.Location = New System.Drawing.Point(240, 319)
        Me.MPLabel.Name = "MPLabel"
        Me.MPLabel.Size = New System.Drawing.Size(112, 16)
        Me.MPLabel.TabIndex = 16
        Me.MPLabel.Text = "Melderpunkte:"
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Location = New System.Drawing.Point(16, 64)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(344, 139)
        Me.CheckedListBox1.TabIndex = 0
        '
        'PL
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(728, 502)
        Me.Controls.Add(Me.Deviceslabel)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.MPLabel)
        Me.Controls.Add(Me.Melderlabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(350, 80)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Status"
        Me.ResumeLayout(False)

    End Sub

End Class
