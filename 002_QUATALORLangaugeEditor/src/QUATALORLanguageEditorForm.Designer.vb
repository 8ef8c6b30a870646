Partial Public Class QUATALORLanguageEditorForm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ReferenceBox As System.Windows.Forms.TextBox
    Friend WithEvents TranslationBox As System.Windows.Forms.TextBox
    Friend WithEvents bUp As System.Windows.Forms.Button
    Friend WithEvents bDown As System.Windows.Forms.Button
    Friend WithEvents TranslationGrid As System.Windows.Forms.DataGrid
    Friend WithEvents lLength As System.Windows.Forms.Label
    Friend WithEvents lField As System.Windows.Forms.Label
    Friend WithEvents bSave As System.Windows.Forms.Button
    Friend WithEvents lLanguage As System.Windows.Forms.Label
    Friend WithEvents cbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents checkerTimer As System.Windows.Forms.Timer
    Friend WithEvents lEditLanguage As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    'Do not modify the following procedure
    'using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(QUATALORLanguageEditorForm))
        Me.ReferenceBox = New System.Windows.Forms.TextBox
        Me.TranslationBox = New System.Windows.Forms.TextBox
        Me.bUp = New System.Windows.Forms.Button
        Me.bDown = New System.Windows.Forms.Button
        Me.TranslationGrid = New System.Windows.Forms.DataGrid
        Me.lLength = New System.Windows.Forms.Label
        Me.lField = New System.Windows.Forms.Label
        Me.bSave = New System.Windows.Forms.Button
        Me.lLanguage = New System.Windows.Forms.Label
        Me.cbLanguage = New System.Windows.Forms.ComboBox
        Me.checkerTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lEditLanguage = New System.Windows.Forms.Label
        CType(Me.TranslationGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ReferenceBox
        '
        Me.ReferenceBox.AcceptsReturn = True
        Me.ReferenceBox.AcceptsTab = True
        Me.ReferenceBox.Location = New System.Drawing.Point(8, 96)
        Me.ReferenceBox.Multiline = True
        Me.ReferenceBox.Name = "ReferenceBox"
        Me.ReferenceBox.ReadOnly = True
        Me.ReferenceBox.Size = New System.Drawing.Size(408, 144)
        Me.ReferenceBox.TabIndex = 0
        Me.ReferenceBox.Text = ""
        Me.ReferenceBox.WordWrap = False
        '
        'TranslationBox
        '
        Me.TranslationBox.Location = New System.Drawing.Point(424, 96)
        Me.TranslationBox.Multiline = True
        Me.TranslationBox.Name = "TranslationBox"
        Me.TranslationBox.Size = New System.Drawing.Size(408, 144)
        Me.TranslationBox.TabIndex = 1
        Me.TranslationBox.Text = ""
        Me.TranslationBox.WordWrap = False
        '
        'bUp
        '
        Me.bUp.Location = New System.Drawing.Point(368, 248)
        Me.bUp.Name = "bUp"
        Me.bUp.Size = New System.Drawing.Size(48, 23)
        Me.bUp.TabIndex = 2
        Me.bUp.Text = "Up"
        '
        'bDown
        '
        Me.bDown.Location = New System.Drawing.Point(424, 248)
        Me.bDown.Name = "bDown"
        Me.bDown.Size = New System.Drawing.Size(48, 23)
        Me.bDown.TabIndex = 2
        Me.bDown.Text = "Down"
        '
        'TranslationGrid
        '
        Me.TranslationGrid.AllowSorting = False
        Me.TranslationGrid.DataMember = ""
        Me.TranslationGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.TranslationGrid.Location = New System.Drawing.Point(8, 280)
        Me.TranslationGrid.Name = "TranslationGrid"
        Me.TranslationGrid.ReadOnly = True
        Me.TranslationGrid.Size = New System.Drawing.Size(824, 472)
        Me.TranslationGrid.TabIndex = 3
        '
        'lLength
        '
        Me.lLength.Location = New System.Drawing.Point(424, 64)
        Me.lLength.Name = "lLength"
        Me.lLength.Size = New System.Drawing.Size(408, 24)
        Me.lLength.TabIndex = 4
        Me.lLength.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lField
        '
        Me.lField.Location = New System.Drawing.Point(8, 64)
        Me.lField.Name = "lField"
        Me.lField.Size = New System.Drawing.Size(408, 24)
        Me.lField.TabIndex = 4
        Me.lField.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bSave
        '
        Me.bSave.Location = New System.Drawing.Point(784, 248)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(48, 23)
        Me.bSave.TabIndex = 2
        Me.bSave.Text = "Export"
        Me.bSave.Visible = False
        '
        'lLanguage
        '
        Me.lLanguage.Location = New System.Drawing.Point(312, 24)
        Me.lLanguage.Name = "lLanguage"
        Me.lLanguage.TabIndex = 5
        Me.lLanguage.Text = "Language:"
        Me.lLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbLanguage
        '
        Me.cbLanguage.Location = New System.Drawing.Point(624, 24)
        Me.cbLanguage.Name = "cbLanguage"
        Me.cbLanguage.Size = New System.Drawing.Size(121, 21)
        Me.cbLanguage.TabIndex = 6
        Me.cbLanguage.Text = "other Languages"
        '
        'lEditLanguage
        '
        Me.lEditLanguage.Location = New System.Drawing.Point(424, 24)
        Me.lEditLanguage.Name = "lEditLanguage"
        Me.lEditLanguage.TabIndex = 7
        Me.lEditLanguage.Text = "Label1"
        Me.lEditLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'QUATALORLanguageEditorForm
        '
        Me.AcceptButton = Me.bDown
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(842, 759)
        Me.Controls.Add(Me.lEditLanguage)
        Me.Controls.Add(Me.cbLanguage)
        Me.Controls.Add(Me.lLanguage)
        Me.Controls.Add(Me.lLength)
        Me.Controls.Add(Me.TranslationGrid)
        Me.Controls.Add(Me.bUp)
        Me.Controls.Add(Me.TranslationBox)
        Me.Controls.Add(Me.ReferenceBox)
        Me.Controls.Add(Me.bDown)
        Me.Controls.Add(Me.lField)
        Me.Controls.Add(Me.bSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "QUATALORLanguageEditorForm"
        Me.Text = "QUATALORLanguageEditor"
        CType(Me.TranslationGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
