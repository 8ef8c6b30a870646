' Declares the form's tables, controls and bindings WithEvents, so any Handles clause naming one
' of these fields follows whichever object is currently assigned to it.
Imports dbAutoTrack.PDFWriter
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Microsoft.DirectX.AudioVideoPlayback

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private WithEvents tMelder As DataTable
    Private WithEvents tLoops As DataTable
    Private WithEvents mLabel As Label
    Private WithEvents ProjektBez As TextBox
    Friend WithEvents BatVarAh As TextBox
    ''' <summary>
    ''' Reassigning one of these bindings detaches Handles-wired handlers from the old Binding and
    ''' attaches them to the new one.
    ''' </summary>
    Private WithEvents LSNVoltBinding As System.Windows.Forms.Binding
    Private WithEvents AUXVoltBinding As System.Windows.Forms.Binding
    Private WithEvents LSNAlarmBinding As System.Windows.Forms.Binding
    Private WithEvents AUXAlarmBinding As System.Windows.Forms.Binding

End Class
