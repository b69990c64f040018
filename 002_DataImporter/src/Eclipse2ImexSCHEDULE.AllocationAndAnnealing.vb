' Sizes the module-wide well, completion and group arrays, attaches orphan groups to FIELD, and
' maps fine-grid cell indices inside a local refinement back to parent-grid cells.
' AllocateWellArrays must run before those arrays are filled; a later call with qReAlloc keeps the
' overlapping contents and trims the well and group counters to the new sizes. The second half is
' a simulated-annealing tour optimizer. anneal draws random stretches with ran3 and irbit1, prices
' them with revcst or trncst, lets metrop accept or reject them, and applies accepted moves to
' iorder through revers or trnspt. Each routine logs runtime errors through DataImporterDebug and
' exits instead of raising them.
Partial Module Eclipse2ImexSCHEDULE

    'Dimension Well And Well Connection Data Arrays
    Public Sub AllocateWellArrays(ByRef MAXWEL As Integer, ByRef MAXCMP As Integer, ByRef NGROUP As Integer, ByRef qReAlloc As Boolean, ByRef qOK As Boolean)

        ' Dimensions the module-level well, completion and group arrays for MAXWEL wells, MAXCMP
        ' completions per well and NGROUP groups. With qReAlloc, existing contents are kept where
        ' the old and new shapes overlap; otherwise everything starts empty and the name counters
        ' reset to zero. qOK turns True only when every step finishes.
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim IINDEX As Integer
        Dim JINDEX As Integer
        Dim IOLD As Integer
        Dim JOLD As Integer
        Dim IPERF As Integer
        Dim JPERF As Integer
        Dim q_reAlloc_Perf As Boolean
        Dim qMsg As Boolean
        ' Holds the overlap of the old perforation array while that array is rebuilt; it starts as
        ' a single cell so it is never Nothing.
        Dim vTempPerf(,,) As Object

        ReDim vTempPerf(0, 0, 0)

        qOK = False
        On Error GoTo ErrorHandler

        ' A zero count would give an upper bound of -1, so zeros are raised to one; because the
        ' arguments are ByRef, the caller sees the raised values too.
        If MAXWEL = 0 Then
            MAXWEL = 1
        End If
        If MAXCMP = 0 Then
            MAXCMP = 1
        End If

        If NGROUP = 0 Then
            NGROUP = 1
        End If

        q_reAlloc_Perf = False
        ' Old sizes are read as the current upper bounds plus one. The perforation data is copied
        ' out only when its well or completion extent changes, clipped to the smaller of old and
        ' new sizes; e.g. 10 wells by 5 completions resized to 8 by 6 copies 8 wells by 5
        ' completions of the 22 fields.
        If qReAlloc = True Then
            IOLD = UBound(vWellPerfData_AG, 3) + 1
            JOLD = UBound(vWellPerfData_AG, 2) + 1
            JPERF = UBound(vGroupData_AG, 2) + 1
            ' ReDim Preserve can only change the last dimension, and MAXCMP is the middle
            ' dimension of vWellPerfData_AG, so a change here forces a full rebuild through this
            ' temporary copy.
            If JOLD <> MAXCMP Or IOLD <> MAXWEL Then
                q_reAlloc_Perf = True
                If (JOLD > MAXCMP) Then JOLD = MAXCMP
                If (IOLD > MAXWEL) Then IOLD = MAXWEL
                ReDim vTempPerf(22 - 1, JOLD - 1, IOLD - 1)
                For K = 1 To IOLD
                    For J = 1 To JOLD
                        For I = 1 To 22
                            vTempPerf(I - 1, J - 1, K - 1) = vWellPerfData_AG(I - 1, J - 1, K - 1)
                        Next I
                    Next J
                Next K
            End If
        Else
            ' A fresh allocation always rebuilds the perforation array; IOLD and JOLD stay zero,
            ' so nothing is copied back.
            q_reAlloc_Perf = True
        End If

        ' Well-indexed arrays are resized only when the well count differs from IOLD, and the
        ' well-name counter is then trimmed so it never points past the last row.
        If qReAlloc = True Then
            If MAXWEL <> IOLD Then
                ' Every array here keeps the well index as its last dimension, which is why ReDim
                ' Preserve can resize it in place.
                ReDim Preserve vWellData_AG(27 - 1, MAXWEL - 1)
                ReDim Preserve zOperateWell_AG(MAXWEL - 1)
                ReDim Preserve zOperateType_AG(3 - 1, MAXWEL - 1)
                ReDim Preserve zOperateTemp_AG(3 - 1, MAXWEL - 1)
                ReDim Preserve qOperateWell_AG(MAXWEL - 1)
                ReDim Preserve zOperate_AG(5 - 1, 12 - 1, MAXWEL - 1)
                ReDim Preserve zMonitor_AG(3 - 1, 5 - 1, MAXWEL - 1)
                ReDim Preserve qWellPerfSupportWarning_AG(MAXWEL - 1)
                ReDim Preserve zSeparatorWell_AG(2 - 1, MAXWEL - 1)
            End If
            'repoint list
            If (MAXWEL < nWellNames_G) Then nWellNames_G = MAXWEL
        Else
            ' A fresh allocation discards all well data and resets the well-name counter, so wells
            ' have to be registered again after this call.
            ReDim vWellData_AG(27 - 1, MAXWEL - 1)
            nWellNames_G = 0
            ReDim zOperateWell_AG(MAXWEL - 1)
            ReDim zOperateType_AG(3 - 1, MAXWEL - 1)
            ReDim zOperateTemp_AG(3 - 1, MAXWEL - 1)
            ReDim qOperateWell_AG(MAXWEL - 1)
            ReDim zOperate_AG(5 - 1, 12 - 1, MAXWEL - 1)
            ReDim zMonitor_AG(3 - 1, 5 - 1, MAXWEL - 1)
            ReDim qWellPerfSupportWarning_AG(MAXWEL - 1)
            ReDim zSeparatorWell_AG(2 - 1, MAXWEL - 1)
        End If

        If qReAlloc = True Then
            ' Group storage takes three columns per group plus one, e.g. NGROUP = 4 gives 13
            ' columns of 20 fields; nGroups_G is trimmed when the table shrinks below it.
            If JPERF <> (3 * NGROUP + 1) Then
                JPERF = 3 * NGROUP + 1
                ReDim Preserve vGroupData_AG(20 - 1, JPERF - 1)
                'repoint list
                If (nGroups_G > JPERF) Then nGroups_G = JPERF
            End If
        Else
            ' A fresh allocation also clears the group table and resets nGroups_G to zero.
            JPERF = 3 * NGROUP + 1
            ReDim vGroupData_AG(20 - 1, JPERF - 1)
            nGroups_G = 0
        End If

        ' The rebuilt perforation array is set to Nothing cell by cell, then the clipped copy from
        ' vTempPerf is laid back at the same indices, so added wells or completions stay empty.
        If q_reAlloc_Perf Then
            ReDim vWellPerfData_AG(22 - 1, MAXCMP - 1, MAXWEL - 1)
            ' Initialize Perforation Marker...
            For IINDEX = 1 To MAXWEL
                For JINDEX = 1 To MAXCMP
                    For IPERF = 1 To 22
                        vWellPerfData_AG(IPERF - 1, JINDEX - 1, IINDEX - 1) = Nothing
                    Next IPERF
                Next JINDEX
            Next IINDEX
            If qReAlloc = True Then
                For IINDEX = 1 To IOLD
                    For JINDEX = 1 To JOLD
                        For IPERF = 1 To 22
                            vWellPerfData_AG(IPERF - 1, JINDEX - 1, IINDEX - 1) = vTempPerf(IPERF - 1, JINDEX - 1, IINDEX - 1)
                        Next
                    Next JINDEX
                Next IINDEX
            End If
        End If

        qOK = True
