' Entry point and startup screen: Main runs this form, which plays an intro video, stores the
' screen DPI in Form1 and waits for a language choice. P1 picks English and P2 picks German; each
' sets the thread cultures and LanguageFlag before opening Form1. Clicking the form or a Timer1
' tick also opens Form1, but leaves the cultures and LanguageFlag unchanged. Every path stops
' Timer1, shows Form1.DefInstance and hides this form rather than closing it.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.DirectX.AudioVideoPlayback
Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Public Class splash
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds "DE" or "EN" only after a language button was clicked; the click-through and timer
    ''' paths leave it unset.
    ''' </summary>
    Public Shared LanguageFlag As String
    Dim XVideo As Video
    Dim executing_assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
    Dim my_namespace As String = executing_assembly.GetName.Name.ToString()
    Dim Titlepicture_stream As IO.Stream

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    <System.STAThread()> Public Shared Sub Main()
        ' Application.Run ends when this form closes, so hiding it instead of closing keeps the
        ' message loop alive for Form1.
        System.Windows.Forms.Application.Run(New splash)
    End Sub

    Private Sub P_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles P1.MouseEnter, P2.MouseEnter
        ' Each picture button owns three consecutive ImageList1 images starting at Tag*3: +0
        ' normal, +1 hover, +2 pressed. For example, Tag 1 uses images 3, 4 and 5. Tag and image
        ' are resolved late-bound under Option Strict Off.
        sender.image = Me.ImageList1.Images(sender.tag * 3 + 1)
    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P1.MouseDown, P2.MouseDown
        sender.image = Me.ImageList1.Images(sender.tag * 3 + 2)
    End Sub

    Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles P1.MouseLeave, P2.MouseLeave
        sender.image = Me.ImageList1.Images(sender.tag * 3 + 0)
    End Sub

    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P1.MouseUp, P2.MouseUp
        ' Releasing the mouse returns to the hover image because the pointer is still over the
        ' button.
        sender.image = Me.ImageList1.Images(sender.tag * 3 + 1)
    End Sub

    Private Sub P2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P2.Click
        WeiterDE()
    End Sub
    Private Sub WeiterDE()
        ' The neutral UI culture selects resources, and the specific culture drives number and
        ' date formatting. Both are set before Form1 is shown, so code running afterwards on this
        ' thread uses them.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("de", False)
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("de-DE", False)
        LanguageFlag = "DE"
        ' Stopping the timer first keeps a later Tick from calling Weiter after the choice has
        ' been made.
        Timer1.Stop()
        Form1.DefInstance.Show()
        Me.Hide()
    End Sub

    Private Sub WeiterEN()
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en", False)
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US", False)
        LanguageFlag = "EN"
        Timer1.Stop()
        Form1.DefInstance.Show()
        Me.Hide()
    End Sub

    Private Sub P1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P1.Click
        WeiterEN()
    End Sub

    Private Sub splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'anti flicker
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.UpdateStyles()

        Me.vlabel.Text = "EMEA Version " & Form1.QUATALORVersion


        ' The video file is looked up under the data folder beside the executable and drawn inside
        ' the VScreen control.
        XVideo = New Video(Application.StartupPath & "\data\SSD_splash24.avi")
        XVideo.Owner = Me.VScreen
        XVideo.Play()

        Dim g As Graphics = Me.CreateGraphics
        ' The vertical DPI is measured once here and kept in Form1.DPI for later use.
        Form1.DPI = g.DpiY
        g.Dispose()
    End Sub


    ''' <summary>
    ''' Opens Form1 without touching the cultures, so the thread keeps whatever culture it started
    ''' with.
    ''' </summary>
    Private Sub Weiter()
        Timer1.Stop()
        Form1.DefInstance.Show()
        Me.Hide()
    End Sub

    Private Sub splash_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Weiter()
    End Sub


    Private Sub VScreen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VScreen.MouseDown
    End Sub

    ''' <summary>
    ''' Timer1 is enabled at design time with 4000 ms, so Form1 opens without a language choice.
    ''' Opening Form1 stops it, so this runs once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Weiter()
    End Sub
End Class
