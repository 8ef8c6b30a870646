' Holds a Windows Forms window's controls, how it is built and disposed, and form-level fields for
' row tracking, a tooltip and a small font. The constructor builds the base form first and then
' runs InitializeComponent, so the controls declared here stay Nothing until that call returns.
' Dispose releases the components container only on an explicit dispose, then passes every call on
' to the base form.
Partial Public Class Form2
	Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' When disposing is False, as on a finalizer call, the managed components container is left
	''' alone and only the base cleanup runs.
	''' </summary>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			' The components container can be Nothing, for example when no designer component was
			' added, and this check avoids a null reference there.
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents LabelLWL As System.Windows.Forms.Label
	Friend WithEvents EN54_4 As System.Windows.Forms.Label
	Friend WithEvents EN54_3 As System.Windows.Forms.Label
	Friend WithEvents EN54_2 As System.Windows.Forms.Label
	Friend WithEvents EN54_1 As System.Windows.Forms.Label
	Friend WithEvents RuhestromzAux As System.Windows.Forms.Label
	Friend WithEvents chkLWLIN As System.Windows.Forms.CheckBox
	Friend WithEvents chkLWLOut As System.Windows.Forms.CheckBox
	Friend WithEvents chkBattery As System.Windows.Forms.CheckBox
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents chkMain As System.Windows.Forms.CheckBox
	Friend WithEvents chkSum As System.Windows.Forms.CheckBox
	Friend WithEvents chkLoesch As System.Windows.Forms.CheckBox
	Friend WithEvents LSNStiche As System.Windows.Forms.TextBox
	Friend WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents chkVAS As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Anzahl As System.Windows.Forms.Label
	Friend WithEvents DataGrid1 As Form2.xDatagrid
	Friend WithEvents Panel1 As DPanel
	Friend WithEvents LName As System.Windows.Forms.TextBox
	Friend WithEvents ZName As System.Windows.Forms.TextBox
	Friend WithEvents LabelRS As System.Windows.Forms.Label
	Friend WithEvents LabelAS As System.Windows.Forms.Label
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents ModBox As System.Windows.Forms.PictureBox
	Friend WithEvents Neunzehnzoll As System.Windows.Forms.CheckBox
	Friend WithEvents Redundant As System.Windows.Forms.CheckBox
	Friend WithEvents lLSNi As System.Windows.Forms.Label
	Friend WithEvents LabelASaux As System.Windows.Forms.Label
	Friend WithEvents LabelRSaux As System.Windows.Forms.Label
	Friend WithEvents AlarmstromAux As System.Windows.Forms.Label
	Friend WithEvents RuhestromAux As System.Windows.Forms.Label
	Friend WithEvents AlarmstromZ As System.Windows.Forms.Label
	Friend WithEvents RuhestromZ As System.Windows.Forms.Label
	Friend WithEvents Alarmstrom As System.Windows.Forms.Label
	Friend WithEvents Ruhestrom As System.Windows.Forms.Label
	Friend WithEvents Line1 As System.Windows.Forms.CheckBox
	Friend WithEvents Line2 As System.Windows.Forms.CheckBox
	Friend WithEvents Line4 As System.Windows.Forms.CheckBox
	Friend WithEvents Line3 As System.Windows.Forms.CheckBox
	Friend WithEvents BCPanel As System.Windows.Forms.Panel
#End Region

#Region "Variablen"
	Dim hitRow As Integer
	Dim toolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' VB's / always does floating-point division, so there is no integer truncation. Dividing 6 by
	''' Form1.DPI / 96 keeps the same pixel height at any DPI: at 96 the size stays 6, and at 144 it
	''' becomes 4.
	''' </summary>
	Dim rsize As Single = 6 / Form1.DPI * 96
	Dim drawFontKlein As New Font("Arial Bold", rsize, FontStyle.Regular)
	Dim LSNSticheOld As Integer
	Dim anchorRow As Integer
	Dim dshift As Boolean = False
	Dim DHoehe As Integer
	''' <summary>
	''' Shared, so all Form2 instances see one value, and it can be read without an instance.
	''' </summary>
	Public Shared F2Label As String
#End Region

End Class
