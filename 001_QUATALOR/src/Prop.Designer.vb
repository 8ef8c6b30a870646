Partial Class Prop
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

    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents ShowPDF As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Beschr As System.Windows.Forms.TextBox
    Friend WithEvents Product As System.Windows.Forms.TextBox
    Friend WithEvents Pnummer As System.Windows.Forms.TextBox
    Friend WithEvents PName As System.Windows.Forms.TextBox


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.ShowPDF = New System.Windows.Forms.Button
        Me.Product = New System.Windows.Forms.TextBox
        Me.Pnummer = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Beschr = New System.Windows.Forms.TextBox
        Me.PName = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Picture1.Location = New System.Drawing.Point(8, 128)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(100, 100)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture1.TabIndex = 0
        Me.Picture1.TabStop = False
        '
        'ShowPDF
        '
        Me.ShowPDF.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ShowPDF.Location = New System.Drawing.Point(16, 424)
        Me.ShowPDF.Name = "ShowPDF"
        Me.ShowPDF.Size = New System.Drawing.Size(104, 32)
        Me.ShowPDF.TabIndex = 1
        Me.ShowPDF.Text = "Zeige Dokumente"
        Me.ShowPDF.Visible = False
        '
        'Product
        '
        Me.Product.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Product.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Product.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Product.Location = New System.Drawing.Point(80, 80)
        Me.Product.Name = "Product"
        Me.Product.ReadOnly = True
        Me.Product.Size = New System.Drawing.Size(288, 13)
        Me.Product.TabIndex = 17
        Me.Product.TabStop = False
        Me.Product.Text = ""
        '
        'Pnummer
        '
        Me.Pnummer.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Pnummer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Pnummer.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Pnummer.Location = New System.Drawing.Point(80, 96)
        Me.Pnummer.Name = "Pnummer"
        Me.Pnummer.ReadOnly = True
        Me.Pnummer.Size = New System.Drawing.Size(288, 13)
        Me.Pnummer.TabIndex = 16
        Me.Pnummer.TabStop = False
        Me.Pnummer.Text = ""
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(16, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Sachnr:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(16, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Produkt:"
        '
        'Beschr
        '
        Me.Beschr.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Beschr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Beschr.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Beschr.Location = New System.Drawing.Point(128, 128)
        Me.Beschr.Multiline = True
        Me.Beschr.Name = "Beschr"
        Me.Beschr.ReadOnly = True
        Me.Beschr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Beschr.Size = New System.Drawing.Size(240, 160)
        Me.Beschr.TabIndex = 18
        Me.Beschr.TabStop = False
        Me.Beschr.Text = ""
        '
        'PName
        '
        Me.PName.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PName.Location = New System.Drawing.Point(8, 232)
        Me.PName.Multiline = True
        Me.PName.Name = "PName"
        Me.PName.ReadOnly = True
        Me.PName.Size = New System.Drawing.Size(104, 56)
        Me.PName.TabIndex = 19
        Me.PName.TabStop = False
        Me.PName.Text = ""
        '
        'Prop
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 20)
        Me.ClientSize = New System.Drawing.Size(690, 576)
        Me.Controls.Add(Me.Product)
        Me.Controls.Add(Me.Pnummer)
        Me.Controls.Add(Me.Beschr)
        Me.Controls.Add(Me.PName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ShowPDF)
        Me.Controls.Add(Me.Picture1)
        Me.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(400, 80)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Prop"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub

End Class
