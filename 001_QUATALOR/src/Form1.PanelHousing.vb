' Keeps the part list of the current panel in step with its housing options, and fills the
' start-up defaults. Each Switch routine reads the panel from ZView at
' ZentraleCurrencyManager.Position. It adds or removes part codes through AddProduct and
' RemoveProduct, stores the choice in the panel row and mirrors it into Form2's check boxes. It
' then calls tZentrale.AcceptChanges. SwitchNZZcheck and SwitchDINcheck only toggle the row flags
' and leave the part swaps to SwitchNZZ. SetDefault and the two voltage Format handlers work
' separately from these routines.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Printing
Imports dbautotrack.pdfwriter

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rows of one panel, set by the RowFilter in SwitchNZZ and SwitchFlush; sorted on MelderID so
    ''' Find can look up a part code. Column 5 of a found row is used as the repeat count for the
    ''' swaps.
    ''' </summary>
    Private NZZView As DataView
    Private FlushView As DataView
    Private MontageFlush As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Chooses which of the two feed-card code sets SwitchRedundanz adds and removes.
    ''' </summary>
    Public Wallmounted As Boolean

    ''' <summary>
    ''' Toggles the redundant feed set of the current panel, with Form2.Redundant as the state
    ''' switch. Unchecked adds the set for Gehäuseart 1 or 2, records it in column 6 and checks the
    ''' box. Checked removes the set recorded in column 6 and clears the box, but only if no product
    ''' occupies the slots that set takes. Any other Gehäuseart adds nothing, yet the box still
    ''' becomes Checked.
    ''' </summary>
    Public Sub SwitchRedundanz(ByVal Gehäuseart As Integer)
        ' Routine zum Wechsel von einfacher zu redundanter Einspeisung
        Dim slotstart As Integer
        ' Key of the current panel, taken from column 0 of its row; every AddProduct,
        ' RemoveProduct and filter below uses it.
        Dim Zentrale As Long
        ' The position is used as an index only after ZView is sorted by ZentraleID, so it selects
        ' the row at that place in ZentraleID order.
        Dim ZentraleIndex As Integer = ZentraleCurrencyManager.Position
        ZView.Sort = "ZentraleID"

        'nun die Produkte
        LoopView1.Sort = "LoopPosition"
        Zentrale = ZView.Item(ZentraleIndex).Item(0)
        Dim slotende As Integer
        ' An unchecked box means no redundant set is on this panel yet, so this branch adds one;
        ' the Else branch removes it.
        If Form2.Redundant.CheckState = CheckState.Unchecked Then
            ' The wall and frame variants differ in their first code, 137.285/286 against
            ' 137.290/291. The frame variant also adds 137.296, which SwitchNZZ and SwitchFlush
            ' may later swap for another code.
            If Wallmounted = True Then
                Select Case Gehäuseart
                    Case 1
                        ' Einspeisekarte mit 24V OFB
                        AddProduct(Zentrale, 0, "4.998.137.285", "")
                        AddProduct(Zentrale, 0, "4.998.153.242", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, PanelController, "")
                        AddProduct(Zentrale, 0, "4.998.137.279", "")
                        AddProduct(Zentrale, 0, "4.998.137.280", "")
                        ' Column 6 records which set was added: 1 for the single set, 2 for the
                        ' double set, and 0 once it is removed again. The removal branch reads it
                        ' to know what to take out.
                        ZView.Item(ZentraleIndex).Item(6) = 1
                    ' The double set has eight F.01U.500.374 entries and two 137.280 entries,
                    ' against four and one in the single set.
                    Case 2
                        ZView.Item(ZentraleIndex).Item(6) = 2
                        AddProduct(Zentrale, 0, "4.998.137.286", "")
                        AddProduct(Zentrale, 0, "4.998.153.242", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, PanelController, "")
                        AddProduct(Zentrale, 0, "4.998.137.279", "")
                        AddProduct(Zentrale, 0, "4.998.137.280", "")
                        AddProduct(Zentrale, 0, "4.998.137.280", "")
                End Select
            Else
                Select Case Gehäuseart
                    Case 1
                        ' Einspeisekarte mit 24V OFB
                        AddProduct(Zentrale, 0, "4.998.137.290", "")
                        AddProduct(Zentrale, 0, "4.998.153.242", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, PanelController, "")
                        AddProduct(Zentrale, 0, "4.998.137.296", "")
                        AddProduct(Zentrale, 0, "4.998.137.279", "")
                        AddProduct(Zentrale, 0, "4.998.137.280", "")
                        ZView.Item(ZentraleIndex).Item(6) = 1
                    Case 2
                        ZView.Item(ZentraleIndex).Item(6) = 2
                        AddProduct(Zentrale, 0, "4.998.137.291", "")
                        AddProduct(Zentrale, 0, "4.998.153.242", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, "F.01U.500.374", "")
                        AddProduct(Zentrale, 0, PanelController, "")
                        AddProduct(Zentrale, 0, "4.998.137.296", "")
                        AddProduct(Zentrale, 0, "4.998.137.279", "")
                        AddProduct(Zentrale, 0, "4.998.137.280", "")
                        AddProduct(Zentrale, 0, "4.998.137.280", "")
                End Select
            End If

            Form2.Redundant.CheckState = CheckState.Checked
        Else
            ' Definition slotstart und slotende
            If ZView.Item(ZentraleIndex).Item(6) = 1 Then
                ' Column 3 decides whether the reserved slots start at 7 or at 11, and column 5
                ' shifts them by 12 per step. Example: column 6 = 2, column 3 = 1, column 5 = 1
                ' gives slots 23 to 34.
                If ZView.Item(ZentraleIndex).Item(3) = 0 Or ZView.Item(ZentraleIndex).Item(3) = 2 Then
                    ' With column 6 = 1, column 3 = 0 and column 5 = 2, this gives slots 31 to 34.
                    slotstart = 7 + ZView.Item(ZentraleIndex).Item(5) * 12
                    slotende = 10 + ZView.Item(ZentraleIndex).Item(5) * 12
                Else
                    slotstart = 11 + ZView.Item(ZentraleIndex).Item(5) * 12
                    slotende = 14 + ZView.Item(ZentraleIndex).Item(5) * 12
                End If
            End If
            ' The double set reserves eight slots instead of four, so only slotende differs from
            ' the single case.
            If ZView.Item(ZentraleIndex).Item(6) = 2 Then
                If ZView.Item(ZentraleIndex).Item(3) = 0 Or ZView.Item(ZentraleIndex).Item(3) = 2 Then
                    slotstart = 7 + ZView.Item(ZentraleIndex).Item(5) * 12
                    slotende = 14 + ZView.Item(ZentraleIndex).Item(5) * 12
                Else
                    slotstart = 11 + ZView.Item(ZentraleIndex).Item(5) * 12
                    slotende = 18 + ZView.Item(ZentraleIndex).Item(5) * 12
                End If
            End If

            ' The filter covers slots slotstart to slotende of this panel. If any product sits
            ' there, removal is blocked with the MBModE message and nothing changes.
            LoopView1.RowFilter = "Zentrale = " & Zentrale & " AND (" & _
            "LoopPosition >= " & slotstart & " AND " & _
            "LoopPosition <= " & slotende & ")"
            ' The check on LoopView1.Count runs before any removal, so a blocked request leaves
            ' column 6, the parts and the check box as they were.
            If Wallmounted = True Then
                If LoopView1.Count > 0 Then
                    MsgBox(TString("MBModE"))
                Else
                    ' Column 6 is reset to 0 before the second test, so at most one of the two
                    ' removal blocks runs per call.
                    If ZView.Item(ZentraleIndex).Item(6) = 1 Then
                        ZView.Item(ZentraleIndex).Item(6) = 0
                        ' Each RemoveProduct call mirrors one AddProduct call of the matching add
                        ' branch, so the codes and their repeat counts must be changed in both
                        ' places together.
                        RemoveProduct(Zentrale, 0, "4.998.137.285")
                        RemoveProduct(Zentrale, 0, "4.998.153.242")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, PanelController)
                        RemoveProduct(Zentrale, 0, "4.998.137.279")
                        RemoveProduct(Zentrale, 0, "4.998.137.280")
                        Form2.Redundant.CheckState = CheckState.Unchecked
                    End If
                    ' Einspeisung doppelt, Flush, Flush
                    If ZView.Item(ZentraleIndex).Item(6) = 2 Then
                        ZView.Item(ZentraleIndex).Item(6) = 0
                        RemoveProduct(Zentrale, 0, "4.998.137.286")
                        RemoveProduct(Zentrale, 0, "4.998.153.242")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, PanelController)
                        RemoveProduct(Zentrale, 0, "4.998.137.279")
                        RemoveProduct(Zentrale, 0, "4.998.137.280")
                        RemoveProduct(Zentrale, 0, "4.998.137.280")
                        Form2.Redundant.CheckState = CheckState.Unchecked
                    End If
                End If
            Else
                If LoopView1.Count > 0 Then
                    MsgBox(TString("MBModE"))
                Else
                    If ZView.Item(ZentraleIndex).Item(6) = 1 Then
                        ZView.Item(ZentraleIndex).Item(6) = 0
                        RemoveProduct(Zentrale, 0, "4.998.137.290")
                        RemoveProduct(Zentrale, 0, "4.998.153.242")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, PanelController)
                        RemoveProduct(Zentrale, 0, "4.998.137.279")
                        RemoveProduct(Zentrale, 0, "4.998.137.280")
                        ' The frame set added 137.296, but SwitchNZZ or SwitchFlush may have
                        ' swapped it for 139.498 or 139.490. The current state of Form2's boxes
                        ' decides which code is removed.
                        If Form2.Neunzehnzoll.CheckState = CheckState.Checked Then
                            RemoveProduct(Zentrale, 0, "4.998.139.498")
                        ElseIf Form2.DIN.CheckState = CheckState.Checked Then
                            RemoveProduct(Zentrale, 0, "4.998.139.490")
                        Else
                            RemoveProduct(Zentrale, 0, "4.998.137.296")
                        End If

                        Form2.Redundant.CheckState = CheckState.Unchecked
                    End If
                    ' Einspeisung doppelt, Flush, Flush
                    If ZView.Item(ZentraleIndex).Item(6) = 2 Then
                        ZView.Item(ZentraleIndex).Item(6) = 0
                        RemoveProduct(Zentrale, 0, "4.998.137.291")
                        RemoveProduct(Zentrale, 0, "4.998.153.242")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, "F.01U.500.374")
                        RemoveProduct(Zentrale, 0, PanelController)
                        ' As with the single set, the Neunzehnzoll and DIN boxes decide whether
                        ' 139.498, 139.490 or 137.296 is removed.
                        If Form2.Neunzehnzoll.CheckState = CheckState.Checked Then
                            RemoveProduct(Zentrale, 0, "4.998.139.498")
                        ElseIf Form2.DIN.CheckState = CheckState.Checked Then
                            RemoveProduct(Zentrale, 0, "4.998.139.490")
                        Else
                            RemoveProduct(Zentrale, 0, "4.998.137.296")
                        End If

                        RemoveProduct(Zentrale, 0, "4.998.137.279")
                        RemoveProduct(Zentrale, 0, "4.998.137.280")
                        RemoveProduct(Zentrale, 0, "4.998.137.280")
                        Form2.Redundant.CheckState = CheckState.Unchecked
                    End If
                End If
            End If
        End If
        ' Commits the changes made to the panel row, including column 6, so the table holds them
        ' as unchanged rows.
        tZentrale.AcceptChanges()
        ' Battery sizing is recomputed because the set of parts on the panel has just changed.
        CalcBatteries(True)
        ' Repaints the plan so it shows the added or removed parts.
        Plan.Invalidate()
    End Sub
    ''' <summary>
    ''' Flips ZentraleNZZ on the current panel row and lets SwitchNZZ apply the part swaps.
    ''' Switching it on also clears ZentraleFlush, so these two routines never leave both flags set
    ''' by themselves.
    ''' </summary>
    Public Sub SwitchNZZcheck()
        ' Routine zum Wechsel der Flushmelder von 14" zu 19" und Selberstrom DIN
        Dim ZentraleIndex As Integer = ZentraleCurrencyManager.Position
        ZView.Sort = "ZentraleID"
        If ZView.Item(ZentraleIndex).Item("ZentraleNZZ") = False Then
            ZView.Item(ZentraleIndex).Item("ZentraleNZZ") = True
            ZView.Item(ZentraleIndex).Item("ZentraleFlush") = False
        Else
            ZView.Item(ZentraleIndex).Item("ZentraleNZZ") = False
        End If
        SwitchNZZ()
    End Sub
    ''' <summary>
    ''' Mirror of SwitchNZZcheck for ZentraleFlush: switching it on clears ZentraleNZZ, and
    ''' SwitchNZZ then does the swaps for both flags.
    ''' </summary>
    Public Sub SwitchDINcheck()
        ' Routine zum Wechsel der Flushmelder von 14" zu 19" und Selberstrom DIN
        Dim ZentraleIndex As Integer = ZentraleCurrencyManager.Position
        ZView.Sort = "ZentraleID"
        If ZView.Item(ZentraleIndex).Item("ZentraleFlush") = False Then
            ZView.Item(ZentraleIndex).Item("ZentraleFlush") = True
            ZView.Item(ZentraleIndex).Item("ZentraleNZZ") = False
        Else
            ZView.Item(ZentraleIndex).Item("ZentraleFlush") = False
        End If
        SwitchNZZ()
    End Sub
    ''' <summary>
    ''' Brings the panel's parts into line with the ZentraleNZZ and ZentraleFlush flags, then
    ''' updates Form2.Neunzehnzoll and Form2.DIN to match. The NZZ swaps run first and the DIN swaps
    ''' second, both on the same filtered NZZView.
    ''' </summary>
    Public Sub SwitchNZZ()
        ' Routine zum Wechsel der Flushmelder von 14" zu 19" und Selberstrom DIN
        Dim row, lauf As Integer
        Dim Zentrale As Long
        Dim ZentraleIndex As Integer = ZentraleCurrencyManager.Position
        ZView.Sort = "ZentraleID"
        Zentrale = ZView.Item(ZentraleIndex).Item(0)
        ' Restricts NZZView to the current panel, so Find only sees this panel's parts and their
        ' counts.
        NZZView.RowFilter = "Zentrale = " & Zentrale
        If ZView.Item(ZentraleIndex).Item("ZentraleNZZ") = True Then
            ' Check 19 Zoll
            If Wandmontage Then
                ' Every path through the NZZ part sets the sort to MelderID. The DIN Find calls
                ' further down rely on that sort being in place.
                NZZView.Sort = "MelderID"
                row = NZZView.Find("F.01U.511.304")
                If row <> -1 Then
                    ' VB evaluates a For bound once, when the loop starts. So the number of passes
                    ' is the count read before the first removal, whatever RemoveProduct does to
                    ' that row.
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "F.01U.511.304")
                    Next
                End If
                ' One F.01U.511.304 is added per unit of each code 137.285 to 137.289; all
                ' existing copies are removed first, so repeated calls do not pile up. Example:
                ' two of 137.285 and one of 137.288 give three.
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.137.285")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        AddProduct(Zentrale, 0, "F.01U.511.304", "")
                    Next
                End If
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.137.286")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        AddProduct(Zentrale, 0, "F.01U.511.304", "")
                    Next
                End If
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.137.287")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        AddProduct(Zentrale, 0, "F.01U.511.304", "")
                    Next
                End If
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.137.288")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        AddProduct(Zentrale, 0, "F.01U.511.304", "")
                    Next
                End If
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.137.289")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        AddProduct(Zentrale, 0, "F.01U.511.304", "")
                    Next
                End If
            Else ' Einbaumontage
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.137.296")
                ' Each unit is swapped one for one: 137.296, 137.297 and 137.298 become 139.498,
                ' 139.499 and 139.500, and the Else branch reverses the mapping.
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.296")
                        AddProduct(Zentrale, 0, "4.998.139.498", "")
                    Next
                End If
                row = NZZView.Find("4.998.137.297")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.297")
                        AddProduct(Zentrale, 0, "4.998.139.499", "")
                    Next
                End If
                row = NZZView.Find("4.998.137.298")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.298")
                        AddProduct(Zentrale, 0, "4.998.139.500", "")
                    Next
                End If
            End If
            Form2.Neunzehnzoll.CheckState = CheckState.Checked
        Else
            ' With the flag off, wall mounting removes every F.01U.511.304 added above without
            ' adding anything back.
            If Wandmontage Then
                NZZView.Sort = "MelderID"
                row = NZZView.Find("F.01U.511.304")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "F.01U.511.304")
                    Next
                End If
                Form2.Neunzehnzoll.CheckState = CheckState.Unchecked

            Else ' Einbau
                NZZView.Sort = "MelderID"
                row = NZZView.Find("4.998.139.498")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.139.498")
                        AddProduct(Zentrale, 0, "4.998.137.296", "")
                    Next
                End If
                row = NZZView.Find("4.998.139.499")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.139.499")
                        AddProduct(Zentrale, 0, "4.998.137.297", "")
                    Next
                End If
                row = NZZView.Find("4.998.139.500")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.139.500")
                        AddProduct(Zentrale, 0, "4.998.137.298", "")
                    Next
                End If
                Form2.Neunzehnzoll.CheckState = CheckState.Unchecked
            End If
        End If
        If MontageFlush.CheckState = CheckState.Checked Then
        End If

        ' DIN on swaps 137.296 for 139.490, and DIN off swaps it back. This runs after the NZZ
        ' swaps, so it only finds the 137.296 units those swaps left in place.
        If ZView.Item(ZentraleIndex).Item("ZentraleFlush") = True Then
            ' DIN
            row = NZZView.Find("4.998.137.296")
            If row <> -1 Then
                For lauf = 0 To NZZView.Item(row).Item(5) - 1
                    RemoveProduct(Zentrale, 0, "4.998.137.296")
                    AddProduct(Zentrale, 0, "4.998.139.490", "")
                Next
            End If
            Form2.DIN.CheckState = CheckState.Checked
        Else
            ' andersrum
            row = NZZView.Find("4.998.139.490")
            If row <> -1 Then
                For lauf = 0 To NZZView.Item(row).Item(5) - 1
                    RemoveProduct(Zentrale, 0, "4.998.139.490")
                    AddProduct(Zentrale, 0, "4.998.137.296", "")
                Next
            End If
            Form2.DIN.CheckState = CheckState.Unchecked
        End If
        tZentrale.AcceptChanges()
    End Sub
    ''' <summary>
    ''' Applies the choice in Form2.DIN to the panel's parts and then stores it in ZentraleFlush;
    ''' the DIN box drives this routine, not the row flag. When the box is checked, wall mounting
    ''' swaps 137.296, 137.297 and 137.298 for 139.498, 139.499 and 139.500. Other mounting swaps
    ''' only 137.296, for F.01U.512.514.
    ''' </summary>
    Public Sub SwitchFlush()
        Dim row, lauf As Integer
        Dim Zentrale As Long
        Dim ZentraleIndex As Integer = ZentraleCurrencyManager.Position
        ZView.Sort = "ZentraleID"
        Zentrale = ZView.Item(ZentraleIndex).Item(0)
        NZZView.RowFilter = "Zentrale = " & Zentrale
        ' With the box unchecked, every swap made by either mounting branch is reversed. Reversing
        ' all of them means the result does not depend on the current mounting.
        If Form2.DIN.Checked = True Then
            NZZView.Sort = "MelderID"
            If Wandmontage Then
                row = NZZView.Find("4.998.137.296")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.296")
                        AddProduct(Zentrale, 0, "4.998.139.498", "")
                    Next
                End If
                row = NZZView.Find("4.998.137.297")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.297")
                        AddProduct(Zentrale, 0, "4.998.139.499", "")
                    Next
                End If
                row = NZZView.Find("4.998.137.298")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.298")
                        AddProduct(Zentrale, 0, "4.998.139.500", "")
                    Next
                End If
            Else
                row = NZZView.Find("4.998.137.296")
                If row <> -1 Then
                    For lauf = 0 To NZZView.Item(row).Item(5) - 1
                        RemoveProduct(Zentrale, 0, "4.998.137.296")
                        AddProduct(Zentrale, 0, "F.01U.512.514", "")
                    Next
                End If
            End If
            ' Typ ausgewählt
            ZView.Item(ZentraleIndex).Item("ZentraleFlush") = True
        Else
            ' The sort is set again here because this branch does not pass through the assignment
            ' in the checked branch.
            NZZView.Sort = "MelderID"
            row = NZZView.Find("4.998.139.498")
            If row <> -1 Then
                For lauf = 0 To NZZView.Item(row).Item(5) - 1
                    RemoveProduct(Zentrale, 0, "4.998.139.498")
                    AddProduct(Zentrale, 0, "4.998.137.296", "")
                Next
            End If
            row = NZZView.Find("4.998.139.499")
            If row <> -1 Then
                For lauf = 0 To NZZView.Item(row).Item(5) - 1
                    RemoveProduct(Zentrale, 0, "4.998.139.499")
                    AddProduct(Zentrale, 0, "4.998.137.297", "")
                Next
            End If
            row = NZZView.Find("4.998.139.500")
            If row <> -1 Then
                For lauf = 0 To NZZView.Item(row).Item(5) - 1
                    RemoveProduct(Zentrale, 0, "4.998.139.500")
                    AddProduct(Zentrale, 0, "4.998.137.298", "")
                Next
            End If
            ' The flush frame that other mounting swapped in for 137.296 is swapped back.
            row = NZZView.Find("F.01U.512.514")
            If row <> -1 Then
                For lauf = 0 To NZZView.Item(row).Item(5) - 1
                    RemoveProduct(Zentrale, 0, "F.01U.512.514")
                    AddProduct(Zentrale, 0, "4.998.137.296", "")
                Next
            End If
            ZView.Item(ZentraleIndex).Item("ZentraleFlush") = False
        End If
        tZentrale.AcceptChanges()
    End Sub
#Region "SuperZoom FSC finished"
    ''' <summary>
    ''' Fills the start-up fields with defaults that depend on Standard: VDS gets 72 and 30 with a
    ''' BatVarAh of 40, any other value gets 30 and 30 with 24. The same values then go into a new
    ''' tProject row with ProjectID 0.
    ''' </summary>
    Private Sub SetDefault()
        ' Routine, die die Texte bei dem Start mit Defaultwerten füllt
        ' Standby und Alarmzeit
        If Standard = "VDS" Then
            StandbyText.Text = "72"
            AlarmText.Text = "30"
            tStandby = 72
            tAlarm = 30
            BatVarAh.Text = 40
        Else
            StandbyText.Text = "30"
            AlarmText.Text = "30"
            tStandby = 30
            tAlarm = 30
            BatVarAh.Text = 24
        End If
        ' The check boxes are set before MontageDO runs, so it sees frame mounting and CheckMPCB
        ' as the starting state.
        CheckMPCB.Checked = True
        CheckMPCA.Checked = False
        MontageWand.Checked = False
        MontageRahmen.Checked = True
        ProjektBez.Text = ""
        ProjektBezText.Text = ""
        MontageDO()
        LanguageSetup(True)
        LanguageSelect.SelectedIndex = 0

        ' The row copies the just-set text boxes, so it must be built after them. Any value other
        ' than "VDS" is stored as the standard "EN".
        newRow1 = tProject.NewRow()
        newRow1("ProjectID") = 0
        newRow1("ProjectName") = ProjektBez.Text
        newRow1("ProjectText") = ProjektBezText.Text
        newRow1("ProjectStandby") = StandbyText.Text
        newRow1("ProjectAlarm") = AlarmText.Text
        newRow1("ProjectVersion") = QUATALORVersion
        newRow1("ProjectCable") = 0.8
        If Standard = "VDS" Then
            newRow1("ProjectStandard") = "VDS"
        Else
            newRow1("ProjectStandard") = "EN"
        End If
        ' "Frame" matches MontageRahmen being checked above; ProjectMPC 0 goes with CheckMPCA
        ' being unchecked.
        newRow1("ProjectMounting") = "Frame"
        newRow1("ProjectSpec") = 1
        newRow1("ProjectMPC") = 0
        tProject.Rows.Add(newRow1)
        ' These texts use a decimal comma; "0,8" shows the same value as the 0.8 stored in
        ' ProjectCable.
        LDText.Text = "0,8"
        LQText.Text = "0,5"
    End Sub
