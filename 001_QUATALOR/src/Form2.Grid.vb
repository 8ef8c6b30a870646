' Adds grid behaviour to the form. A click in column 1 flips a boolean cell, and Shift extends the
' flip over a range that starts at the row remembered on mouse-down. Each flipped row gets column
' 6 set either from column 2 or to 0, and then Form1's plausibility check runs. The anchorRow and
' dshift fields carry state between the mouse and key handlers. The nested grid class and two
' column styles change keyboard navigation, edit highlighting and cell colours.
Imports System.Data.OleDb
Imports BTB_DB3_access
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports System.Globalization.CultureInfo
Imports System.Utilities.StringUtilities
Imports dbAutoTrack.PDFWriter

Imports System.Drawing.drawing2D
Imports System.Drawing
Imports System.ComponentModel

Imports System.Runtime.InteropServices


Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Remembers the current row at press time as the anchor for a Shift range, before the click
    ''' moves the current cell.
    ''' </summary>
    Private Sub DataGrid1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseDown
        anchorRow = DataGrid1.CurrentCell.RowNumber
    End Sub

    ''' <summary>
    ''' Works on release because only then has the grid moved to the clicked cell, and the anchor
    ''' from mouse-down is still known.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        Dim MyHitTest As DataGrid.HitTestInfo = DataGrid1.HitTest(e.X, e.Y)
        Dim i As Integer
        Try
            ' Acts only on real cells of column 1, so clicks on headers, captions or other columns
            ' change nothing but still trigger the plausibility check below.
            If MyHitTest.Type = DataGrid.HitTestType.Cell AndAlso MyHitTest.Column = 1 Then
                ' The style at index 1 is checked, not index 0, so the toggle only happens while
                ' the "Melder" style is in that slot.
                If DataGrid1.TableStyles(1).MappingName = "Melder" Then
                    ' Under Mono DataGrid1_KeyDown does not see the Shift key, so it is also read here.
                    If dshift Or Control.ModifierKeys = Keys.Shift Then
                        ' The anchor row itself is skipped. For example, anchor 2 and click on row
                        ' 5 flips rows 3, 4 and 5. Clicking the anchor row again runs the downward
                        ' loop zero times.
                        If anchorRow < MyHitTest.Row Then
                            ' A checked row copies column 2 into column 6, and an unchecked row
                            ' sets column 6 to 0, so column 6 always follows the flag.
                            For i = anchorRow + 1 To MyHitTest.Row
                                DataGrid1.Item(i, MyHitTest.Column) = Not CBool(DataGrid1.Item(i, MyHitTest.Column))
                                ' falls Melder eingetragen sein sollte, wird Status auf 0 gesetzt 
                                If DataGrid1.Item(i, MyHitTest.Column) = (True) Then
                                    DataGrid1.Item(i, 6) = DataGrid1.Item(i, 2)
                                Else
                                    DataGrid1.Item(i, 6) = 0
                                End If
                            Next
                        Else
                            ' The same flip runs upward with Step -1. For example, anchor 5 and
                            ' click on row 2 flips rows 4, 3 and 2.
                            For i = anchorRow - 1 To MyHitTest.Row Step -1
                                DataGrid1.Item(i, MyHitTest.Column) = Not CBool(DataGrid1.Item(i, MyHitTest.Column))
                                If DataGrid1.Item(i, MyHitTest.Column) = (True) Then
                                    DataGrid1.Item(i, 6) = DataGrid1.Item(i, 2)
                                Else
                                    DataGrid1.Item(i, 6) = 0
                                End If
                            Next

                        End If
                        ' Mono repaints only the clicked row.
                        DataGrid1.Invalidate()
                    Else
                        ' CBool turns the cell value into a Boolean before negation, and the
                        ' result is written back to the same cell.
                        DataGrid1.Item(MyHitTest.Row, MyHitTest.Column) = Not CBool(DataGrid1.Item(MyHitTest.Row, MyHitTest.Column))
                        If DataGrid1.Item(MyHitTest.Row, 1) = (True) Then
                            DataGrid1.Item(MyHitTest.Row, 6) = DataGrid1.Item(MyHitTest.Row, 2)
                        Else
                            DataGrid1.Item(MyHitTest.Row, 6) = 0
                        End If

                    End If
                End If
            End If
            ' Runs after every release on the grid, even when nothing was flipped.
            Form1.DefInstance.CheckPlausibilities_extern()
        Catch ex As Exception
            MessageBox.Show("Form2:DataGrid1_MouseUp " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets dshift only; clearing it is left to KeyUp.
    ''' </summary>
    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        Debug.WriteLine(e.Shift)
        If e.Shift Then
            dshift = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the flag on any key release, not only the release of Shift.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        dshift = False
    End Sub

    ''' <summary>
    ''' DataGrid subclass that changes key handling before the base grid sees the key.
    ''' </summary>
    Public Class xDatagrid
        Inherits System.Windows.Forms.DataGrid
        Const WM_KEYDOWN As Integer = &H100
        Const WM_KEYUP As Integer = &H101


        ''' <summary>
        ''' Only WM_KEYDOWN is rewritten. WM_KEYUP messages pass unchanged.
        ''' </summary>
        Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
            If m.Msg = WM_KEYDOWN Then
                Dim keyCode As Integer = m.WParam.ToInt32
                If keyCode = Keys.Enter Then
                    'first, check if pressed key is 'Enter' or not. if true then fake it as a 'Tab' key
                    m.WParam = New IntPtr(Keys.Tab)
                End If
                ' A key code of 0 matches no key, so the arrow keys no longer move between cells.
                If keyCode = Keys.Right Then
                    m.WParam = New IntPtr(0)
                End If
                If keyCode = Keys.Left Then
                    m.WParam = New IntPtr(0)
                End If
                If keyCode = Keys.Up Then
                    m.WParam = New IntPtr(0)
                End If
                If keyCode = Keys.Down Then
                    m.WParam = New IntPtr(0)
                End If

            End If
            Return MyBase.ProcessKeyPreview(m)

        End Function


        ''' <summary>
        ''' Any dialog key, such as Tab or Enter, marks the input in Form1 as manual before normal
        ''' processing.
        ''' </summary>
        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

            Form1.ManualInput = True
            Return MyBase.ProcessDialogKey(keyData)
        End Function


        Sub New()

        End Sub

    End Class

    Private Sub chkVAS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVAS.CheckedChanged
        Form1.DefInstance.FillVAS()

    End Sub