Exit_function:
        Exit Sub
' On any runtime error the message is logged and the sub exits with qOK still False, so callers
' must check qOK.
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in Eclipse2ImexSCHEDULE - AllocateWellArrays", qMsg)
        Resume Exit_function
    End Sub

    ''' <summary>
    ''' For each of the first nGroupNames_G names with no parent, builds a GROUP ... ATTACHTO
    ''' 'FIELD' keyword line, passes it to the translator, and records FIELD as the parent through
    ''' UpdateGroupList.
    ''' </summary>
    Public Sub checkGroups(ByRef qOK As Boolean)

        Dim I As Integer
        Dim cond1 As Boolean

        Dim igp As Integer
        Dim iw As Integer

        Dim zGrp As String
        Dim zPGrp As String
        Dim zWell As String

        Dim zBuffer As String
        Dim zTemp As String

        qOK = False
        On Error GoTo ErrorHandler       ' go to the Error handler

        zPGrp = ""
        zGrp = ""
        zWell = ""
        For I = 1 To nGroupNames_G
            'TEST for derived groups - add missing parent group
            zGrp = zGroupNames_AG(I - 1)
            zPGrp = getParentGroup(zGrp)
            ' Empty names and FIELD itself are skipped; only names whose parent lookup comes back
            ' empty are attached.
            If String.IsNullOrEmpty(zPGrp) Then
                If String.IsNullOrEmpty(zGrp) = False Then
                    If (zGrp = "FIELD") Then
                        'do nothing - already added
                    Else
                        'add to field
                        zWell = setWellName(zGrp)
                        zBuffer = "*GROUP " & zWell & " *ATTACHTO " & "'FIELD'"

                        'Call translator routine to format the well name
                        TransLateToken(0, 0, 0, zBuffer, "", 0, "", 7, igp, iw, cond1)

                        zTemp = "FIELD"
                        UpdateGroupList(zGrp, zTemp)
                    End If
                End If
            End If

        Next I

        qOK = True
Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - checkGroups", cond1)
        Resume Exit_function
    End Sub

    ''' <summary>
    ''' Returns True when label number Index (1 to 5) occurs in zPerf and no higher-numbered label
    ''' does, so a longer label that contains a shorter one wins. Example: for "*GEOA *TURB", Index
    ''' 1 finds "*GEOA", but the downward scan meets label 3 first and returns False, while Index 3
    ''' returns True. An Index outside 1 to 5 raises an index error, which is logged, and the result
    ''' stays False.
    ''' </summary>
    Public Function PerfMatch(ByRef zPerf As String, ByRef Index As Integer) As Boolean

        PerfMatch = False

        On Error GoTo ErrorHandler

        Dim I As Integer
        Dim OK As Boolean


        ' The Static table is refilled on every call, so its contents never depend on earlier
        ' calls.
        Static zLabels(4) As String
        zLabels(0) = "*GEOA"
        zLabels(1) = "*KH"
        zLabels(2) = "*GEOA *TURB"
        zLabels(3) = "*KH *TURB"
        zLabels(4) = "*WI"

        ' InStr returns 0 when the text is absent, so > 0 means the label occurs anywhere,
        ' including inside a longer label.
        If InStr(1, zPerf, zLabels(Index - 1)) > 0 Then
            For I = 5 To Index Step -1
                If InStr(1, zPerf, zLabels(I - 1)) > 0 Then
                    If I = Index Then
                        PerfMatch = True
                    Else
                        Exit For
                    End If
                End If
            Next I
        End If

