' Stand-in for the editor's sign-in dialog (its sign-in service is not rebuilt): OK signs in, Cancel does not.
Public Class Login
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In System.Data.OleDb these members hold OLE DB type codes, not DbType values, so the cast of
    ''' an OleDbType to DbType in Add gives the matching type only in this stub.
    ''' </summary>
    Public loggedin As Boolean = False

    Friend WithEvents bOK As New System.Windows.Forms.Button
    Friend WithEvents bCancel As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Login"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ClientSize = New System.Drawing.Size(200, 48)
        bOK.Text = "OK"
        bOK.Location = New System.Drawing.Point(16, 12)
        bCancel.Text = "Cancel"
        bCancel.Location = New System.Drawing.Point(108, 12)
        bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(bOK)
        Me.Controls.Add(bCancel)
        Me.AcceptButton = bOK
        Me.CancelButton = bCancel
    End Sub

    Private Sub bOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOK.Click
        loggedin = True
        Me.Close()
    End Sub
End Class