End Class

''' <summary>
''' Text column whose Edit does not start the base editing. It only unselects the row being edited.
''' </summary>
Public Class DataGridNoActiveCellColumn
    Inherits DataGridTextBoxColumn

    Private SelectedRow As Integer

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        ' Override Edit to so that it does not modify the painting 
        ' of the DataGrid when a cell in the column is in edit mode.

        SelectedRow = rowNum
        ' The bound allows one row past the list, which covers the grid's append row.
        If SelectedRow > -1 And SelectedRow < source.List.Count + 1 Then
            ' Now unselect the select row to avoid the highlighting.
            Me.DataGridTableStyle.DataGrid.UnSelect(SelectedRow)
        End If
    End Sub

    Public Sub New()
    End Sub
End Class


''' <summary>
''' Text column that paints every cell with Form1's light and marine blue colours instead of the
''' grid's brushes.
''' </summary>
Public Class DataGridColoredTextBoxColumn
    Inherits DataGridTextBoxColumn


    ''' <summary>
    ''' The original brushes are saved first so the Finally block can tell new brushes from the
    ''' grid's own. If building a brush fails, the cell is still painted with the grid's brush.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        Dim gridBack As Brush = backBrush, gridFore As Brush = foreBrush
        Try
            backBrush = New SolidBrush(Form1.BlauHell.Color)
            foreBrush = New SolidBrush(Form1.BlauMarine.Color)
        Catch ex As Exception
            Debug.WriteLine("Override Paint")
        Finally
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
            ' Only the brushes built here are disposed, not the grid's own.
            If Not backBrush Is gridBack Then backBrush.Dispose()
            If Not foreBrush Is gridFore Then foreBrush.Dispose()
        End Try

    End Sub

End Class