Exit_function:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - PerfMatch", OK)
        Resume Exit_function
    End Function

    'LGR subs
    Public Sub TransLateEclipseLGRLocation(ByVal zLGRName As String, ByVal iEclLoc() As Integer, ByRef iParentLoc() As Integer, ByRef iLGRLoc() As Integer)
        ' Converts a fine-cell index triple (iEclLoc) into the parent cell (iParentLoc) and the
        ' position inside that parent cell (iLGRLoc), one axis at a time. It uses the definition
        ' stored under zLGRName, reading iCarfin(0..5) as the parent I, J and K ranges and
        ' iCarfin(6..8) as the fine cell counts per axis.
        Dim LGRDef As LGRDefStruct
        Dim i As Integer
        Dim iCarfin() As Integer
        Dim iNxFin() As Integer
        Dim iNyFin() As Integer
        Dim iNzFin() As Integer
        Dim nXSize As Integer
        Dim iLoctemp() As Integer
        Dim nYSize As Integer
        Dim iLoctemp1() As Integer
        Dim nZSize As Integer
        Dim iLoctemp2() As Integer
        Dim OK As Boolean

        'code to handle different LGR sizes
        Dim iNewLoc(2) As Integer

        On Error GoTo ErrorHandler

        'Translate To parent Grid
        LGRDef = xLGRDef_G.Item(zLGRName)

        iCarfin = LGRDef.iCarfin
        iNxFin = LGRDef.iNxFin
        iNyFin = LGRDef.iNyFin
        iNzFin = LGRDef.iNzFin

        'X locations
        If (iNxFin(0) = -1) Then
            'LGR grid is a single constant value
            nXSize = CInt(iCarfin(6) / (iCarfin(1) - iCarfin(0) + 1))
            iNewLoc(0) = Math.Floor((iEclLoc(0) - 1) / nXSize) + 1
            iParentLoc(0) = iCarfin(0) + (iNewLoc(0) - 1)
            iLGRLoc(0) = iEclLoc(0) - (nXSize * (iNewLoc(0) - 1))
        Else
            ' Otherwise iNxFin lists the fine cells in each parent column, and iLoctemp becomes
            ' their running total with a leading zero, one entry longer than iNxFin.
            ReDim iLoctemp(iNxFin.Length)
            iLoctemp(0) = 0
            For i = 1 To iLoctemp.Length - 1
                iLoctemp(i) = iLoctemp(i - 1) + iNxFin(i - 1)
            Next i

            'get new parent and LGR location
            For i = 0 To iLoctemp.Length - 2
                If (iLoctemp(i) < iEclLoc(0)) And (iLoctemp(i + 1) >= (iEclLoc(0))) Then
                    iNewLoc(0) = i
                    iParentLoc(0) = iCarfin(0) + iNewLoc(0)
                    iLGRLoc(0) = iEclLoc(0) - iLoctemp(i)
                End If
            Next i

        End If

        'Y locations
        If (iNyFin(0) = -1) Then
            'LGR grid is a single constant value
            nYSize = CInt(iCarfin(7) / (iCarfin(3) - iCarfin(2) + 1))
            iNewLoc(1) = Math.Floor((iEclLoc(1) - 1) / nYSize) + 1
            iParentLoc(1) = iCarfin(2) + (iNewLoc(1) - 1)
            iLGRLoc(1) = iEclLoc(1) - (nYSize * (iNewLoc(1) - 1))
        Else
            ReDim iLoctemp1(iNyFin.Length)
            iLoctemp1(0) = 0
            For i = 1 To iLoctemp1.Length - 1
                iLoctemp1(i) = iLoctemp1(i - 1) + iNyFin(i - 1)
            Next i

            'get new parent and LGR location
            For i = 0 To iLoctemp1.Length - 2
                If (iLoctemp1(i) < iEclLoc(1)) And (iLoctemp1(i + 1) >= (iEclLoc(1))) Then
                    iNewLoc(1) = i
                    iParentLoc(1) = iCarfin(2) + iNewLoc(1)
                    iLGRLoc(1) = iEclLoc(1) - iLoctemp1(i)
                End If
            Next i

        End If

        'Z locations
        If (iNzFin(0) = -1) Then
            'LGR grid is a single constant value
            nZSize = CInt(iCarfin(8) / (iCarfin(5) - iCarfin(4) + 1))
            ' Same mapping again for K, using the range in iCarfin(4..5) and the fine K count in
            ' iCarfin(8).
            iNewLoc(2) = Math.Floor((iEclLoc(2) - 1) / nZSize) + 1
            iParentLoc(2) = iCarfin(4) + (iNewLoc(2) - 1)
            iLGRLoc(2) = iEclLoc(2) - (nZSize * (iNewLoc(2) - 1))
        Else
            ReDim iLoctemp2(iNzFin.Length)
            iLoctemp2(0) = 0
            For i = 1 To iLoctemp2.Length - 1
                iLoctemp2(i) = iLoctemp2(i - 1) + iNzFin(i - 1)
            Next i

            'get new parent and LGR location
            For i = 0 To iLoctemp2.Length - 2
                ' Same running-total search for K, offset from the parent K start iCarfin(4).
                If (iLoctemp2(i) < iEclLoc(2)) And (iLoctemp2(i + 1) >= (iEclLoc(2))) Then
                    iNewLoc(2) = i
                    iParentLoc(2) = iCarfin(4) + iNewLoc(2)
                    iLGRLoc(2) = iEclLoc(2) - iLoctemp2(i)
                End If
            Next i

        End If

Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - TransLateEclipseLGRLocation", OK)
        Resume Exit_function
    End Sub

    'LGR support functions
    Private Function GetLGRNameFromWellName(ByVal zWellName As String) As String
        ' Searches the first nWellNames_G rows of vWellData_AG for an exact match on field 0 and
        ' returns field 2 of the first match, or an empty string when no row matches.
        Dim LGRName As String
        Dim i As Integer
        Dim qOK As Boolean

        On Error GoTo ErrorHandler

        'set default
        LGRName = ""

        For i = 1 To nWellNames_G
            If zWellName = vWellData_AG(0, i - 1) Then
                LGRName = vWellData_AG(2, i - 1)
                Exit For
            End If
        Next i

        GetLGRNameFromWellName = LGRName
