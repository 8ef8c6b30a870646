' Stand-in for Microsoft.DirectX.AudioVideoPlayback (Managed DirectX), which does not exist under Mono.
' Only the members that splash.vb calls: New(file name), Owner and Play. It plays nothing.
Namespace Global.Microsoft.DirectX.AudioVideoPlayback
    Public Class Video
        Private mFileName As String
        Private mOwner As System.Windows.Forms.Control

        Public Sub New(ByVal fileName As String)
            mFileName = fileName
        End Sub

        Public Property Owner() As System.Windows.Forms.Control
            Get
                Return mOwner
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                mOwner = value
            End Set
        End Property

        Public Sub Play()
        End Sub
    End Class
End Namespace
