' Rebuilds the list of plausibility messages for one panel (Zentrale), or only the network-wide
' limits when zID is -1, by counting rows of the shared PLLoopView, PLView and PLZView data views
' under a series of row filters. Each message sits at the same index in three parallel lists:
' PL.ListBox1.Items holds its text, PLColor its colour and PLList a string key. Every check either
' rewrites the entry found under its key, appends a new one, or removes it. Totals are always
' counted before the checks that read them: the two-pass totals feed the network and panel limits,
' and later filtered loops feed the pairing checks. The views keep whatever RowFilter and Sort the
' last step set, so their earlier state is not restored on return.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' zID is the ZentraleID of the panel to check, or -1, which clears the message list and stops
    ''' after the network-wide checks. Entries are found by a linear search of PLList. When the For
    ''' loop ends without Exit For, u equals PLList.Count; with an empty list the body never runs
    ''' and u stays 0, which is also the count. That equality is the test used throughout to decide
    ''' whether to append. Any change to one of the three lists must be mirrored in the other two,
    ''' or a later RemoveAt drops the wrong text or colour.
    ''' </summary>
    Private Sub CheckPlausibilities(ByVal zID As Long)
        ' Meldergruppen, Devices and mBusbyPMMB end up as the panel totals shown in the labels,
        ' while mBusbyPMMB_Afr keeps the unfiltered network total that pass 1 would otherwise
        ' overwrite. SD and GS are filled in the same passes and read only at the end of the panel
        ' block.
        Dim Meldergruppen As Integer = 0, Devices As Integer = 0, mBusbyPMMB As Integer = 0, mBusbyPMMB_Afr As Integer = 0
        Dim SD As Integer = 0, GS As Integer = 0
        Dim MPLFBZ As Integer = 0, MRS As Integer = 0, MpotiSlimBreak As Integer = 0
        Dim FAP As Integer = 0, FAPB As Integer = 0, FAPT As Integer = 0, BlendeW As Integer = 0, BlendeT As Integer = 0, FAPSockel As Integer = 0, DKT As Integer = 0, MKT As Integer = 0, MSS As Integer = 0, MKS As Integer = 0
        ' These seven counters are declared As Object, so every sum, subtraction and comparison
        ' made on them below is resolved by late binding at run time instead of by Integer
        ' arithmetic.
        Dim DOM As Object = 0, NMSKV As Object = 0, Term1 As Object = 0, Term2 As Object = 0, SMF As Object = 0, SMFB As Object = 0, Ring As Object = 0
        Dim SPZentralen As Integer = 0, MPLW2000 As Integer = 0, FAT_II As Integer = 0, FBF As Integer = 0, GM As Integer = 0, PLZ As Integer = 0, MPLWPLZ As Integer = 0, [SUB] As Integer = 0, MAR As Integer = 0
        Dim IOP20 As Integer = 0, BZPL As Integer = 0, CPU20 As Integer = 0, IOS As Integer = 0, IOSin As Integer = 0
        Dim AT2000 As Integer = 0, ENO22 As Integer = 0, IOP20_MMIO As Integer = 0, MMIO As Integer = 0, ENO2200 As Integer = 0
        Dim FAT2002 As Integer = 0, FBS As Integer = 0, KabelS As Integer = 0, MBox As Integer = 0, ENO As Integer = 0, Box As Integer = 0, TAE2000 As Integer = 0
        Dim MPLWSUB As Integer = 0, MPLWLanlayer As Integer = 0, MPLWSubLayer As Integer = 0
        Dim IOP_EM As Integer = 0, CPD_RS As Integer = 0, IOP_RS4 As Integer = 0, MPL20 As Integer = 0, RASMS As Integer = 0, RASMS2 As Integer = 0, UAR1 As Integer = 0, UAR As Integer = 0
        Dim MKRNTC As Integer = 0, MKRTerm As Integer = 0, AddInserts As Integer = 0, DBB As Integer = 0, Rauchmelder As Integer = 0, Dach As Integer = 0
        Dim Loesch300 As Integer = 0, Leer300 As Integer = 0, Loesch1500 As Integer = 0, Leer1500 As Integer = 0
        Dim UhrSchnittstellen As Integer = 0, MUPS As Integer = 0, LWL As Integer = 0, UGMZ As Integer = 0, MAP_VIT As Integer = 0, GAE As Integer = 0
        ' u is the shared index for every search loop in the method. After a search, u <
        ' PLList.Count means the key was found at u, and u = PLList.Count means it was not. ii and
        ' jj are only used for the bit count over AuxExtraCZM near the end; LoopPos holds a
        ' DataView.Find result.
        Dim u, ii, jj, maxZentralen, LoopPos As Integer
        ' Both flags are reset again just before they are computed, so their values do not leak
        ' from one check to another within a run.
        Dim GATon1500A As Boolean = False, UGM As Boolean = False
        Dim pass As Integer = 0
        ' With -1 every earlier message is dropped, so the network run starts from an empty list
        ' and only the network-level keys can appear afterwards. A panel run keeps the existing
        ' entries and edits them in place, which is why each check below must also remove its own
        ' entry when its condition is false.
        If zID = -1 Then
            PL.ListBox1.Items.Clear()
            PLList.Clear() : PLColor.Clear()
        End If
        ' Two counting passes over the same views. Pass 0 has no row filter and counts the whole
        ' network; pass 1 filters on this panel. Meldergruppen, Devices, mBusbyPMMB, SD and GS are
        ' reset at the start of each pass, so after the loop they hold the pass 1 values. Only the
        ' network address total from pass 0 is kept, in mBusbyPMMB_Afr. With zID = -1, pass 1
        ' filters on "Zentrale = -1", so the panel totals then come only from rows carrying that
        ' value.
        For pass = 0 To 1
            If pass = 0 Then
                ' An empty RowFilter removes any filter left on the view by an earlier step or an
                ' earlier call, so pass 0 sees every loop row.
                PLLoopView.RowFilter = ""
            Else
                ' The filter is built by string concatenation, so zID goes in as a numeric
                ' literal; zID = -1 produces "Zentrale = -1".
                PLLoopView.RowFilter = "Zentrale = " & zID
            End If
            Meldergruppen = 0 : Devices = 0 : mBusbyPMMB = 0 : SD = 0 : GS = 0
            ' Each loop row adds column 6 plus column 8 to both Meldergruppen and mBusbyPMMB, and
            ' column 5 to Devices. A row with 3 in column 6, 2 in column 8 and 40 in column 5 adds
            ' 5 to each of the first two totals and 40 to Devices. The PLView loop below then adds
            ' per-item amounts on top of this seed.
            For u = 0 To PLLoopView.Count - 1
                Meldergruppen = Meldergruppen + PLLoopView.Item(u).Item(6) + PLLoopView.Item(u).Item(8)
                mBusbyPMMB = mBusbyPMMB + PLLoopView.Item(u).Item(6) + PLLoopView.Item(u).Item(8)
                Devices = Devices + PLLoopView.Item(u).Item(5)
                ' Only writes a debug trace and changes no total. Not applies to the comparison
                ' with zero, because comparison binds tighter than Not, so the trace fires for a
                ' nonzero AuxExtraCZM on a loop whose type is CZM 0004 A.
                If Not PLLoopView.Item(u).Item("AuxExtraCZM") = 0 And PLLoopView.Item(u).Item("LoopType") = "CZM 0004 A" Then Debug.WriteLine("AuxextraCZM = " & PLLoopView.Item(u).Item("AuxExtraCZM"))
            Next
            If pass = 0 Then
                ' PLView gets the same filter as the loop view in each pass, so in pass 1 both
                ' views describe the same panel and in pass 0 both describe the whole network.
                PLView.RowFilter = ""
            Else
                PLView.RowFilter = "Zentrale = " & zID
            End If
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "4.998.143.287" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.143.287EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.143.390" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.143.390EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.143.391" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3
                If PLView.Item(u).Item(0) = "4.998.143.391EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3
                If PLView.Item(u).Item(0) = "4.998.143.397" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3
                If PLView.Item(u).Item(0) = "4.998.143.397EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3
                If PLView.Item(u).Item(0) = "4.998.143.398" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3
                If PLView.Item(u).Item(0) = "4.998.143.398EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3

                ' This group mixes weights 1 and 2: the .252 and .255 IDs count once, the .253 and
                ' .256 IDs count twice. For example, 3 units of F.01U.029.253 add 6.
                If PLView.Item(u).Item(0) = "F.01U.029.252" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1561-5
                If PLView.Item(u).Item(0) = "F.01U.029.252EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1561-5
                If PLView.Item(u).Item(0) = "F.01U.029.253" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1561
                If PLView.Item(u).Item(0) = "F.01U.029.253EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1561
                If PLView.Item(u).Item(0) = "F.01U.029.255" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1561-5
                If PLView.Item(u).Item(0) = "F.01U.029.255EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1561-5
                If PLView.Item(u).Item(0) = "F.01U.029.256" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1561
                If PLView.Item(u).Item(0) = "F.01U.029.256EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1561


                ' F.01U.523.280 and its EXP form carry weight 3; the .281 and .278 IDs carry
                ' weight 1.
                If PLView.Item(u).Item(0) = "F.01U.523.281" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.523.281EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.523.280" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3  '1560
                If PLView.Item(u).Item(0) = "F.01U.523.280EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 3  '1560
                If PLView.Item(u).Item(0) = "F.01U.523.278" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.523.278EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)

                ' Every ID in this group of seven counts once per unit in column 5.
                If PLView.Item(u).Item(0) = "F.01U.078.494" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1562
                If PLView.Item(u).Item(0) = "F.01U.078.495" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1511
                If PLView.Item(u).Item(0) = "F.01U.078.495EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1511
                If PLView.Item(u).Item(0) = "F.01U.078.496" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1561
                If PLView.Item(u).Item(0) = "F.01U.078.496EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1561
                If PLView.Item(u).Item(0) = "F.01U.078.497" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1575
                If PLView.Item(u).Item(0) = "F.01U.078.497EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1575

                ' The .877 and .875 IDs count once; the .876 and .874 IDs, with their EXP forms,
                ' count twice.
                If PLView.Item(u).Item(0) = "F.01U.083.877" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1588
                If PLView.Item(u).Item(0) = "F.01U.083.877EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1588
                If PLView.Item(u).Item(0) = "F.01U.083.875" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1525
                If PLView.Item(u).Item(0) = "F.01U.083.875EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '1525
                If PLView.Item(u).Item(0) = "F.01U.083.876" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1539
                If PLView.Item(u).Item(0) = "F.01U.083.876EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1539
                If PLView.Item(u).Item(0) = "F.01U.083.874" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2  '1566
                If PLView.Item(u).Item(0) = "F.01U.083.874EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2


                ' These two IDs add to mBusbyPMMB here and are counted again further down into MAR
                ' and [SUB], which drive the BZPL and CPU20 requirements.
                If PLView.Item(u).Item(0) = "4.998.149.387" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '2561 Ort
                If PLView.Item(u).Item(0) = "4.998.142.207" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '2561 Rahmen
                ' Weight 8: one row with 2 in column 5 adds 16 to mBusbyPMMB.
                If PLView.Item(u).Item(0) = "4.998.117.755" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 8 '1575 Alte Montageplatte
                If PLView.Item(u).Item(0) = "4.998.117.756" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '1528
                If PLView.Item(u).Item(0) = "4.998.117.756EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '1528
                If PLView.Item(u).Item(0) = "4.998.117.752" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)      '1577 '2785
                If PLView.Item(u).Item(0) = "4.998.117.752EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)      '1577 '2785
                If PLView.Item(u).Item(0) = "4.998.117.757" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)      '1576  UEZ IM Gehaeuse
                If PLView.Item(u).Item(0) = "4.998.117.757EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)      '1576  UEZ IM Gehaeuse

                ' Both IDs on these two lines count twice per unit.
                If PLView.Item(u).Item(0) = "4.998.117.579" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 ' 2279
                If PLView.Item(u).Item(0) = "4.998.117.576" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 ' 2279
                If PLView.Item(u).Item(0) = "4.998.117.753EXP" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)      '1576-4

                ' SD and GS are used only by the EN54 hint and the FMC420RW hint at the end of the
                ' method.
                If PLView.Item(u).Item(0) = "F.01U.012.534" Then SD = SD + PLView.Item(u).Item(5)  '1525
                ' SD sums four IDs at weight 1. Unlike mBusbyPMMB it does not include any loop-row
                ' seed, so it stays 0 on a panel without these IDs.
                If PLView.Item(u).Item(0) = "F.01U.012.535" Then SD = SD + PLView.Item(u).Item(5) ' 1525
                If PLView.Item(u).Item(0) = "F.01U.012.534EXP" Then SD = SD + PLView.Item(u).Item(5)  '1525
                If PLView.Item(u).Item(0) = "F.01U.012.535EXP" Then SD = SD + PLView.Item(u).Item(5) ' 1525
                ' These three IDs feed mBusbyPMMB at weight 2, not SD.
                If PLView.Item(u).Item(0) = "F.01U.012.542" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '1561
                If PLView.Item(u).Item(0) = "F.01U.012.571" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '1525
                If PLView.Item(u).Item(0) = "F.01U.012.578" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '1576
                ' Weight 8 per unit, like the other weight-8 IDs above.
                If PLView.Item(u).Item(0) = "F.01U.033.251" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 8 'MPLPI LS

                If PLView.Item(u).Item(0) = "F.01U.080.970" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 'MPLPI

                ' F.01U.033.255 and F.01U.073.324 count twice per unit; the .256 and .257 IDs
                ' count once.
                If PLView.Item(u).Item(0) = "F.01U.033.255" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '2808
                If PLView.Item(u).Item(0) = "F.01U.033.256" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '2808 v2
                If PLView.Item(u).Item(0) = "F.01U.033.257" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) '2808 v3
                If PLView.Item(u).Item(0) = "F.01U.073.324" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 2 '2508

                '****************************************************
                If PLView.Item(u).Item(0) = "F.01U.012.780" Then GS = GS + PLView.Item(u).Item(5) '2818
                ' GS is summed from this ID and the one just above at weight 1.
                If PLView.Item(u).Item(0) = "F.01U.012.709" Then GS = GS + PLView.Item(u).Item(5) '2841V1

                ' From here to the VdS group and the F.01U.141 IDs, each match adds column 5 to
                ' Meldergruppen at weight 1, on top of the loop-row seed; none of these IDs
                ' touches mBusbyPMMB. A panel with loop seed 20 and 4 units of one of these IDs
                ' shows 24 in the first label.
                If PLView.Item(u).Item(0) = "4.998.001.981" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)     '1550-18!!
                If PLView.Item(u).Item(0) = "F.01U.523.579" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)     '1560 alt
                If PLView.Item(u).Item(0) = "4.998.112.081" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)      '1561-5 6
                If PLView.Item(u).Item(0) = "4.998.112.082" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.010.933" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.117.765" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.117.764" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.112.084" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.112.080" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5) '1561-5

                If PLView.Item(u).Item(0) = "F.01U.026.291" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5) '1561-5
                If PLView.Item(u).Item(0) = "F.01U.026.294" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5) '2125-4

                If PLView.Item(u).Item(0) = "F.01U.029.861" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.510.649" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5) '1567-5
                If PLView.Item(u).Item(0) = "F.01U.510.654" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5) '2505-4 (IP65) 

                If PLView.Item(u).Item(0) = "F.01U.026.293" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '1561-5
                If PLView.Item(u).Item(0) = "F.01U.029.857" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '1561
                If PLView.Item(u).Item(0) = "F.01U.510.656" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '2507-4(IP220)
                If PLView.Item(u).Item(0) = "F.01U.510.653" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '2505-4(IP65)

                If PLView.Item(u).Item(0) = "F.01U.026.292" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)   '1561-5
                If PLView.Item(u).Item(0) = "F.01U.029.867" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)   '1561

                If PLView.Item(u).Item(0) = "F.01U.026.295" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)   '2125-4
                If PLView.Item(u).Item(0) = "F.01U.029.862" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)   '2125

                If PLView.Item(u).Item(0) = "F.01U.026.138" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5) '2125-6

                If PLView.Item(u).Item(0) = "4.998.142.206" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)   '2561-5
                If PLView.Item(u).Item(0) = "4.998.001.940" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.011.479" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.142.205" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '2561-5 IO
                If PLView.Item(u).Item(0) = "F.01U.011.951" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '2509-5

                If PLView.Item(u).Item(0) = "F.01U.011.952" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.012.771" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '1562-5
                If PLView.Item(u).Item(0) = "F.01U.012.777" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '1561-5

                If PLView.Item(u).Item(0) = "F.01U.082.893" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)  '1561-5

                ' VdS Standard2 für die 5000 Zentralen
                If PLView.Item(u).Item(0) = "2.799.330.835" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "2.799.330.834" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)

                If PLView.Item(u).Item(0) = "4.998.117.239" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.101.153" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.025.351" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "3.902.103.082" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "3.902.103.046" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.105.007" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.098.970" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.098.967" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.025.354" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.107.056" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)

                ' These five IDs also add to Meldergruppen at weight 1.
                If PLView.Item(u).Item(0) = "F.01U.143.245" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.141.197" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.141.198" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.141.195" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.141.196" Then Meldergruppen = Meldergruppen + PLView.Item(u).Item(5)

                If PLView.Item(u).Item(0) = "4.998.137.269" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5) * 8
                If PLView.Item(u).Item(0) = "4.998.137.272" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.063.204" Then mBusbyPMMB = mBusbyPMMB + PLView.Item(u).Item(5)

            Next

            ' Captured before pass 1 resets mBusbyPMMB, so this holds the total over all loop and
            ' PLView rows with no filter; pass 1 then leaves the panel total in mBusbyPMMB.
            If pass = 0 Then mBusbyPMMB_Afr = mBusbyPMMB
        Next

        ' Network check: the unfiltered total is compared with 32512. The PLMGES entry is
        ' rewritten with the current number, or appended in red, and it is removed once the total
        ' drops back to 32512 or below.
        If mBusbyPMMB_Afr > 32512 Then
            ' The form is shown whenever the limit is exceeded, even when the entry already
            ' existed.
            PL.Show()
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLMGES" Then
                    ' Only the text is replaced here; the colour stored at u stays as it was set
                    ' when the entry was added.
                    PL.ListBox1.Items(u) = TString("F2Net") & " : " & TString("Toomany") & " " & TString("PLMPL") & mBusbyPMMB_Afr & " (max. 32512)"
                    Exit For
                End If
            Next
            ' u reaches PLList.Count only when the search ran to the end without finding PLMGES.
            If u = PLList.Count Then
                PL.ListBox1.Items.Add(TString("F2Net") & " : " & TString("Toomany") & " " & TString("PLMPL") & mBusbyPMMB_Afr & " (max. 32512)")
                ' Colour and key are appended directly after the text so all three lists grow by
                ' one entry together and stay index-aligned.
                PLColor.Add("RED")
                PLList.Add("PLMGES")
            End If
        Else
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLMGES" Then
                    ' All three RemoveAt calls use the same index, and Exit For follows at once
                    ' because every later index shifts down by one after removal.
                    PL.ListBox1.Items.RemoveAt(u)
                    PLList.RemoveAt(u)
                    PLColor.RemoveAt(u)
                    Exit For
                End If
            Next
        End If
        ' DataView.Find searches on the Sort column, so the sort must be ZentraleID before looking
        ' up zID. Z is the row position in the sorted view, or -1 when no row has that ID.
        PLZView.Sort = "ZentraleID"
        Dim Z As Integer = PLZView.Find(zID)

        ' Panel limit while MontageNet is checked; mBusbyPMMB here is the pass 1 total for zID.
        ' Overload1 is indexed by the view position Z, not by zID, and is only written when the
        ' panel was found. For example, a total of 2100 sets Overload1(Z) and shows 2100 against
        ' max. 2032.
        If mBusbyPMMB > 2032 And MontageNet.CheckState = CheckState.Checked Then
            PL.Show()
            If Z <> -1 Then Overload1(Z) = True
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLM" Then
                    ' The message carries the current panel total, so the text is refreshed on
                    ' every run while the entry stays listed.
                    PL.ListBox1.Items(u) = TString("SPZentrale") & " " & TString("Toomany") & " " & TString("PLMPL") & " " & mBusbyPMMB & " (max. 2032)"
                    Exit For
                End If
            Next
            If u = PLList.Count Then
                PL.ListBox1.Items.Add(TString("SPZentrale") & " " & TString("Toomany") & " " & TString("PLMPL") & " " & mBusbyPMMB & " (max. 2032)")
                PLColor.Add("RED")
                PLList.Add("PLM")
            End If
        Else
            ' With MontageNet unchecked this branch always runs, and the 4096 block below then
            ' decides the flag.
            If Z <> -1 Then Overload1(Z) = False
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLM" Then
                    PL.ListBox1.Items.RemoveAt(u)
                    PLList.RemoveAt(u)
                    PLColor.RemoveAt(u)
                    Exit For
                End If
            Next
        End If


        ' Same pattern with limit 4096 and key PLM1 when MontageNet is unchecked. After a call at
        ' most one of PLM and PLM1 is listed, because each is removed whenever its own condition
        ' is false. For example, 3000 with MontageNet unchecked lists neither.
        If mBusbyPMMB > 4096 And MontageNet.CheckState = CheckState.Unchecked Then
            PL.Show()
            If Z <> -1 Then Overload1(Z) = True
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLM1" Then
                    PL.ListBox1.Items(u) = TString("SPZentrale") & " " & TString("Toomany") & " " & TString("PLMPL") & " " & mBusbyPMMB & " (max. 4096)"
                    Exit For
                End If
            Next
            If u = PLList.Count Then
                PL.ListBox1.Items.Add(TString("SPZentrale") & " " & TString("Toomany") & " " & TString("PLMPL") & " " & mBusbyPMMB & " (max. 4096)")
                PLColor.Add("RED")
                PLList.Add("PLM1")
            End If
        Else
            ' With MontageNet checked the 2032 block above has already set the flag.
            If Z <> -1 And MontageNet.CheckState = CheckState.Unchecked Then Overload1(Z) = False
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLM1" Then
                    PL.ListBox1.Items.RemoveAt(u)
                    PLList.RemoveAt(u)
                    PLColor.RemoveAt(u)
                    Exit For
                End If
            Next
        End If

        ' maxZentralen only supplies the number shown as the maximum in the message below.
        If checkBus = True Then maxZentralen = 8 Else maxZentralen = 32


        ' And binds tighter than Or, so this reads (more than 32 panels and checkBus off) Or (more
        ' than 8 panels and checkBus on). maxZentralen above only feeds the limit in the message;
        ' the test itself repeats 8 and 32.
        If GetZCount() > 32 And checkBus = False Or GetZCount() > 8 And checkBus = True Then
            ' Network panel-count check keyed PLZGES. The text calls GetZCount() again, so the
            ' shown count follows the current number of panels on every run.
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLZGES" Then
                    PL.ListBox1.Items(u) = TString("SNET1") & " : " & GetZCount() & " (max. " & maxZentralen & ")"
                    Exit For
                End If
            Next
            If u = PLList.Count Then
                ' A red entry is appended once; later runs only rewrite its text.
                PL.ListBox1.Items.Add(TString("SNET1") & " : " & GetZCount() & " (max. " & maxZentralen & ")")
                PLColor.Add("RED")
                PLList.Add("PLZGES")
            End If
        Else
            ' The entry is removed as soon as the count is back within the limit for the current
            ' checkBus setting.
            For u = 0 To PLList.Count - 1
                If PLList.Item(u) = "PLZGES" Then
                    PL.ListBox1.Items.RemoveAt(u)
                    PLList.RemoveAt(u)
                    PLColor.RemoveAt(u)
                    Exit For
                End If
            Next
        End If

        ' Network-only run: the label shows the network total and the headroom left, so a total of
        ' 30000 shows 2512 remaining. The other two labels are hidden, and none of the per-panel
        ' checks below run for zID = -1.
        If zID = -1 Then
            PL.Melderlabel.Text = DefInstance.TString("SL1") & ": " & DefInstance.TString("PLMPL") & " " & mBusbyPMMB_Afr & " (max 32512) " & DefInstance.TString("PLREM") & " " & 32512 - mBusbyPMMB_Afr
            PL.Deviceslabel.Visible = False
            PL.MPLabel.Visible = False
        Else
            ' Panel run: all three labels are made visible and show the pass 1 totals for zID.
            PL.Deviceslabel.Visible = True
            PL.MPLabel.Visible = True
            PL.Melderlabel.Text = DefInstance.TString("PLML") & Meldergruppen
            PL.Deviceslabel.Text = DefInstance.TString("PLDL") & Devices
            PL.MPLabel.Text = DefInstance.TString("PLMPL") & mBusbyPMMB
            PLZView.Sort = "ZentraleID"
            ' Z is looked up again here and is used unguarded by the checks that read column 6 of
            ' the panel's PLZView row.
            Z = PLZView.Find(zID)
            ' PLRedundanz is set to Meldergruppen further down in this branch, so on repeated runs
            ' this prompt fires only when the count has risen above 512 since the last panel run,
            ' and only while column 6 of the panel row is 0. It unchecks Form2.Redundant and opens
            ' Redundanzabfrage modally unless it is already visible.
            If Meldergruppen > 512 And PLRedundanz <= 512 And PLZView.Item(Z).Item(6) = 0 Then
                Form2.Redundant.CheckState = System.Windows.Forms.CheckState.Unchecked
                If Not Redundanzabfrage.Visible Then Redundanzabfrage.ShowDialog()
            End If
            ' The filter keeps only this panel's rows with either of the two EA MelderIDs, so
            ' MPLFBZ becomes the sum of their column 5.
            PLView.RowFilter = "Zentrale = " & zID & " AND ((MelderID = '4.998.137.274EA') OR (MelderID = 'F.01U.080.970EA'))"

            MPLFBZ = 0
            For u = 0 To PLView.Count - 1
                MPLFBZ = MPLFBZ + PLView.Item(u).Item(5)
            Next

            ' More than 8 adds the blue PLLOESCH hint once. Its text is fixed, so when the key is
            ' found the search just stops and nothing is rewritten.
            If MPLFBZ > 8 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "PLLOESCH" Then
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLLoesch"))
                    PLColor.Add("BLUE")
                    PLList.Add("PLLOESCH")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "PLLOESCH" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If
            ' Any nonzero MPLFBZ adds the three-line group PLLOESCH1 to PLLOESCH3. The search
            ' stops at whichever of the three keys it meets first, so the group is appended only
            ' when none of them is listed.
            If MPLFBZ > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "PLLOESCH1" Then
                        Exit For
                    End If
                    If PLList.Item(u) = "PLLOESCH2" Then
                        Exit For
                    End If
                    If PLList.Item(u) = "PLLOESCH3" Then
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    ' The three entries are appended in one step so they stay adjacent and share
                    ' the blue colour.
                    PL.ListBox1.Items.Add(TString("PLLoesch1"))
                    PLColor.Add("BLUE")
                    PLList.Add("PLLOESCH1")
                    PL.ListBox1.Items.Add("- " & TString("PLLoesch2"))
                    PLColor.Add("BLUE")
                    PLList.Add("PLLOESCH2")
                    PL.ListBox1.Items.Add("- " & TString("PLLoesch3"))
                    PLColor.Add("BLUE")
                    PLList.Add("PLLOESCH3")
                End If
            Else
                ' Each search removes the first of the three keys it meets, so it runs three times.
                For iLoesch As Integer = 1 To 3
                    For u = 0 To PLList.Count - 1
                        If PLList.Item(u) = "PLLOESCH1" Then
                            PL.ListBox1.Items.RemoveAt(u)
                            PLList.RemoveAt(u)
                            PLColor.RemoveAt(u)
                            Exit For
                        End If
                        If PLList.Item(u) = "PLLOESCH2" Then
                            PL.ListBox1.Items.RemoveAt(u)
                            PLList.RemoveAt(u)
                            PLColor.RemoveAt(u)
                            Exit For
                        End If
                        If PLList.Item(u) = "PLLOESCH3" Then
                            PL.ListBox1.Items.RemoveAt(u)
                            PLList.RemoveAt(u)
                            PLColor.RemoveAt(u)
                            Exit For
                        End If
                    Next
                Next iLoesch
            End If

            ' Unlike the Meldergruppen prompt above, this one keeps no value from the previous
            ' run. With more than one EA unit and column 6 at 0 it opens on every panel run unless
            ' the dialog is already visible.
            If MPLFBZ > 1 And PLZView.Item(Z).Item(6) = 0 Then
                Form2.Redundant.CheckState = System.Windows.Forms.CheckState.Unchecked
                If Not Redundanzabfrage.Visible Then Redundanzabfrage.ShowDialog()
            End If

            ' Stored after both prompts, so the next run compares its count against this run's
            ' value.
            PLRedundanz = Meldergruppen

            MRS = 0 : MpotiSlimBreak = 0
            PLView.RowFilter = "Zentrale = " & zID & " AND  Art = 'Zentrale'"
            For u = 0 To PLView.Count - 1   'MPLEX
                If PLView.Item(u).Item(0) = "4.998.137.281" Then
                    MRS = MRS + 64 * PLView.Item(u).Item(5)
                    MpotiSlimBreak = MpotiSlimBreak + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "4.998.137.282" Then
                    MRS = MRS + 128 * PLView.Item(u).Item(5)
                    MpotiSlimBreak = MpotiSlimBreak + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "4.998.137.283" Then
                    MRS = MRS + 512 * PLView.Item(u).Item(5)
                    MpotiSlimBreak = MpotiSlimBreak + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "4.998.137.284" Then
                    MRS = MRS + 1024 * PLView.Item(u).Item(5)
                    MpotiSlimBreak = MpotiSlimBreak + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "F.01U.076.111" Then
                    MRS = MRS + 2048 * PLView.Item(u).Item(5)
                    MpotiSlimBreak = MpotiSlimBreak + PLView.Item(u).Item(5)
                End If
            Next

            ' Above 512 the RD entry is shown. Its text and colour depend on column 6 of the
            ' panel's PLZView row: 0 gives PLRED1 in red, anything else PLRED2 in green. Both text
            ' and colour are rewritten in place, so a change of column 6 is reflected on the next
            ' run.
            If Meldergruppen > 512 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RD" Then
                        If PLZView.Item(Z).Item(6) = 0 Then
                            PL.ListBox1.Items(u) = DefInstance.TString("PLRED1")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = DefInstance.TString("PLRED2")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If PLZView.Item(Z).Item(6) = 0 Then
                        PL.ListBox1.Items.Add(DefInstance.TString("PLRED1"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(DefInstance.TString("PLRED2"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("RD")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RD" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' The ADR entry is kept only while mBusbyPMMB is positive and FPA1200 is false. It is
            ' red when MRS is below mBusbyPMMB or more than 4 units were counted; the number shown
            ' is mBusbyPMMB - MRS. For example, 2500 needed against MRS 2304 shows 196 in red.
            If mBusbyPMMB > 0 And Not FPA1200 Then

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "ADR" Then
                        If MRS < mBusbyPMMB Or MpotiSlimBreak > 4 Then
                            PL.ListBox1.Items(u) = DefInstance.TString("PLADR1") & " " & mBusbyPMMB - MRS & " " & DefInstance.TString("PLADR2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = DefInstance.TString("PLADR3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If MRS < mBusbyPMMB Or MpotiSlimBreak > 4 Then
                        PL.ListBox1.Items.Add(DefInstance.TString("PLADR1") & " " & mBusbyPMMB - MRS & " " & DefInstance.TString("PLADR2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(DefInstance.TString("PLADR3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("ADR")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "ADR" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Panel accessory counts: each counter adds column 5 minus column 16 of its matching
            ' rows. MKT, MKS and MSS are not listed here and start from their zero declaration.
            FAP = 0 : FAPB = 0 : BlendeW = 0 : FAPT = 0 : BlendeT = 0 : FAPSockel = 0 : DKT = 0

            ' Only rows with Out = 'false' and one of the five Art values are counted in this
            ' loop.
            PLView.RowFilter = "Zentrale = " & zID & " AND Out = 'false' AND  (Art = 'Melder' or Art = 'MelderErw' or Art = 'Koppler' or Art = 'Signalgeber' or Art = 'Manuelle Melder')"
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                ' Rows with a null PLtype skip the PLtype tests but are still matched by MelderID
                ' below.
                If Not IsDBNull(PLView.Item(u).Item("PLtype")) Then
                    If PLView.Item(u).Item("PLtype") = "FAPW" Then FAPB = FAPB + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "FAPT" Then FAPT = FAPT + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "BlendeFAPW" Then BlendeW = BlendeW + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "BlendeFAPT" Then BlendeT = BlendeT + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "SockelFAP" Then FAPSockel = FAPSockel + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "DoseFAP" Then DKT = DKT + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "BetonFAP" Then MKT = MKT + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "MS" Then MKS = MKS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                    If PLView.Item(u).Item("PLtype") = "SockelMS" Then MSS = MSS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                End If
                ' DOM, NMSKV, Term1, Term2, SMF, SMFB and Ring are Object variables, so these sums
                ' and the later comparisons are evaluated by late binding.
                If PLView.Item(u).Item(0) = "2.799.330.865" Then DOM = DOM + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "2.799.330.859" Then NMSKV = NMSKV + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                ' Term1 rounds units up per 30 for this ID and per 10 for F.01U.032.390. For
                ' example, 31 units give Int(60/30) = 2 and 30 give Int(59/30) = 1; 25 units of
                ' the second ID give Int(34/10) = 3. The same F.01U.032.390 rows also add their
                ' full net count to SMF.
                If PLView.Item(u).Item(0) = "4.998.115.784" Then Term1 = Term1 + Int((PLView.Item(u).Item(5) - PLView.Item(u).Item(16) + 29) / 30)
                If PLView.Item(u).Item(0) = "F.01U.032.390" Then Term1 = Term1 + Int((PLView.Item(u).Item(5) - PLView.Item(u).Item(16) + 9) / 10)
                If PLView.Item(u).Item(0) = "4.998.111.422" Then Term2 = Term2 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.111.422EXP" Then Term2 = Term2 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.032.390" Then SMF = SMF + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "F.01U.032.389" Then Ring = Ring + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.064.699" Then SMFB = SMFB + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

            Next
            ' Sockets and boxes are checked against both colours together, blinds against each
            ' colour separately.
            FAP = FAPB + FAPT

            ' Four entries, each red with the shortfall when the accessory count is below its
            ' requirement and green otherwise. For example, FAPB 5, FAPT 2 and 4 sockets show 3
            ' missing sockets, and 7 or more show the green PLFAPS3 text.
            If FAP > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Sockel" Then
                        If FAPSockel < FAP Then
                            PL.ListBox1.Items(u) = TString("PLFAPS1") & " " & FAP - FAPSockel & " " & TString("PLFAPS2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLFAPS3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If FAPSockel < FAP Then
                        PL.ListBox1.Items.Add(TString("PLFAPS1") & " " & FAP - FAPSockel & " " & TString("PLFAPS2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLFAPS3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("FAP-Sockel")
                End If

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Dosen" Then
                        ' Boxes (DKT) are compared with FAP like the sockets above; 7 FAP and 7
                        ' boxes give the green PLFAPD3 text.
                        If DKT < FAP Then
                            PL.ListBox1.Items(u) = TString("PLFAPD1") & " " & FAP - DKT & " " & TString("PLFAPD2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLFAPD3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If DKT < FAP Then
                        PL.ListBox1.Items.Add(TString("PLFAPD1") & " " & FAP - DKT & " " & TString("PLFAPD2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLFAPD3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("FAP-Dosen")
                End If

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Blenden Weiss" Then
                        ' White blinds must cover only FAPB; for example, FAPB 5 and BlendeW 2
                        ' show 3 in red.
                        If BlendeW < FAPB Then
                            PL.ListBox1.Items(u) = TString("PLFAPBW1") & " " & FAPB - BlendeW & " " & TString("PLFAPBW2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLFAPBW3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If BlendeW < FAPB Then
                        PL.ListBox1.Items.Add(TString("PLFAPBW1") & " " & FAPB - BlendeW & " " & TString("PLFAPBW2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLFAPBW3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("FAP-Blenden Weiss")
                End If
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Blenden Transparent" Then
                        ' Transparent blinds must cover only FAPT.
                        If BlendeT < FAPT Then
                            PL.ListBox1.Items(u) = TString("PLFAPBT1") & " " & FAPT - BlendeT & " " & TString("PLFAPBT2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLFAPBT3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If BlendeT < FAPT Then
                        PL.ListBox1.Items.Add(TString("PLFAPBT1") & " " & FAPT - BlendeT & " " & TString("PLFAPBT2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLFAPBT3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("FAP-Blenden Transparent")
                End If

            Else
                ' With no FAP counted all four entries are removed. Each search is by key, so the
                ' removal order does not need to match the order in which they were added.
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Dosen" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Sockel" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Blenden Weiss" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAP-Blenden Transparent" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next


            End If

            ' MS sockets are checked against MS units on the same pattern; for example, MKS 6 and
            ' MSS 4 show 2 in red.
            If MKS > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Magic.Sens-Sockel" Then
                        If MSS < MKS Then
                            PL.ListBox1.Items(u) = TString("PLMSS1") & " " & MKS - MSS & " " & TString("PLMSS2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLMSS3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If MSS < MKS Then
                        PL.ListBox1.Items.Add(TString("PLMSS1") & " " & MKS - MSS & " " & TString("PLMSS2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLMSS3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("Magic.Sens-Sockel")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Magic.Sens-Sockel" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

            End If
            ' DOM requires at least as many NMSKV, and the shortfall DOM - NMSKV is shown in red.
            If DOM > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "NMSKV" Then
                        If NMSKV < DOM Then
                            PL.ListBox1.Items(u) = TString("PLNOM1") & " " & DOM - NMSKV & " " & TString("PLNOM2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLNOM3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If NMSKV < DOM Then
                        PL.ListBox1.Items.Add(TString("PLNOM1") & " " & DOM - NMSKV & " " & TString("PLNOM2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLNOM3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("NMSKV")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "NMSKV" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If
            ' SMF needs one Ring and two SMFB each. For example, SMF 3 with 4 SMFB shows 2 in the
            ' SMFB entry. Both entries are removed when SMF is 0.
            If SMF > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SMFS" Then
                        If Ring < SMF Then
                            PL.ListBox1.Items(u) = TString("PLSMF1") & " " & SMF - Ring & " " & TString("PLSMF2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLSMF3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If Ring < SMF Then
                        PL.ListBox1.Items.Add(TString("PLSMF1") & " " & SMF - Ring & " " & TString("PLSMF2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLSMF3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("SMFS")
                End If

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SMFB" Then
                        If SMFB < SMF * 2 Then
                            ' In this text the number comes first, ahead of PLSMFB1.
                            PL.ListBox1.Items(u) = SMF * 2 - SMFB & " " & TString("PLSMFB1") & " " & TString("PLSMFB2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLSMFB3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If SMFB < SMF * 2 Then
                        PL.ListBox1.Items.Add(SMF * 2 - SMFB & " " & TString("PLSMFB1") & " " & TString("PLSMFB2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLSMFB3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("SMFB")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SMFS" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SMFB" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Term1, already rounded up per pack, is compared with the plain net count in Term2.
            If Term1 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FK 100" Then
                        If Term2 < Term1 Then
                            PL.ListBox1.Items(u) = TString("PLDOW1") & " " & Term1 - Term2 & " " & TString("PLDOW2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLDOW3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If Term2 < Term1 Then
                        PL.ListBox1.Items.Add(TString("PLDOW1") & " " & Term1 - Term2 & " " & TString("PLDOW2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLDOW3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("FK 100")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FK 100" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Any BetonFAP unit adds the fixed blue FAA-500 hint; no quantity is shown.
            If MKT > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAA-500" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLFAA"))
                    PLColor.Add("BLUE")
                    PLList.Add("FAA-500")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAA-500" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' This filter selects the panel's Feuerwehr, Interface, FeuerwehrLSN and Zubehör rows.
            ' Unlike the detector filters it has no Out condition.
            PLView.RowFilter = "Zentrale = " & zID & "AND  (Art = 'Feuerwehr' or Art = 'Interface' or Art = 'FeuerwehrLSN' or Art = 'Zubehör') "
            PLView.Sort = "MelderID"
            ' These counters are reset before the loop. SPZentralen, MPLW2000, FAT_II, FBF, GM,
            ' IOP20, BZPL, FBS, KabelS, MBox, TAE2000 and IOSin rely on their zero initialisation
            ' at the top of the method, since they are filled only here.
            MPLWSUB = 0 : ENO = 0 : Box = 0 : FAT2002 = 0
            IOS = 0 : PLZ = 0 : CPU20 = 0 : MPLWLanlayer = 0 : MPLWSubLayer = 0
            AT2000 = 0 : IOP20_MMIO = 0 : ENO22 = 0 : MMIO = 0 : ENO2200 = 0
            MAR = 0 : [SUB] = 0 : MPLWPLZ = 0

            For u = 0 To PLView.Count - 1

                ' The two IDs of this pair both add to SPZentralen, one of the four candidates for
                ' the subnet maximum below.
                If PLView.Item(u).Item(0) = "3.002.030.481" Then SPZentralen = SPZentralen + PLView.Item(u).Item(5)    '2125--> 2130
                If PLView.Item(u).Item(0) = "3.002.030.491" Then SPZentralen = SPZentralen + PLView.Item(u).Item(5)    '2125--> 2130 (V14)

                ' MPLW2000 sums three IDs and FAT_II two, each at weight 1; FBF and GM each count
                ' one ID and only matter when the subnet maximum is 0.
                If PLView.Item(u).Item(0) = "2.799.360.451" Then MPLW2000 = MPLW2000 + PLView.Item(u).Item(5)    '1525 <-->2125 SD
                If PLView.Item(u).Item(0) = "2.799.360.452" Then MPLW2000 = MPLW2000 + PLView.Item(u).Item(5)    '1525 <-->2125 dos

                If PLView.Item(u).Item(0) = "2.799.360.453" Then MPLW2000 = MPLW2000 + PLView.Item(u).Item(5)    '1525 <-->2125 Klemme
                If PLView.Item(u).Item(0) = "4.998.021.618" Then FAT_II = FAT_II + PLView.Item(u).Item(5)    '1561-> 2125 V2  CPU
                If PLView.Item(u).Item(0) = "4.998.105.336" Then FAT_II = FAT_II + PLView.Item(u).Item(5)     '2125-8
                If PLView.Item(u).Item(0) = "2.799.360.455" Then FBF = FBF + PLView.Item(u).Item(5) 'Feuerwehrbedienfeld
                If PLView.Item(u).Item(0) = "2.799.360.454" Then GM = GM + PLView.Item(u).Item(5) 'Feuerwehrbedienfeld Unterkasten

                If PLView.Item(u).Item(0) = "4.998.126.952" Then PLZ = PLZ + PLView.Item(u).Item(5) 'FAT_II 1576
                If PLView.Item(u).Item(0) = "4.998.126.952" Then MPLWPLZ = MPLWPLZ + PLView.Item(u).Item(5) 'FAT_II 1576

                If PLView.Item(u).Item(0) = "F.01U.502.436" Then [SUB] = [SUB] + PLView.Item(u).Item(5)    'Automatikgabel
                If PLView.Item(u).Item(0) = "F.01U.502.436" Then MPLWPLZ = MPLWPLZ + PLView.Item(u).Item(5)    'Automatikgabel


                If PLView.Item(u).Item(0) = "0.000.000.000" Then PLZ = PLZ + PLView.Item(u).Item(5) 'BZ V1
                If PLView.Item(u).Item(0) = "0.000.000.000" Then MPLWPLZ = MPLWPLZ + PLView.Item(u).Item(5) 'BZ V1
                If PLView.Item(u).Item(0) = "0.000.000.001" Then [SUB] = [SUB] + PLView.Item(u).Item(5) 'BZ V2
                If PLView.Item(u).Item(0) = "0.000.000.001" Then MPLWPLZ = MPLWPLZ + PLView.Item(u).Item(5) 'BZ V2

                If PLView.Item(u).Item(0) = "0.000.000.002" Then PLZ = PLZ + PLView.Item(u).Item(5)    'BZNet V2
                If PLView.Item(u).Item(0) = "0.000.000.002" Then MAR = MAR + PLView.Item(u).Item(5)

                ' These two IDs feed MAR and [SUB] together, so each unit raises both the BZPL and
                ' the CPU20 requirement.
                If PLView.Item(u).Item(0) = "4.998.149.387" Then MAR = MAR + PLView.Item(u).Item(5)    '2561 Ort USB-CAN
                If PLView.Item(u).Item(0) = "4.998.149.387" Then [SUB] = [SUB] + PLView.Item(u).Item(5)    '2561 Ort

                If PLView.Item(u).Item(0) = "4.998.142.207" Then MAR = MAR + PLView.Item(u).Item(5)    '2561 Rahmen
                If PLView.Item(u).Item(0) = "4.998.142.207" Then [SUB] = [SUB] + PLView.Item(u).Item(5)    '2561 Rahmen
                If PLView.Item(u).Item(0) = "4.998.137.295" Then IOP20 = IOP20 + PLView.Item(u).Item(5)  'IOP20 V2
                ' The derived values are recomputed after every row from the running totals, so
                ' after the last row they reflect the final counts. BZPL rounds MAR up to groups
                ' of 8: MAR 1 to 8 gives 1, 9 gives 2 and 17 gives 3.
                If MAR > 0 Then BZPL = 1

                If MAR > 1 Then BZPL = (MAR - 1) \ 8 + 1
                ' CPU20 rounds [SUB] up to groups of 3: 1 to 3 give 1, 4 gives 2 and 7 gives 3.
                If [SUB] > 0 Then CPU20 = 1

                If [SUB] > 1 Then CPU20 = ([SUB] - 1) \ 3 + 1
                ' Raises CPU20 to IOP20 when IOP20 is larger, since CPU20 + (IOP20 - CPU20) equals
                ' IOP20. For example, [SUB] 4 gives 2, and IOP20 5 lifts it to 5.
                If IOP20 > 0 And CPU20 < IOP20 Then CPU20 = CPU20 + (IOP20 - CPU20)
                ' IOS is the requirement checked against IOSin further down; CPU20 3 and PLZ 2
                ' give 5.
                IOS = CPU20 + PLZ

                '********10/2013*************
                If PLView.Item(u).Item(0) = "3.002.130.734" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '2551

                ' AT2000 sums every ID on these lines, including the EXP forms, plus the three
                ' MMIO IDs further on; it drives the Erweiterung, Kabelsatz and AT2000CZM entries.
                If PLView.Item(u).Item(0) = "4.998.116.432" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '2551 10/2016

                If PLView.Item(u).Item(0) = "3.002.130.732" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '2552

                If PLView.Item(u).Item(0) = "4.998.063.531" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '2551

                If PLView.Item(u).Item(0) = "4.998.063.532" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '2551 06.2016

                If PLView.Item(u).Item(0) = "4.998.000.972" Then AT2000 = AT2000 + PLView.Item(u).Item(5)   'ENO 22 06/2011

                If PLView.Item(u).Item(0) = "F.01U.098.253" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '1512
                If PLView.Item(u).Item(0) = "F.01U.098.254" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '1512
                If PLView.Item(u).Item(0) = "F.01U.098.253EXP" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '1512
                If PLView.Item(u).Item(0) = "F.01U.098.254EXP" Then AT2000 = AT2000 + PLView.Item(u).Item(5)    '1512


                ' ENO22 counts eight of the AT2000 IDs, without the EXP forms or MMIO IDs, and is
                ' one of the four candidates for the subnet maximum.
                If PLView.Item(u).Item(0) = "3.002.130.734" Then ENO22 = ENO22 + PLView.Item(u).Item(5) '----> ENO2000
                If PLView.Item(u).Item(0) = "4.998.116.432" Then 'NT_2561 Orte neu 10.2016
                    ENO22 = ENO22 + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "3.002.130.732" Then ENO22 = ENO22 + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "4.998.063.531" Then
                    ENO22 = ENO22 + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "4.998.063.532" Then
                    ENO22 = ENO22 + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "4.998.000.972" Then ENO22 = ENO22 + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.098.253" Then
                    ENO22 = ENO22 + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "F.01U.098.254" Then
                    ENO22 = ENO22 + PLView.Item(u).Item(5)
                End If

                If PLView.Item(u).Item(0) = "3.002.130.732" Then IOP20_MMIO = IOP20_MMIO + PLView.Item(u).Item(5) '----> IOP20 12/2013
                If PLView.Item(u).Item(0) = "3.002.130.733" Then IOP20_MMIO = IOP20_MMIO + PLView.Item(u).Item(5) '----> IOP20 12/2014
                If PLView.Item(u).Item(0) = "3.002.130.734" Then IOP20_MMIO = IOP20_MMIO + PLView.Item(u).Item(5)  '----> IOP20 12/2014
                If PLView.Item(u).Item(0) = "3.002.130.733" Then AT2000 = AT2000 + PLView.Item(u).Item(5)     'MMIO-E 06/2011
                If PLView.Item(u).Item(0) = "4.998.063.528" Then AT2000 = AT2000 + PLView.Item(u).Item(5)      'MMIO-E 06/2016
                If PLView.Item(u).Item(0) = "4.998.063.529" Then AT2000 = AT2000 + PLView.Item(u).Item(5)       'MMIO-D 06/2016

                ' MMIO counts the three MMIO IDs that also feed AT2000; it is checked against
                ' ENO2200 in the MAP entry.
                If PLView.Item(u).Item(0) = "3.002.130.733" Then MMIO = MMIO + PLView.Item(u).Item(5) ' ----> alt
                If PLView.Item(u).Item(0) = "4.998.063.528" Then MMIO = MMIO + PLView.Item(u).Item(5) '----> neu
                If PLView.Item(u).Item(0) = "4.998.063.529" Then MMIO = MMIO + PLView.Item(u).Item(5) '----> neu

                If PLView.Item(u).Item(0) = "F.01U.067.078" Then ENO2200 = ENO2200 + PLView.Item(u).Item(5) ' 11/2014 IOP20


                '***********************
                If PLView.Item(u).Item(0) = "4.998.000.922" Then FAT2002 = FAT2002 + PLView.Item(u).Item(5)   'FAT2002
                If PLView.Item(u).Item(0) = "3.902.130.697" Then FBS = FBS + PLView.Item(u).Item(5)   'FBS_200
                If PLView.Item(u).Item(0) = "4.998.153.247" Then KabelS = KabelS + PLView.Item(u).Item(5)  '2700
                If PLView.Item(u).Item(0) = "F.01U.511.305" Then MBox = MBox + PLView.Item(u).Item(5) '1561+2525

                ' ENO and TAE2000 count the same IDs that added to mBusbyPMMB in the first passes.
                ' ENO is compared with MPLWSUB and TAE2000 with BZPL.
                If PLView.Item(u).Item(0) = "4.998.137.272" Then ENO = ENO + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.063.204" Then ENO = ENO + PLView.Item(u).Item(5) ' incl. UDS

                If PLView.Item(u).Item(0) = "4.998.137.270" Then Box = Box + PLView.Item(u).Item(5)  '2575
                If PLView.Item(u).Item(0) = "4.998.137.269" Then 'TAE2000
                    TAE2000 = TAE2000 + PLView.Item(u).Item(5)
                End If
                If PLView.Item(u).Item(0) = "4.998.137.266" Then IOSin = IOSin + PLView.Item(u).Item(5)  '2575
                ' These two flags are set to 1, not summed, and only switch on the fixed SD and
                ' SD1 hints.
                If PLView.Item(u).Item(0) = "4.998.021.618" Or PLView.Item(u).Item(0) = "4.998.105.336" Then MPLWLanlayer = 1
                If PLView.Item(u).Item(0) = "F.01U.033.703" Or PLView.Item(u).Item(0) = "F.01U.033.702" Then MPLWSubLayer = 1 ' ODV-CAN

            Next


            ' Array.Sort orders the four counts ascending, so index 3 holds the largest. For
            ' example, SPZentralen 2, MPLW2000 0, FAT_II 3 and ENO22 1 give MPLWSUB = 3.
            Dim ListSubNet(3) As Integer
            ListSubNet(0) = SPZentralen : ListSubNet(1) = MPLW2000 : ListSubNet(2) = FAT_II : ListSubNet(3) = ENO22
            Array.Sort(ListSubNet)
            MPLWSUB = ListSubNet(3)
            ' An FBF or GM row still demands at least one ENO when all four candidates are 0.
            If FBF > 0 And MPLWSUB = 0 Then MPLWSUB = 1
            If GM > 0 And MPLWSUB = 0 Then MPLWSUB = 1

            ' ENO check: red with MPLWSUB - ENO when fewer ENO are counted, green otherwise; for
            ' example, MPLWSUB 3 and ENO 1 show 2.
            If MPLWSUB > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "ENO" Then
                        If ENO < MPLWSUB Then
                            PL.ListBox1.Items(u) = TString("PLENO1") & " " & MPLWSUB - ENO & " " & TString("PLENO2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLENO3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If ENO < MPLWSUB Then
                        PL.ListBox1.Items.Add(TString("PLENO1") & " " & MPLWSUB - ENO & " " & TString("PLENO2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLENO3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("ENO")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "ENO" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

            End If
            ' IOS, the sum of CPU20 and PLZ, must be covered by IOSin; the shortfall IOS - IOSin
            ' is shown.
            If IOS > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "IOS" Then
                        If IOSin < IOS Then
                            PL.ListBox1.Items(u) = TString("PLIOS1") & " " & IOS - IOSin & " " & TString("PLIOS2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLIOS3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If IOSin < IOS Then
                        PL.ListBox1.Items.Add(TString("PLIOS1") & " " & IOS - IOSin & " " & TString("PLIOS2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLIOS3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("IOS")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "IOS" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' BZPL must be covered by TAE2000. For example, MAR 9 gives BZPL 2, and one TAE2000
            ' shows 1 missing.
            If BZPL > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "IOP" Then
                        If TAE2000 < BZPL Then
                            PL.ListBox1.Items(u) = TString("PLIOP1") & " " & BZPL - TAE2000 & " " & TString("PLIOP2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLIOP3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If TAE2000 < BZPL Then
                        PL.ListBox1.Items.Add(TString("PLIOP1") & " " & BZPL - TAE2000 & " " & TString("PLIOP2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLIOP3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("IOP")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "IOP" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Any AT2000 brings three entries: FBS and KabelS must each reach AT2000, and the blue
            ' AT2000CZM hint is added once.
            If AT2000 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Erweiterung" Then
                        If FBS < AT2000 Then
                            PL.ListBox1.Items(u) = TString("PLAT1") & " " & AT2000 - FBS & " " & TString("PLAT2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLAT3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then

                    If FBS < AT2000 Then
                        PL.ListBox1.Items.Add(TString("PLAT1") & " " & AT2000 - FBS & " " & TString("PLAT2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLAT3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("Erweiterung")
                End If

                ' The cable-set check uses the same AT2000 requirement as the FBS check above, so
                ' 3 AT2000 with 1 KabelS shows 2.
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Kabelsatz" Then
                        If KabelS < AT2000 Then
                            PL.ListBox1.Items(u) = TString("PLKS1") & " " & AT2000 - KabelS & " " & TString("PLKS2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLKS3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If KabelS < AT2000 Then
                        PL.ListBox1.Items.Add(TString("PLKS1") & " " & AT2000 - KabelS & " " & TString("PLKS2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLKS3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("Kabelsatz")
                End If

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "AT2000CZM" Then
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLAT2000CZM"))
                    PLColor.Add("BLUE")
                    PLList.Add("AT2000CZM")
                End If

            Else
                ' With no AT2000 all three entries are removed, each by its own key search.
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Erweiterung" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Kabelsatz" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "AT2000CZM" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

            End If

            ' Here the key is added before the colour; both are appended in the same branch, so
            ' the lists still end up aligned.
            If FAT2002 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "BAT 100" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLBAT"))
                    PLList.Add("BAT 100")
                    PLColor.Add("BLUE")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "BAT 100" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' The key SD names a list entry and is unrelated to the SD counter from the first
            ' passes.
            If MPLWLanlayer = 1 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SD" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLSD"))
                    PLList.Add("SD")
                    PLColor.Add("BLUE")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SD" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            If MPLWSubLayer = 1 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SD1" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLSD1"))
                    PLList.Add("SD1")
                    PLColor.Add("BLUE")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "SD1" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' The text is built from literals plus PLENO2. MMIO requires at least as many ENO2200;
            ' for example, MMIO 2 and ENO2200 0 show 2.
            If MMIO > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "MAP" Then
                        If ENO2200 < MMIO Then
                            PL.ListBox1.Items(u) = "ICP-MAP0017: " & MMIO - ENO2200 & " " & TString("PLENO2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = "ICP-MAP0017 OK"
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If ENO2200 < MMIO Then
                        PL.ListBox1.Items.Add("ICP-MAP0017: " & MMIO - ENO2200 & " " & TString("PLENO2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add("ICP-MAP0017 OK")
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("MAP")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "MAP" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

            End If

            ' RAS counts for this panel. IDs with weight 2 count twice column 5 but subtract
            ' column 16 once, so 3 units with 1 in column 16 add 2*3 - 1 = 5.
            IOP_EM = 0 : CPD_RS = 0 : IOP_RS4 = 0 : MPL20 = 0

            PLView.RowFilter = "Zentrale = " & zID & " AND Out = 'false' AND  (Art = 'RAS' or Art = 'MelderErw') "
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "4.998.143.390" Then IOP_EM = IOP_EM + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.391" Then IOP_EM = IOP_EM + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.390EXP" Then IOP_EM = IOP_EM + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.391EXP" Then IOP_EM = IOP_EM + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "F.01U.523.278" Then IOP_EM = IOP_EM + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.523.278EXP" Then IOP_EM = IOP_EM + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.523.280" Then IOP_EM = IOP_EM + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.523.280EXP" Then IOP_EM = IOP_EM + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "F.01U.029.255" Then IOP_RS4 = IOP_RS4 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.256" Then IOP_RS4 = IOP_RS4 + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.255EXP" Then IOP_RS4 = IOP_RS4 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.256EXP" Then IOP_RS4 = IOP_RS4 + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "F.01U.029.252" Then IOP_RS4 = IOP_RS4 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.253" Then IOP_RS4 = IOP_RS4 + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.252EXP" Then IOP_RS4 = IOP_RS4 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.253EXP" Then IOP_RS4 = IOP_RS4 + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "4.998.143.397" Then IOP_RS4 = IOP_RS4 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.398" Then IOP_RS4 = IOP_RS4 + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.397EXP" Then IOP_RS4 = IOP_RS4 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.398EXP" Then IOP_RS4 = IOP_RS4 + 2 * PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                ' CPD_RS and MPL20 each sum three IDs at weight 1; they must cover IOP_EM and
                ' IOP_RS4 respectively.
                If PLView.Item(u).Item(0) = "4.998.143.396" Then CPD_RS = CPD_RS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.395" Then CPD_RS = CPD_RS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.394" Then CPD_RS = CPD_RS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "4.998.143.402" Then MPL20 = MPL20 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.401" Then MPL20 = MPL20 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "4.998.143.400" Then MPL20 = MPL20 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
            Next
            ' CPD_RS must cover IOP_EM; the shortfall IOP_EM - CPD_RS is shown in red.
            If IOP_EM > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RAS TP" Then
                        If CPD_RS < IOP_EM Then
                            PL.ListBox1.Items(u) = TString("PLRASTP1") & " " & IOP_EM - CPD_RS & " " & TString("PLRASTP2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLRASTP3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If CPD_RS < IOP_EM Then
                        PL.ListBox1.Items.Add(TString("PLRASTP1") & " " & IOP_EM - CPD_RS & " " & TString("PLRASTP2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLRASTP3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("RAS TP")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RAS TP" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' MPL20 must cover IOP_RS4, on the same pattern as the check above.
            If IOP_RS4 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RAS TT" Then
                        If MPL20 < IOP_RS4 Then
                            PL.ListBox1.Items(u) = TString("PLRASTT1") & " " & IOP_RS4 - MPL20 & " " & TString("PLRASTT2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLRASTT3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If MPL20 < IOP_RS4 Then
                        PL.ListBox1.Items.Add(TString("PLRASTT1") & " " & IOP_RS4 - MPL20 & " " & TString("PLRASTT2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLRASTT3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("RAS TT")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RAS TT" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Same filter and sort as the previous loop. RASMS and RASMS2 start at zero from their
            ' declaration.
            PLView.RowFilter = "Zentrale = " & zID & " AND Out = 'false' AND  (Art = 'RAS' or Art = 'MelderErw') "
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "F.01U.078.495" Then RASMS = RASMS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.078.495EXP" Then RASMS = RASMS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.078.496" Then RASMS = RASMS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.078.496EXP" Then RASMS = RASMS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "F.01U.078.497" Then RASMS = RASMS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.078.497EXP" Then RASMS = RASMS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

                If PLView.Item(u).Item(0) = "F.01U.078.494" Then RASMS2 = RASMS2 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)

            Next
            ' F.01U.078.494, counted in RASMS2, must cover the combined net count of the other six
            ' IDs in RASMS.
            If RASMS > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RAS MS" Then
                        If RASMS2 < RASMS Then
                            PL.ListBox1.Items(u) = "FAS-420: " & RASMS - RASMS2 & " " & TString("PLRASMS2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = "FAS-420 OK"
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If RASMS2 < RASMS Then
                        PL.ListBox1.Items.Add("FAS-420: " & RASMS - RASMS2 & " " & TString("PLRASMS2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add("FAS-420 OK")
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("RAS MS")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "RAS MS" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next

            End If

            PLView.RowFilter = "Zentrale = " & zID & " AND Out = 'false' AND  (Art = 'Zubehör')"
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "3.002.171.510" Then UAR1 = UAR1 + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "2.702.170.855" Then UAR = UAR + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
            Next

            If UAR1 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Kleinrelais" Then
                        If UAR < UAR1 Then
                            PL.ListBox1.Items(u) = TString("PLUAR1") & " " & UAR1 - UAR & " " & TString("PLUAR2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLUAR3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If UAR < UAR1 Then
                        PL.ListBox1.Items.Add(TString("PLUAR1") & " " & UAR1 - UAR & " " & TString("PLUAR2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLUAR3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("Kleinrelais")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Kleinrelais" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' MKRNTC sums fourteen IDs over Manuelle Melder, GLT and MelderErw rows. Any nonzero
            ' total adds the fixed FMCKEY hint with the literal prefix FMC-KEY-RW.
            PLView.RowFilter = "Zentrale = " & zID & " AND Out = 'false' AND  (Art = 'Manuelle Melder' OR Art = 'GLT' OR Art = 'MelderErw')"
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "F.01U.012.724" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.771" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.778" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.770" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.777" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.779" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.783" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.784" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.707" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.781" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.787" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.708" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.782" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.012.788" Then MKRNTC = MKRNTC + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.028.227" Then MKRTerm = MKRTerm + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
            Next
            If MKRNTC > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FMCKEY" Then
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add("FMC-KEY-RW " & TString("PLHMP2"))
                    PLColor.Add("BLUE")
                    PLList.Add("FMCKEY")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FMCKEY" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If


            ' The green Redundanz entry needs fewer than 512 Meldergruppen, a nonzero column 6 and
            ' fewer than two EA units. At exactly 512 neither this entry nor the RD entry above is
            ' shown.
            If Meldergruppen < 512 And Not PLZView.Item(Z).Item(6) = 0 And MPLFBZ < 2 Then

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Redundanz" Then
                        PL.ListBox1.Items(u) = TString("PLRED")
                        PLColor(u) = "GREEN"
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLRED"))
                    PLList.Add("Redundanz")
                    PLColor.Add("GREEN")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "Redundanz" Then

                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' The GLT hint depends only on whether any visible, not-Out GLT row exists for the
            ' panel; no quantity is read.
            PLView.RowFilter = "Zentrale = " & zID & " AND Hide = 'false' AND Out = 'false' AND  (Art = 'GLT')"

            If PLView.Count > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "GLT" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLGLT"))
                    PLColor.Add("BLUE")
                    PLList.Add("GLT")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "GLT" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If
            GATon1500A = False
            ' GATon1500A starts false for each run and becomes true once any visible GAT row of
            ' the panel sits on a loop of type LSN 1500 A.
            PLView.RowFilter = "Zentrale = " & zID & " AND Hide = 'false' AND Out = 'false' AND  (PLType = 'GAT')"
            For u = 0 To PLView.Count - 1
                ' The loop view is limited to this panel and sorted by LoopNR so that Find can
                ' look up the loop number stored in the GAT row. LoopPos is -1 when no loop has
                ' that number, and such rows are skipped.
                PLLoopView.RowFilter = "Zentrale = " & zID
                PLLoopView.Sort = "LoopNR"
                LoopPos = PLLoopView.Find(PLView.Item(u).Item("Loop"))
                ' Chr(160), a non-breaking space, is replaced by a normal space so loop types
                ' stored with it still match 'LSN 1500 A'.
                If LoopPos <> -1 Then If Replace(PLLoopView.Item(LoopPos).Item("LoopType"), Chr(160), " ") = "LSN 1500 A" Then GATon1500A = True
            Next
            If GATon1500A = True Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "GAT" Then
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLGAT"))
                    PLColor.Add("BLUE")
                    PLList.Add("GAT")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "GAT" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            PLView.RowFilter = "Zentrale = " & zID & " AND Hide = 'false' AND Out = 'false' AND  (Art = 'Melder' or Art = 'MelderErw') "
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                ' AddInserts and DBB count visible, not-Out rows only; AddInserts needs at least
                ' as many DBB.
                If PLView.Item(u).Item(0) = "F.01U.028.895" Then AddInserts = AddInserts + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
                If PLView.Item(u).Item(0) = "F.01U.029.411" Then DBB = DBB + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
            Next
            If AddInserts > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "DUCT" Then
                        If DBB < AddInserts Then
                            PL.ListBox1.Items(u) = TString("PLDUCT1") & " " & AddInserts - DBB & " " & TString("PLDUCT2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLDUCT3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If DBB < AddInserts Then
                        PL.ListBox1.Items.Add(TString("PLDUCT1") & " " & AddInserts - DBB & " " & TString("PLDUCT2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLDUCT3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("DUCT")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "DUCT" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If
            PLView.RowFilter = "Zentrale = " & zID & " AND Hide = 'false' AND Out = 'false'"
            PLView.Sort = "MelderID"
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "0.000.000.002" Then Rauchmelder = Rauchmelder + PLView.Item(u).Item(5)
                If PLView.Item(u).Item(0) = "F.01U.028.289" Then Dach = Dach + PLView.Item(u).Item(5)
            Next
            ' Dach must cover Rauchmelder; for example, 5 Rauchmelder and 3 Dach show 2 in red.
            If Rauchmelder > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "ZPA" Then
                        If Dach < Rauchmelder Then
                            PL.ListBox1.Items(u) = TString("PLZPA1") & " " & Rauchmelder - Dach & " " & TString("PLZPA2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLZPA3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If Dach < Rauchmelder Then
                        PL.ListBox1.Items.Add(TString("PLZPA1") & " " & Rauchmelder - Dach & " " & TString("PLZPA2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLZPA3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("ZPA")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "ZPA" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' UGM is set by any FPE-5000-UGM loop in the whole loop view, since this filter has no
            ' Zentrale condition, whose AuxExtraCZM has bit 2 (value 4) set. For example, 6
            ' (binary 110) sets it and 3 (binary 011) does not.
            UGM = False
            PLLoopView.RowFilter = "LoopType = 'FPE-5000-UGM'"
            For u = 0 To PLLoopView.Count - 1
                If (PLLoopView.Item(u).Item("AuxExtraCZM") And 4) = 4 Then UGM = True
            Next

            ' UGM is also set by any of these five MelderIDs on this panel.
            PLView.RowFilter = "Zentrale = " & zID & " AND (MelderID = 'F.01U.028.755' OR MelderID = 'F.01U.062.318' OR MelderID = 'F.01U.064.129' OR MelderID = 'F.01U.064.128' OR MelderID = 'F.01U.064.127')"

            If PLView.Count > 0 Then
                UGM = True
            End If
            ' UGM2 is shown for any UGM, while UGM3 and UGM4 split on MontageNet, so exactly one
            ' of those two is listed whenever UGM is true and neither when it is false.
            If UGM Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "UGM2" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLUGM2"))
                    PLColor.Add("BLUE")
                    PLList.Add("UGM2")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "UGM2" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            If UGM = True And MontageNet.Checked = False Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "UGM3" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLUGM3"))
                    PLColor.Add("BLUE")
                    PLList.Add("UGM3")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "UGM3" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            If UGM = True And MontageNet.Checked = True Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "UGM4" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLUGM4"))
                    PLColor.Add("BLUE")
                    PLList.Add("UGM4")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "UGM4" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' This filter has no Zentrale condition, so the five MelderIDs on any panel now also
            ' set UGM, but only for the FMS2000 check below; UGM2 to UGM4 were already decided
            ' above.
            PLView.RowFilter = "MelderID = 'F.01U.028.755' OR MelderID = 'F.01U.062.318' OR MelderID = 'F.01U.064.129' OR MelderID = 'F.01U.064.128' OR MelderID = 'F.01U.064.127'"
            If PLView.Count > 0 Then
                UGM = True
            End If

            ' The FMS2000 hint needs UGM plus either a network total above 2000 or more than four
            ' panels. The message box appears only when the entry is first added, so repeated runs
            ' while it stays listed do not show it again.
            If (mBusbyPMMB_Afr > 2000 Or GetZCount() > 4) And UGM = True Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FMS2000" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLFMS1"))
                    PLColor.Add("BLUE")
                    PLList.Add("FMS2000")
                    MsgBox(TString("PLFMS1"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Fire System Designer")
                    PL.Show()

                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FMS2000" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Loop counts for this panel, taken only from rows whose Loesch is not null. A loop
            ' with Loesch above 1 and at least one device counts as needing a backup, and an empty
            ' loop counts as one available. For example, three such LSN 0300 A loops and one empty
            ' one show 2 in red.
            Loesch300 = 0 : Leer300 = 0 : Loesch1500 = 0 : Leer1500 = 0
            PLLoopView.RowFilter = "Zentrale = " & zID
            For u = 0 To PLLoopView.Count - 1
                If Not IsDBNull(PLLoopView.Item(u).Item("Loesch")) Then
                    ' Chr(160) is replaced so loop types stored with a non-breaking space compare
                    ' equal.
                    If Replace(PLLoopView.Item(u).Item("LoopType"), Chr(160), " ") = "LSN 0300 A" And PLLoopView.Item(u).Item("Loesch") > 1 And PLLoopView.Item(u).Item("Devices") > 0 Then
                        Loesch300 = Loesch300 + 1
                    End If
                    If Replace(PLLoopView.Item(u).Item("LoopType"), Chr(160), " ") = "LSN 0300 A" And PLLoopView.Item(u).Item("Devices") = 0 Then
                        Leer300 = Leer300 + 1
                    End If
                    If Replace(PLLoopView.Item(u).Item("LoopType"), Chr(160), " ") = "LSN 1500 A" And PLLoopView.Item(u).Item("Loesch") > 1 And PLLoopView.Item(u).Item("Devices") > 0 Then Loesch1500 = Loesch1500 + 1

                    If Replace(PLLoopView.Item(u).Item("LoopType"), Chr(160), " ") = "LSN 1500 A" And PLLoopView.Item(u).Item("Devices") = 0 Then Leer1500 = Leer1500 + 1
                End If
            Next

            If Loesch300 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "LSN300BACK" Then
                        If Leer300 < Loesch300 Then
                            PL.ListBox1.Items(u) = TString("F1Loesch1") & ": " & Loesch300 - Leer300 & " " & TString("PLLSN300BACKUP2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLLSN300BACKUP3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If Leer300 < Loesch300 Then
                        PL.ListBox1.Items.Add(TString("F1Loesch1") & ": " & Loesch300 - Leer300 & " " & TString("PLLSN300BACKUP2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLLSN300BACKUP3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("LSN300BACK")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "LSN300BACK" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Same check for LSN 1500 A loops under the key LSN1500BACK.
            If Loesch1500 > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "LSN1500BACK" Then
                        If Leer1500 < Loesch1500 Then
                            PL.ListBox1.Items(u) = TString("F1Loesch1") & ": " & Loesch1500 - Leer1500 & " " & TString("PLLSN1500BACKUP2")
                            PLColor(u) = "RED"
                        Else
                            PL.ListBox1.Items(u) = TString("PLLSN1500BACKUP3")
                            PLColor(u) = "GREEN"
                        End If
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    If Leer1500 < Loesch1500 Then
                        PL.ListBox1.Items.Add(TString("F1Loesch1") & ": " & Loesch1500 - Leer1500 & " " & TString("PLLSN1500BACKUP2"))
                        PLColor.Add("RED")
                    Else
                        PL.ListBox1.Items.Add(TString("PLLSN1500BACKUP3"))
                        PLColor.Add("GREEN")
                    End If
                    PLList.Add("LSN1500BACK")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "LSN1500BACK" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If


            ' The search stops at either key, so the pair is appended only when neither is listed,
            ' and it is appended as two adjacent entries.
            If MPLWPLZ > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAT2002" Then Exit For
                    If PLList.Item(u) = "FAT2002_1" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLFAT2002"))
                    PLColor.Add("BLUE")
                    PLList.Add("FAT2002")
                    PL.ListBox1.Items.Add(TString("PLFAT2002_1"))
                    PLColor.Add("BLUE")
                    PLList.Add("FAT2002_1")
                End If
            Else
                ' The pair is added adjacently, so after FAT2002 is removed at u the following
                ' FAT2002_1 moves into index u, and the second test removes it in the same
                ' iteration before Exit For.
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FAT2002" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                    End If
                    If PLList.Item(u) = "FAT2002_1" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' UhrSchnittstellen is the number of matching rows, not the sum of their quantities;
            ' MUPS is the net quantity of F.01U.081.384. Both present gives a red MPCA entry, and
            ' the form is shown only when that entry is first added.
            UhrSchnittstellen = 0 : MUPS = 0
            PLView.RowFilter = "Zentrale = " & zID & " AND (MelderID = '4.998.153.216' OR MelderID = '4.998.153.217' OR MelderID = '4.998.153.218' OR MelderID = '4.998.153.222' OR MelderID = '4.998.153.223' OR MelderID = 'F.01U.500.375' OR MelderID = 'F.01U.500.376' OR MelderID = '4.998.137.257' OR MelderID = '4.998.153.215')"
            UhrSchnittstellen = PLView.Count
            PLView.RowFilter = "Zentrale = " & zID & " AND (MelderID = 'F.01U.081.384')"
            For u = 0 To PLView.Count - 1
                If PLView.Item(u).Item(0) = "F.01U.081.384" Then MUPS = MUPS + PLView.Item(u).Item(5) - PLView.Item(u).Item(16)
            Next
            If UhrSchnittstellen > 0 And MUPS > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "MPCA" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.Show()
                    PL.ListBox1.Items.Add(TString("PLMPCA"))
                    PLColor.Add("RED")
                    PLList.Add("MPCA")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "MPCA" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            LWL = 0
            PLView.RowFilter = "MelderID = '0.000.000.003'"
            For u = 0 To PLView.Count - 1
                LWL = LWL + PLView.Item(u).Item(5)
            Next

            If LWL Mod 2 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "LWL" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLLWL"))
                    PLColor.Add("BLUE")
                    PLList.Add("LWL")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "LWL" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' VAS is true if any row in PLZView, under whatever filter it carries, has ZentraleVAS
            ' set; null values are skipped.
            PLZView.Sort = "ZentraleID"
            Dim VAS As Boolean = False
            For u = 0 To PLZView.Count - 1
                If Not IsDBNull(PLZView.Item(u).Item("ZentraleVAS")) Then
                    If PLZView.Item(u).Item("ZentraleVAS") = True Then
                        VAS = True
                    End If
                End If
            Next
            If VAS Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "VAS" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLVAS"))
                    PLColor.Add("BLUE")
                    PLList.Add("VAS")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "VAS" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' UGMZ names the panel for the HEAD group and is searched only when the network total
            ' exceeds 512 and MontageNet is checked. First the last FPE-5000-UGM loop whose
            ' AuxExtraCZM lacks bit 2 supplies its Zentrale. Then, if rows with PLtype 'ENO 0000
            ' B' or 'ICP-MAP0017' exist anywhere, the first row that brings MAP_VIT above 0
            ' replaces it and ends the search.
            UGMZ = 0
            If mBusbyPMMB_Afr > 512 And MontageNet.CheckState = CheckState.Checked Then
                PLLoopView.RowFilter = "LoopType = 'FPE-5000-UGM'"
                If PLLoopView.Count > 0 Then
                    For u = 0 To PLLoopView.Count - 1
                        If (PLLoopView.Item(u).Item("AuxExtraCZM") And 4) <> 4 Then
                            UGMZ = PLLoopView.Item(u).Item("Zentrale")
                        End If
                    Next
                End If
                MAP_VIT = 0
                PLView.RowFilter = "PLtype = 'ENO 0000 B' OR PLtype = 'ICP-MAP0017'"
                If PLView.Count > 0 Then
                    For u = 0 To PLView.Count - 1
                        If PLView.Item(u).Item(0) = "3.002.130.734" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "4.998.116.432" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "3.002.130.732" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "4.998.063.531" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "4.998.063.532" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "4.998.000.972" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "F.01U.098.253" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "F.01U.098.254" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "F.01U.098.253EXP" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "F.01U.098.254EXP" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "3.002.130.733" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "4.998.063.528" Then MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        If PLView.Item(u).Item(0) = "4.998.063.529" Then
                            MAP_VIT = MAP_VIT + PLView.Item(u).Item(5)
                        End If
                        If MAP_VIT > 0 Then
                            UGMZ = PLView.Item(u).Item("Zentrale")
                            Exit For
                        End If
                    Next
                End If

            End If

            If UGMZ > 0 Then 'MapVIT Redundanz konnte man schon auslesen
                PLZView.Sort = "ZentraleID"
                ' Z is reused for the row position of UGMZ, and the text shows Z + 1, so the first
                ' row in sort order appears as 1. When UGMZ is not found Z is -1 and the text
                ' shows 0.
                Z = PLZView.Find(UGMZ)

                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "HEAD" Then Continue For
                    If PLList.Item(u) = "HEADMODULE" Then
                        PL.ListBox1.Items(u) = TString("PLHEADMODULE") & ": " & TString("SPZentrale") & " " & Z + 1
                        Exit For
                    End If
                    If PLList.Item(u) = "HEADMODULE1" Then
                        Exit For
                    End If
                    If PLList.Item(u) = "HEADMODULE2" Then
                        Exit For
                    End If
                Next
                ' HEAD, HEADMODULE, HEADMODULE1 and HEADMODULE2 are added together as one group.
                ' The search above passes HEAD and stops at the first module key it meets, so a
                ' listed group is not added again and its HEADMODULE text is brought up to date.
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLHEAD"))
                    PLColor.Add("BLUE")
                    PLList.Add("HEAD")
                    PL.ListBox1.Items.Add(TString("PLHEADMODULE") & ": " & TString("SPZentrale") & " " & Z + 1)
                    PLColor.Add("BLUE")
                    PLList.Add("HEADMODULE")
                    PL.ListBox1.Items.Add(TString("PLHEADMODULE1"))
                    PLColor.Add("BLUE")
                    PLList.Add("HEADMODULE1")
                    PL.ListBox1.Items.Add(TString("PLHEADMODULE2"))
                    PLColor.Add("BLUE")
                    PLList.Add("HEADMODULE2")
                End If
            Else
                ' Removal relies on the four keys being adjacent: after each RemoveAt the next key
                ' slides into index u and the following If in the same iteration removes it,
                ' ending with Exit For on HEADMODULE2.
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "HEAD" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                    End If
                    If PLList.Item(u) = "HEADMODULE" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                    End If
                    If PLList.Item(u) = "HEADMODULE1" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                    End If
                    If PLList.Item(u) = "HEADMODULE2" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' GAE counts the set bits among the low four bits of AuxExtraCZM over all CZM 0004 A
            ' loops in the loop view. For example, 13 (binary 1101) adds 1 + 0 + 1 + 1 = 3. The
            ' shift operator binds tighter than And, so each term isolates a single bit.
            GAE = 0
            PLLoopView.RowFilter = "LoopType = 'CZM 0004 A'"
            If PLLoopView.Count > 0 Then
                For u = 0 To PLLoopView.Count - 1
                    ii = PLLoopView.Item(u).Item("AuxExtraCZM")
                    jj = (ii And 1) + (ii >> 1 And 1) + (ii >> 2 And 1) + (ii >> 3 And 1)
                    If jj > 0 Then GAE = GAE + jj
                Next
            End If

            ' Shown when EN54 checking is on and either GAE, taken from network loops, or SD, the
            ' pass 1 count for this panel, is positive. The text with both numbers is rewritten on
            ' every run, while its colour stays blue.
            If (GAE > 0 Or SD > 0) And CheckEN54.Checked = True Then


                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "EN54GLT" Then
                        PL.ListBox1.Items(u) = "FLM-320-EOL2W " & TString("PLKS2") & ": " & TString("PLGLT3") & ": " & GAE.ToString & " / FLM 420/4-CON: " & SD.ToString
                        Exit For
                    End If
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add("FLM-320-EOL2W " & TString("PLKS2") & ": " & TString("PLGLT3") & ": " & GAE.ToString & " / FLM 420/4-CON: " & SD.ToString)
                    PLColor.Add("BLUE")
                    PLList.Add("EN54GLT")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "EN54GLT" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If

            ' Any GS unit on this panel adds the fixed blue FMC420RW hint; no quantity is shown.
            If GS > 0 Then
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FMC420RW" Then Exit For
                Next
                If u = PLList.Count Then
                    PL.ListBox1.Items.Add(TString("PLFMC420RW"))
                    PLColor.Add("BLUE")
                    PLList.Add("FMC420RW")
                End If
            Else
                For u = 0 To PLList.Count - 1
                    If PLList.Item(u) = "FMC420RW" Then
                        PL.ListBox1.Items.RemoveAt(u)
                        PLList.RemoveAt(u)
                        PLColor.RemoveAt(u)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

End Class