Exit_function:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - GetLGRNameFromWellName", qOK)
        Resume Exit_function
    End Function

    ''' <summary>
    ''' Reorders iorder by simulated annealing. Each temperature stage tries 100 * ncity random
    ''' moves, either reversing a stretch of the tour or moving it elsewhere, and accepts each
    ''' through metrop. The temperature starts at 0.5 and is multiplied by 0.9 after each stage, for
    ''' at most 100 stages. iorder holds one-based city numbers that index the coordinate arrays.
    ''' </summary>
    Public Sub anneal(ByRef xcoordinate() As Double, ByRef ycoordinate() As Double, ByRef zcoordinate() As Double, ByRef iorder() As Integer, ByRef ncity As Integer)
        'z coordinate is second set of x-y coordinations
        'simulated annealing travelling salesman routine

        Dim idum As Integer
        Dim ans As Boolean
        Dim x As Double


        Dim i As Integer
        Dim j As Integer
        Dim n(5) As Integer
        Dim nn As Integer
        Dim idecide As Integer
        Dim iseed As Integer
        Dim m1 As Integer
        Dim m2 As Integer
        Dim m3 As Integer
        Dim nover As Integer
        Dim nlimit As Integer
        Dim path As Double
        Dim de As Double
        Dim t As Double
        Dim tfactr As Double
        Dim IC1 As Double
        Dim IC2 As Double
        Dim JC1 As Double
        Dim JC2 As Double

        On Error GoTo ErrorHandler

        IC1 = xcoordinate(0)
        IC2 = xcoordinate(1)
        JC1 = ycoordinate(0)
        JC2 = ycoordinate(1)

        ' x is the distance between the first two points, and the loop adds it ncity times, so
        ' path starts at ncity times that distance. The loop reads iorder(ncity), so iorder needs
        ' at least ncity + 1 entries.
        x = Math.Sqrt((IC2 - IC1) ^ 2 + (JC2 - JC1) ^ 2)
        nover = 100 * ncity   'must at least several ncity, say 100
        nlimit = 10 * ncity   'number of acceptd transitions
        tfactr = 0.9          'annealing schedule
        path = 0.0                    'initial path length
        t = 0.5                       'temperature

        For i = 1 To ncity
            m1 = iorder(i - 1)
            m2 = iorder(i)
            path = path + x
        Next i

        ' idum = -1 reseeds ran3 and iseed is fixed at 111, so every call replays the same random
        ' sequence and gives repeatable results for the same input.
        idum = -1
        iseed = 111

        'main loop do 3 until no 'reversal or 'transport accepted for an entire temperature change
        Dim OK As Boolean
        For j = 1 To 100
            nn = 0
            For i = 1 To nover
                m3 = 0
                ' Draws n(0) in 1..ncity and n(1) in 1..ncity-1, raising n(1) by one when it
                ' exceeds n(0). The draw repeats until n(1) lies after n(0) and m3, one more than
                ' the count of positions outside n(0)..n(1), is at least 3; e.g. ncity = 10, n(0)
                ' = 2, n(1) = 5 gives m3 = 7.
                Do While m3 < 3                'choose two cities 'to reverse or re-route
                    n(0) = 1 + Int(ncity * ran3(idum))
                    n(1) = 1 + Int((ncity - 1) * ran3(idum))
                    If (n(1) > n(0)) Then
                        n(1) = n(1) + 1
                        m3 = 1 + (n(0) - n(1) + ncity - 1) Mod ncity
                    End If
                Loop

                ' The random bit picks the move: 0 tries moving the stretch n(0)..n(1), and 1
                ' tries reversing it.
                idecide = irbit1(iseed)
                If (idecide = 0) Then 'try transport:
                    ' The insertion point is drawn from the positions after n(1) and wrapped into
                    ' 1..ncity; e.g. n(1) = 5 and m3 = 7 give n(2) from 6 to 10.
                    n(2) = n(1) + Int(Math.Abs(m3 - 2) * ran3(idum)) + 1
                    n(2) = 1 + ((n(2) - 1) Mod ncity)
                    Call trncst(xcoordinate, ycoordinate, iorder, ncity, n, de)
                    Call metrop(de, t, ans)
                    ' An accepted move is applied to iorder and its cost change is added to path;
                    ' nn counts the acceptances in this stage.
                    If (ans = True) Then
                        nn = nn + 1
                        path = path + de
                        Call trnspt(iorder, ncity, n)
                    End If
                Else    'try reversal
                    Call revcst(xcoordinate, ycoordinate, iorder, ncity, n, de)
                    Call metrop(de, t, ans)
                    If (ans = True) Then
                        nn = nn + 1
                        path = path + de
                        Call revers(iorder, ncity, n)
                    End If
                End If
            Next i
            t = t * tfactr
            ' A stage with no accepted move ends the search before the 100-stage limit.
            If (nn = 0) Then
                Return
            End If
        Next j
        Exit Sub

