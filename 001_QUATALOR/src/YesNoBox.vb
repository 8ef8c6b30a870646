''' <summary>
''' Each button's DialogResult closes the dialog, so ShowDialog returns Yes, No or Cancel.
''' </summary>
Public Class YesNoBox

#Region "Construction"


	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#End Region

End Class
