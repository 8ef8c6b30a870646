' Stand-in for System.Windows.Forms.ErrorProvider: Mono's puts its icon window into the control's parent, which a
' TabControl refuses (Form1's TabPage1), so Form1's InitializeComponent throws. This one marks a control that has
' an error with a small red label beside it, on the side its icon alignment names, and gives the text as a tooltip.
Namespace Global.System.Windows.Forms
    Public Class ErrorProvider
        Inherits System.ComponentModel.Component
        Private errors As New Hashtable
        Private marks As New Hashtable
        Private alignments As New Hashtable
        Private tips As New ToolTip
        Public Property ContainerControl As ContainerControl
        Public Property Icon As System.Drawing.Icon

        Public Sub SetError(ByVal control As Control, ByVal value As String)
            errors(control) = value
            Dim mark As Label = CType(marks(control), Label)
            If mark Is Nothing Then
                If value = "" OrElse control.Parent Is Nothing OrElse TypeOf control.Parent Is TabControl Then Exit Sub
                mark = New Label
                mark.Text = "!"
                mark.ForeColor = System.Drawing.Color.White
                mark.BackColor = System.Drawing.Color.Red
                mark.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                mark.Size = New System.Drawing.Size(14, 14)
                control.Parent.Controls.Add(mark)
                marks(control) = mark
            End If
            Dim y As Integer = control.Top + (control.Height - 14) \ 2
            If alignments(control) Is Nothing OrElse CType(alignments(control), ErrorIconAlignment) = ErrorIconAlignment.MiddleLeft OrElse CType(alignments(control), ErrorIconAlignment) = ErrorIconAlignment.TopLeft OrElse CType(alignments(control), ErrorIconAlignment) = ErrorIconAlignment.BottomLeft Then
                mark.Location = New System.Drawing.Point(control.Left - 16, y)
            Else
                mark.Location = New System.Drawing.Point(control.Right + 2, y)
            End If
            tips.SetToolTip(mark, value)
            mark.Visible = value <> ""
            mark.BringToFront()
        End Sub

        Public Function GetError(ByVal control As Control) As String
            Return CStr(errors(control))
        End Function

        Public Sub SetIconAlignment(ByVal control As Control, ByVal value As ErrorIconAlignment)
            alignments(control) = value
        End Sub

        Public Sub SetIconPadding(ByVal control As Control, ByVal padding As Integer)
        End Sub
    End Class
End Namespace
