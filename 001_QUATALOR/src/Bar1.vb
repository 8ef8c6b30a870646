Public Class Bar1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private prog As Integer

    ''' <summary>
    ''' Set this before ProgressValue, because the value setter compares against the current
    ''' Maximum.
    ''' </summary>
    Property ProgressMax() As Integer
        Get
            Return ProgressBar1.Maximum
        End Get
        Set(ByVal Value As Integer)
            ProgressBar1.Maximum = Value
        End Set
    End Property

    Property ProgressValue() As Integer
        Get
            Return ProgressBar1.Value
        End Get
        Set(ByVal Value As Integer)
            ' Values above Maximum are silently ignored; values below Minimum still make the
            ' ProgressBar throw.
            If Value <= ProgressBar1.Maximum Then ProgressBar1.Value = Value
        End Set
    End Property

    Private Sub Bar1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


End Class