' An error is logged and the sub ends; iorder keeps any moves applied before the error.
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - anneal", OK)
        Resume Exit_function
Exit_function:

    End Sub

    ''' <summary>
    ''' Gathers the coordinates around a proposed reversal of positions n(0)..n(1). n(2) becomes the
    ''' position before n(0) and n(3) the position after n(1), wrapping round the tour, and the
    ''' cities at these four positions are loaded into xx and yy. n(2) and n(3) are written back
    ''' into the caller's array.
    ''' </summary>
    Public Sub revcst(ByRef xcoordinate() As Double, ByRef ycoordinate() As Double, ByRef iorder() As Integer, ByRef ncity As Integer, ByRef n() As Integer, ByRef de As Double)
        'calculate cost of reversing path between two cities inside iorder
        '8 ncity - number of cities
        Dim path As Double
        Dim i As Integer
        Dim j As Integer
        Dim IC1 As Double
        Dim IC2 As Double
        Dim JC1 As Double
        Dim JC2 As Double
        Dim xx(3) As Double
        Dim yy(3) As Double


        On Error GoTo ErrorHandler

        IC1 = xcoordinate(0)
        IC2 = xcoordinate(1)
        JC1 = ycoordinate(0)
        JC2 = ycoordinate(1)

        path = Math.Sqrt((IC2 - IC1) ^ 2 + (JC2 - JC1) ^ 2)

        ' The tour is a closed loop; e.g. ncity = 10, n(0) = 1, n(1) = 10 gives n(2) = 10 and n(3)
        ' = 1.
        n(2) = 1 + ((n(0) + ncity - 2) Mod ncity)
        n(3) = 1 + (n(1) Mod ncity)
        For j = 1 To 4
            i = iorder(n(j - 1) - 1)          'convert to address
            xx(j - 1) = xcoordinate(i - 1)
            yy(j - 1) = ycoordinate(i - 1)
        Next j

        Dim OK As Boolean

Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - revcst", OK)
        Resume Exit_function

    End Sub

    ''' <summary>
    ''' Reverses iorder from position n(0) to n(1), wrapping past the end, by swapping pairs from
    ''' both ends inward.
    ''' </summary>
    Public Sub revers(ByRef iorder() As Integer, ByRef ncity As Integer, ByRef n() As Integer)
        'reverse iorder between and including n(0), n(1)
        Dim nn As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim itemp As Integer
        Dim OK As Boolean

        On Error GoTo ErrorHandler

        ' Half the stretch length; VB's / yields a Double that is rounded on assignment, and when
        ' it rounds up, the extra swap exchanges the middle entry with itself. E.g. ncity = 10,
        ' n(0) = 9, n(1) = 2 is a stretch of four that swaps positions 9 with 2 and 10 with 1.
        nn = (1 + ((n(1) - n(0) + ncity) Mod ncity)) / 2
        For j = 1 To nn
            k = 1 + ((n(0) + j - 2) Mod ncity)
            l = 1 + ((n(1) - j + ncity) Mod ncity)
            itemp = iorder(k - 1)
            iorder(k - 1) = iorder(l - 1)
            iorder(l - 1) = itemp
        Next j

Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - revers", OK)
        Resume Exit_function

    End Sub

    ''' <summary>
    ''' Gathers the six positions around a proposed move of the stretch n(0)..n(1) to sit between
    ''' n(2) and n(3). n(3) follows n(2), n(4) precedes n(0) and n(5) follows n(1), all wrapped into
    ''' 1..ncity. The cities at n(0) through n(5) are loaded into xx and yy. n(3) to n(5) stay in
    ''' the shared array, where trnspt reads them.
    ''' </summary>
    Public Sub trncst(ByRef xcoordinate() As Double, ByRef ycoordinate() As Double, ByRef iorder() As Integer, ByRef ncity As Integer, ByRef n() As Integer, ByRef de As Double)
        'calculate cost of transporting a string of cities between n(2) and n(3)
        ' to location between n(0) and n(1)
        Dim path As Double
        Dim m As Integer
        Dim IC1 As Double
        Dim IC2 As Double
        Dim JC1 As Double
        Dim JC2 As Double
        Dim xx(5) As Double
        Dim yy(5) As Double
        Dim I As Integer



        On Error GoTo ErrorHandler

        IC1 = xcoordinate(0)
        IC2 = xcoordinate(1)
        JC1 = ycoordinate(0)
        JC2 = ycoordinate(1)

        path = Math.Sqrt((IC2 - IC1) ^ 2 + (JC2 - JC1) ^ 2)

        Dim OK As Boolean

        ' E.g. ncity = 10, n(0) = 2, n(1) = 4, n(2) = 7 gives n(3) = 8, n(4) = 1 and n(5) = 5.
        n(3) = 1 + (n(2) Mod ncity)
        n(4) = 1 + ((n(0) + ncity - 2) Mod ncity)
        n(5) = 1 + (n(1) Mod ncity)
        For I = 1 To 6
            m = iorder(n(I - 1) - 1)
            xx(I - 1) = xcoordinate(m - 1)
            yy(I - 1) = ycoordinate(m - 1)
        Next I


Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - trncst", OK)
        Resume Exit_function

    End Sub

    ''' <summary>
    ''' Rebuilds iorder from three runs copied in turn into itemp: the moved stretch n(0)..n(1),
    ''' then n(3)..n(4), then n(5)..n(2), so the stretch ends up between the cities that were at
    ''' n(2) and n(3). It needs n(3) to n(5) as left by trncst.
    ''' </summary>
    Public Sub trnspt(ByRef iorder() As Integer, ByRef ncity As Integer, ByRef n() As Integer)
        'transport a string of cities between n(2) and n(3) to location between n(0)
        ' ann n(1); maxtmp is longest stretch that is moved
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nn As Integer
        Dim mm As Integer
        Dim kk As Integer
        Dim itemp(1000 - 1) As Integer

        On Error GoTo ErrorHandler

        ' With ncity = 10 and n = 2, 4, 7, 8, 1, 5 the run lengths are 3, 4 and 3, and the new
        ' order holds the old positions 2,3,4,8,9,10,1,5,6,7. The three lengths must add up to
        ' ncity, and itemp has room for 1000 entries.
        nn = 1 + (n(1) - n(0) + ncity) Mod ncity
        mm = 1 + (n(4) - n(3) + ncity) Mod ncity
        kk = 1 + (n(2) - n(5) + ncity) Mod ncity

        Dim OK As Boolean

        j = 1
        For i = 1 To nn
            k = 1 + ((i + n(0) - 2) Mod ncity)
            itemp(j - 1) = iorder(k - 1)
            j = j + 1
        Next i

        For i = 1 To mm
            k = 1 + ((i + n(3) - 2) Mod ncity)
            itemp(j - 1) = iorder(k - 1)
            j = j + 1
        Next i

        For i = 1 To kk
            k = 1 + ((i + n(5) - 2) Mod ncity)
            itemp(j - 1) = iorder(k - 1)
            j = j + 1
        Next i

        For i = 1 To ncity
            iorder(i - 1) = itemp(i - 1)
        Next i


Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - trnspt", OK)
        Resume Exit_function


    End Sub


    ''' <summary>
    ''' Accepts a negative cost change outright, and otherwise with probability exp(-de / t); e.g.
    ''' de = 0.1 at t = 0.5 is accepted about 82% of the time.
    ''' </summary>
    Public Sub metrop(ByRef de As Double, ByRef t As Double, ByRef ans As Boolean)
        Dim idummy As Integer
        Dim OK As Boolean

        On Error GoTo ErrorHandler

        ' A positive idum lets ran3 continue its current sequence instead of reseeding, unless it
        ' has never been seeded.
        idummy = 1
        ans = (de < 0.0) Or (ran3(idummy) < Math.Exp(-de / t))   'metropolis algorithm


Exit_function:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - metrop", OK)
        Resume Exit_function



    End Sub


    ''' <summary>
    ''' Subtractive generator returning a value from 0 up to but not including 1. A table of 55
    ''' entries, ma(1) to ma(55) with ma(0) unused, is kept in Static variables between calls. A
    ''' negative idum or the very first call reseeds the table from idum and sets idum to 1, so
    ''' passing the same variable again continues the sequence.
    ''' </summary>
    Public Function ran3(ByRef idum As Integer) As Double
        Dim mbig As Integer
        Dim mseed As Integer
        Dim mz As Integer
        Dim fac As Double
        Static inext As Integer
        Static inextp As Integer
        Static ma(56 - 1) As Integer
        Static iff As Integer
        Dim i As Integer
        Dim k As Integer
        Dim mj As Integer


        On Error GoTo ErrorHandler


        mbig = 1000000000
        mseed = 161803398
        mz = 0
        fac = 1.0 / mbig

        ' The table is filled in a scrambled order (index 21 * i Mod 55), then stirred four times
        ' by subtracting the entry 31 places further round. Adding mbig keeps each entry
        ' non-negative.
        If ((idum < 0) Or (iff = 0)) Then
            iff = 1
            mj = System.Math.Abs(mseed - System.Math.Abs(idum))
            mj = mj Mod mbig
            ma(55) = mj
            k = 1
            For i = 1 To 54
                inext = (21 * i) Mod 55
                ma(inext) = k
                k = mj - k
                If (k < mz) Then k = k + mbig
                mj = ma(inext)
            Next i
            For k = 1 To 4
                For i = 1 To 55
                    ma(i) = ma(i) - ma(1 + ((i + 30) Mod 55))
                    If (ma(i) < mz) Then ma(i) = ma(i) + mbig
                Next i
            Next k
            inext = 0
            inextp = 31
            idum = 1
        End If
        ' inext and inextp advance together and wrap from 56 back to 1, so they stay 31 apart
        ' round the table.
        inext = inext + 1

        If (inext = 56) Then
            inext = 1
        End If
        inextp = inextp + 1

        If (inextp = 56) Then
            inextp = 1
        End If

        ' Each draw replaces ma(inext) with its difference from ma(inextp), wrapped into
        ' 0..mbig-1, and scales it by 1 / mbig.
        mj = ma(inext) - ma(inextp)
        If (mj < mz) Then mj = mj + mbig
        ma(inext) = mj
        ran3 = mj * fac

        Dim OK As Boolean


Exit_function:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - ran3", OK)
        Resume Exit_function
    End Function

    ''' <summary>
    ''' Returns one pseudo-random bit from the shift register held in iseed. The new bit is the
    ''' exclusive-or of bits 17, 4, 1 and 0; iseed shifts left by one and the new bit is placed in
    ''' bit 0. E.g. iseed = 111 has bits 1 and 0 set but not bits 4 or 17, so the result is 0 and
    ''' iseed becomes 222.
    ''' </summary>
    Public Function irbit1(ByRef iseed As Integer) As Integer
        Dim newbit As Boolean
        Dim mask As Integer
        Dim r1 As Integer
        Dim r2 As Integer
        Dim w15 As Integer
        Dim OK As Boolean


        On Error GoTo ErrorHandler
        'return a random bit
        mask = 1
        r1 = 2
        r2 = 16
        w15 = 131072
        newbit = (iseed And w15) <> 0

        If ((iseed And r2) <> 0) Then
            newbit = Not (newbit)
        End If

        If ((iseed And r1) <> 0) Then
            newbit = Not (newbit)
        End If

        If ((iseed And mask) <> 0) Then
            newbit = Not (newbit)
        End If


        irbit1 = 0
        ' The shift clears bit 0 before the new bit is ORed in, and bits shifted past the top of
        ' the Integer are dropped.
        iseed = ((iseed << 1) And Not (mask))
        If (newbit = True) Then
            irbit1 = 1
            iseed = iseed Or mask
        End If


Exit_function:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - irbit1", OK)
        Resume Exit_function

    End Function

End Module
