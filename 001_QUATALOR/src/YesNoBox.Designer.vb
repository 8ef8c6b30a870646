Partial Class YesNoBox
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	#Region "Windows Form Designer generated code"

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.lText = New System.Windows.Forms.Label
		Me.bYes = New System.Windows.Forms.Button
		Me.bNo = New System.Windows.Forms.Button
		Me.bCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lText
		'
		Me.lText.Location = New System.Drawing.Point(8, 8)
		Me.lText.Name = "lText"
		Me.lText.Size = New System.Drawing.Size(240, 40)
		Me.lText.TabIndex = 0
		Me.lText.Text = "Text"
		Me.lText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'bYes
		'
		Me.bYes.DialogResult = System.Windows.Forms.DialogResult.Yes
		Me.bYes.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.bYes.Location = New System.Drawing.Point(8, 56)
		Me.bYes.Name = "bYes"
		Me.bYes.TabIndex = 1
		Me.bYes.Text = "Yes"
		'
		'bNo
		'
		Me.bNo.DialogResult = System.Windows.Forms.DialogResult.No
		Me.bNo.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.bNo.Location = New System.Drawing.Point(88, 56)
		Me.bNo.Name = "bNo"
		Me.bNo.TabIndex = 1
		Me.bNo.Text = "No"
		'
		'bCancel
		'
		Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.bCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.bCancel.Location = New System.Drawing.Point(168, 56)
		Me.bCancel.Name = "bCancel"
		Me.bCancel.TabIndex = 1
		Me.bCancel.Text = "Cancel"
		'
		'YesNoBox
		'
		Me.AcceptButton = Me.bYes
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.bCancel
		Me.ClientSize = New System.Drawing.Size(250, 87)
		Me.Controls.Add(Me.bYes)
		Me.Controls.Add(Me.lText)
		Me.Controls.Add(Me.bNo)
		Me.Controls.Add(Me.bCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "YesNoBox"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Fire System Designer"
		Me.ResumeLayout(False)

	End Sub

	#End Region

	Friend WithEvents lText As System.Windows.Forms.Label
	Friend WithEvents bYes As System.Windows.Forms.Button
	Friend WithEvents bNo As System.Windows.Forms.Button
	Friend WithEvents bCancel As System.Windows.Forms.Button
End Class