#End Region
    ''' <summary>
    ''' Turns the bound LSN voltage into text with two decimals and colors Form2.LSNVolt crimson
    ''' above 15. A DBNull value is shown as "0.00" and leaves the color as it was.
    ''' </summary>
    Private Sub LSNVoltBinding_Format(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ConvertEventArgs) Handles LSNVoltBinding.Format
        If IsDBNull(e.Value) = False Then
            e.Value = Format$(e.Value, "##0.00")
            ' e.Value is already the formatted string at this point, so the test uses the rounded
            ' value. Example: 15.004 becomes "15.00", which is not above 15 and stays black;
            ' 15.006 becomes "15.01" and turns crimson.
            Select Case e.Value
                Case Is > 15
                    Form2.LSNVolt.ForeColor = Color.Crimson
                Case Else
                    Form2.LSNVolt.ForeColor = Color.Black
            End Select
        Else
            e.Value = "0.00"
        End If
    End Sub
    ''' <summary>
    ''' Same formatting, threshold and DBNull handling as the LSN handler, applied to Form2.AuxVolt.
    ''' </summary>
    Private Sub AUXVoltBinding_Format(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ConvertEventArgs) Handles AUXVoltBinding.Format
        If IsDBNull(e.Value) = False Then
            e.Value = Format$(e.Value, "##0.00")
            Select Case e.Value
                Case Is > 15
                    Form2.AuxVolt.ForeColor = Color.Crimson
                Case Else
                    Form2.AuxVolt.ForeColor = Color.Black
            End Select
        Else
            e.Value = "0.00"
        End If
    End Sub

End Class
