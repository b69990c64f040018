' Resolves well and group names, expands group and well-list references into lists of wells, and
' records each well's perforations in the shared well arrays. Names come from row 0 of
' vWellData_AG or from zGroupNames_AG, optionally cut to a prefix length, and wildcard roots are
' found from the position of "*". UpdatePerfList looks a well up by name and checks capacity
' through CheckNumberWells and CheckNumberPerfs, which may reallocate the arrays after asking the
' user once. It then reuses a matching perforation slot or inserts a new one according to the
' well's ordering mode. Every routine traps errors with On Error, logs them through
' DataImporterDebug and returns early; where a qOK flag exists it becomes True only on the last
' step.
Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' iWell is 1-based and selects column iWell-1. With qTrun, Left keeps at most nLeng characters
    ''' before trimming, so "PROD01" with nLeng 4 gives "PROD". A shorter name is kept whole. If the
    ''' index is out of range, qOK stays False.
    ''' </summary>
    Private Sub getWellNames(ByRef iWell As Integer, ByRef qTrun As Boolean, ByRef nLeng As Integer, ByRef zWell As String, ByRef zTrun As String, ByRef qOK As Boolean)
        Dim qDum As Boolean
        qOK = False
        On Error GoTo LocalError
        zWell = vWellData_AG(0, iWell - 1)
        If qTrun Then
            zTrun = Left(zWell, nLeng).Trim
        Else
            zTrun = zWell
        End If
        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - getWellNames", qDum)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' Rows 0 and 1 of zWellGroupList_AG hold child and parent pairs. Each child of zGroup is first
    ''' expanded as a group itself, and it is appended only when that finds nothing, so nested
    ''' groups flatten to their leaf wells. Example: G1 holds G2 and W3, and G2 holds W1 and W2; the
    ''' list becomes W1, W2, W3. Neither the list nor qFound is reset here, so the caller must
    ''' initialise both. A well reached through two groups is appended twice.
    ''' </summary>
    Private Sub getWellNamesInGroup(ByRef zGroup As String, ByRef zGroupWellList() As String, ByRef nGroupWellList As Integer, ByRef qFound As Boolean, ByRef qOK As Boolean)
        Dim iGroup As Integer
        Dim zWell As String
        Dim qChildFound As Boolean
        Dim qChildOK As Boolean
        qOK = False
        On Error GoTo LocalError
        For iGroup = 1 To nWellGroupList_G
            If zWellGroupList_AG(1, iGroup - 1) = zGroup Then
                zWell = zWellGroupList_AG(0, iGroup - 1)
                qChildFound = False
                Call getWellNamesInGroup(zWell, zGroupWellList, nGroupWellList, qChildFound, qChildOK)
                If Not qChildFound Then
                    nGroupWellList = nGroupWellList + 1
                    ' The array grows by one slot per added well, and Preserve keeps the entries
                    ' already collected.
                    ReDim Preserve zGroupWellList(nGroupWellList - 1)
                    zGroupWellList(nGroupWellList - 1) = zWell
                    qFound = True
                End If
            End If
        Next
        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - getWellNamesInGroup", qChildOK)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' When rows 24 and 1 of the well's column are equal, the name in row 0 is returned; otherwise
    ''' the value in row 21 is returned. After a trapped error the function returns Nothing.
    ''' </summary>
    Private Function getActiveWellName(ByRef iWell As Integer) As String
        Dim qDum As Boolean
        On Error GoTo LocalError
        If vWellData_AG(24, iWell - 1) = vWellData_AG(1, iWell - 1) Then
            getActiveWellName = vWellData_AG(0, iWell - 1)
        Else
            getActiveWellName = vWellData_AG(21, iWell - 1)
        End If
LocalExit:
        Exit Function
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - getActiveWellName", qDum)
        Resume LocalExit
    End Function
    ''' <summary>
    ''' Truncation applies only when the name has at least nLeng characters, and then the prefix is
    ''' trimmed. Example: "GRP_NORTH" with nLeng 4 gives "GRP_". A shorter name is returned whole
    ''' and untrimmed, and an empty name gives "".
    ''' </summary>
    Private Sub getGroupNames(ByRef iGroup As Integer, ByRef qTrun As Boolean, ByRef nLeng As Integer, ByRef zGroup As String, ByRef zTrun As String, ByRef qOK As Boolean)
        Dim qDum As Boolean
        Dim nLg As Integer
        qOK = False
        On Error GoTo LocalError
        zGroup = zGroupNames_AG(iGroup - 1)
        If qTrun Then
            If String.IsNullOrEmpty(zGroup) Then
                nLg = 0
            Else
                nLg = zGroup.Length
            End If
            ' The test nLg > nLeng - 1 means nLg >= nLeng, so Substring(0, nLeng) never runs past
            ' the end of the name.
            If nLg > nLeng - 1 Then
                zTrun = zGroup.Substring(0, nLeng).Trim
            Else
                zTrun = zGroup.Substring(0, nLg)
            End If
        Else
            zTrun = zGroup
        End If
        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - getGroupNames", qDum)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' Returns True when the name contains "*". zRoot is then the trimmed text before the star, and
    ''' nLeng is that text's untrimmed length: "INJ*" gives "INJ" and 3. Without a star, nLeng is
    ''' the full length and names over 8 characters are cut to 8 and trimmed. Because zWell is
    ''' ByRef, the caller's string is overwritten, so "PRODUCER12" becomes "PRODUCER" while nLeng
    ''' stays 10.
    ''' </summary>
    Public Function WellNameRoot(ByRef zWell As String, ByRef zRoot As String, ByRef nLeng As Integer) As Boolean
        Dim qDum, qRoot As Boolean
        On Error GoTo LocalError
        nLeng = 0
        nLeng = InStr(1, zWell, "*")
        If nLeng = 0 Then
            If Not String.IsNullOrEmpty(zWell) Then
                nLeng = zWell.Length
            End If
            If nLeng > 8 Then zWell = zWell.Substring(0, 8).Trim
            zRoot = zWell
            qRoot = False
        Else
            nLeng = nLeng - 1
            zRoot = zWell.Substring(0, nLeng).Trim
            qRoot = True
        End If
        WellNameRoot = qRoot
LocalExit:
        Exit Function
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - WellNameRoot", qDum)
        Resume LocalExit
    End Function
    ''' <summary>
    ''' Works like WellNameRoot but has no 8-character cut and reports the wildcard through qTrun. A
    ''' leading "*" gives nLeng 0 and an empty root, and the nLeng &gt; 0 guard avoids trimming an
    ''' empty substring.
    ''' </summary>
    Public Sub getNameRoot(ByRef zName As String, ByRef zRoot As String, ByRef nLeng As Integer, ByRef qTrun As Boolean)
        Dim qDum As Boolean
        On Error GoTo LocalError

        nLeng = InStr(1, zName, "*")
        If nLeng = 0 Then
            If Not String.IsNullOrEmpty(zName) Then
                nLeng = zName.Length
            End If
            zRoot = zName
            qTrun = False
        Else
            nLeng = nLeng - 1
            If nLeng > 0 Then
                zRoot = zName.Substring(0, nLeng).Trim
            Else
                zRoot = ""
            End If
            qTrun = True
        End If
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in TransLateEclipseKeysSCHEDULE - getNameRoot", qDum)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' Trims the name and wraps it in single quotes unless it already starts with one, so PROD1
    ''' becomes 'PROD1' and a quoted name passes through unchanged. An empty or Nothing name returns
    ''' "".
    ''' </summary>
    Public Function setWellName(ByRef zWell As String) As String
        Dim zWName As String
        Dim nLeng As Integer
        Dim qDum As Boolean
        On Error GoTo LocalError
        zWName = ""
        If Not String.IsNullOrEmpty(zWell) Then
            zWName = zWell.Trim
        End If
        If String.IsNullOrEmpty(zWName) Then
            nLeng = 0
        Else
            nLeng = zWName.Length
        End If
        If nLeng > 0 Then
            If zWName.Substring(0, 1) <> "'" Then zWName = "'" + zWName + "'"
        End If
        setWellName = zWName
LocalExit:
        Exit Function
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in TransLateEclipseKeysSCHEDULE - setWellName", qDum)
        Resume LocalExit
    End Function
    ''' <summary>
    ''' Runs only when iWell exceeds NWMAXZ_G. The Yes/No question is asked at most once, because
    ''' qAskAboutWells_G is cleared afterwards, and silent mode counts as Yes. On acceptance,
    ''' capacity becomes exactly iWell and the arrays are reallocated. If the user declines, nothing
    ''' is resized but qOK is still True.
    ''' </summary>
    Private Sub CheckNumberWells(ByRef iWell As Integer, ByRef qOK As Boolean)
        Dim qDum, qTemp As Boolean
        Dim iDum As Integer
        Dim zMsg As String
        qOK = False
        On Error GoTo LocalError
        zMsg = ""
        If iWell > NWMAXZ_G Then
            If qAskAboutWells_G Then
                zMsg = "More wells defined than in RUNSPEC" + vbLf + "Automatically include these wells?" + vbLf + "This could break strict Eclipse compatibility"
                If Not qSilent_G Then
                    iDum = MsgBox(zMsg, MsgBoxStyle.YesNo)
                Else
                    iDum = vbYes
                End If
                If iDum = vbYes Then qSortWellArrays_G = True
                qAskAboutWells_G = False
            End If
            If qSortWellArrays_G Then
                NWMAXZ_G = iWell
                qTemp = True
                Call AllocateWellArrays(NWMAXZ_G, NCWMAX_G, NGMAXZ_G, qTemp, qDum)
            End If
        Else
            qDum = True
        End If
        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - checkNumberWells", qDum)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' Mirrors CheckNumberWells for the perforation limit NCWMAX_G. It shares qAskAboutWells_G and
    ''' qSortWellArrays_G with that routine, so one answer covers both wells and perforations.
    ''' </summary>
    Private Sub CheckNumberPerfs(ByRef nPerf As Integer, ByRef qOK As Boolean)
        Dim qDum, qTemp As Boolean
        Dim iDum As Integer
        Dim zMsg As String
        qOK = False
        On Error GoTo LocalError
        zMsg = ""
        If nPerf > NCWMAX_G Then
            If qAskAboutWells_G Then
                zMsg = "More well perforations defined than in RUNSPEC" + Environment.NewLine + "Automatically include these perforations?" + Environment.NewLine + "This could break strict Eclipse compatibility"
                If Not qSilent_G Then
                    iDum = MsgBox(zMsg, MsgBoxStyle.YesNo)
                Else
                    iDum = vbYes
                End If
                If iDum = vbYes Then qSortWellArrays_G = True
                qAskAboutWells_G = False
            End If
            If qSortWellArrays_G Then
                NCWMAX_G = nPerf
                qTemp = True
                Call AllocateWellArrays(NWMAXZ_G, NCWMAX_G, NGMAXZ_G, qTemp, qDum)
            End If
        Else
            qDum = True
        End If
        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - checkNumberPerfs", qDum)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' A name is looked up as a list only when lists exist and it starts with "*"; the comparison
    ''' includes the star. An unknown list name, or any other name, yields a one-entry array holding
    ''' the name itself. The loop does not stop on a match, so with duplicate list names the last
    ''' one wins. An empty name with lists defined fails in Substring and leaves qOK False.
    ''' </summary>
    Private Sub checkWellList(ByRef zWellList As String, ByRef zWells() As String, ByRef nWellNumbers As Integer, ByRef qOK As Boolean)
        Dim qFound, qDumm As Boolean
        Dim iList, iWell As Integer
        qOK = False
        On Error GoTo LocalError
        qFound = False
        If nWLIST = 0 Then
            ReDim zWells(0)
            zWells(0) = zWellList
            nWellNumbers = 1
        Else
            If zWellList.Substring(0, 1) = "*" Then
                For iList = 1 To nWLIST
                    If WELIST(iList - 1).Listname = zWellList Then
                        nWellNumbers = WELIST(iList - 1).nWLISTwells
                        ' A list with zero wells produces ReDim zWells(-1), which is an empty
                        ' array.
                        ReDim zWells(nWellNumbers - 1)
                        For iWell = 1 To nWellNumbers
                            zWells(iWell - 1) = WELIST(iList - 1).sWell(iWell - 1)
                        Next
                        qFound = True
                    End If
                Next
                If Not qFound Then
                    ReDim zWells(0)
                    zWells(0) = zWellList
                    nWellNumbers = 1
                End If
            Else
                ReDim zWells(0)
                zWells(0) = zWellList
                nWellNumbers = 1
            End If
        End If
        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - checkWellList", qDumm)
        Resume LocalExit
    End Sub
    ''' <summary>
    ''' Finds or creates the perforation slot for a cell and writes its fields into
    ''' vWellPerfData_AG. QueryWellNumber gives a 1-based well index, and 0 means the well is
    ''' unknown and nothing is stored. Row 19 of vWellData_AG holds the well's perforation count.
    ''' </summary>
    Private Sub UpdatePerfList(ByRef zWell As String, ByRef zILoc As String, ByRef zJLoc As String, ByRef zKLoc As String, ByRef zStat As String,
                               ByRef zTrans As String, ByRef zSetN As String, ByRef zEfKh As String, ByRef zDFac As String, ByRef zDirPn As String,
                               ByRef zGeoLine As String, ByRef zPerfLine As String, ByRef zCompLine As String, ByRef zDualPor As String,
                               Optional ByRef zILGRLoc As String = "", Optional ByRef zJLGRLoc As String = "", Optional ByRef zKLGRLoc As String = "")
        Dim iWell, jPerf, nPerf, iFirst As Integer
        Dim zPerfData(21) As Object
        Dim qOK As Boolean
        On Error GoTo LocalError
        Call QueryWellNumber(zWell, iWell)
        If iWell > 0 Then
            ' Arrays may be reallocated here before the well's column is indexed; the returned qOK
            ' is not checked.
            Call CheckNumberWells(iWell, qOK)
            nPerf = CInt(vWellData_AG(19, iWell - 1))
            If nPerf > 0 Then
                iFirst = 0
                For jPerf = 1 To nPerf
                    ' LGR indices take part in matching only when all three are non-empty.
                    ' Otherwise a match needs the same I, J, K and dual-porosity value (element
                    ' 21).
                    If ((zILGRLoc <> "") And (zJLGRLoc <> "") And (zKLGRLoc <> "")) Then
                        If zILoc = vWellPerfData_AG(0, jPerf - 1, iWell - 1) And zJLoc = vWellPerfData_AG(1, jPerf - 1, iWell - 1) And zKLoc = vWellPerfData_AG(2, jPerf - 1, iWell - 1) And zILGRLoc = vWellPerfData_AG(15, jPerf - 1, iWell - 1) And zJLGRLoc = vWellPerfData_AG(16, jPerf - 1, iWell - 1) And zKLGRLoc = vWellPerfData_AG(17, jPerf - 1, iWell - 1) And zDualPor = vWellPerfData_AG(21, jPerf - 1, iWell - 1) Then
                            iFirst = jPerf
                            Exit For
                        End If
                    Else
                        If zILoc = vWellPerfData_AG(0, jPerf - 1, iWell - 1) And zJLoc = vWellPerfData_AG(1, jPerf - 1, iWell - 1) And zKLoc = vWellPerfData_AG(2, jPerf - 1, iWell - 1) And zDualPor = vWellPerfData_AG(21, jPerf - 1, iWell - 1) Then
                            iFirst = jPerf
                            Exit For
                        End If
                    End If
                Next
            End If
            ' No match was found: the count grows, capacity is checked and the new count is stored
            ' before a slot is chosen.
            If iFirst = 0 Then
                nPerf = nPerf + 1
                Call CheckNumberPerfs(nPerf, qOK)
                vWellData_AG(19, iWell - 1) = nPerf
                ' The first perforation goes straight to slot 1, so no ordering is needed and
                ' zPerfData is left unpacked.
                If nPerf = 1 Then
                    jPerf = nPerf
                Else
                    ' zPerfData uses the same indices as the rows of vWellPerfData_AG, because the
                    ' insert helpers receive it in place of the row.
                    zPerfData(0) = zILoc
                    zPerfData(1) = zJLoc
                    zPerfData(2) = zKLoc
                    zPerfData(4) = zSetN
                    zPerfData(3) = zStat
                    zPerfData(5) = zTrans
                    zPerfData(9) = zDFac
                    zPerfData(7) = zEfKh
                    zPerfData(10) = zDirPn
                    zPerfData(12) = zGeoLine
                    zPerfData(13) = zPerfLine
                    zPerfData(14) = zCompLine
                    zPerfData(15) = zILGRLoc
                    zPerfData(16) = zJLGRLoc
                    zPerfData(17) = zKLGRLoc
                    zPerfData(21) = zDualPor
                    ' Row 25 selects the order: "DEPTH" inserts by depth, "INPUT" appends at the
                    ' end, and "TRACK" or any other value inserts by track order.
                    Select Case vWellData_AG(25, iWell - 1)
                        Case "DEPTH"
                            jPerf = InsertPerfInDepthOrderNew(iWell, zPerfData, qOK)
                        Case "INPUT"
                            jPerf = nPerf
                        Case "TRACK"
                            jPerf = InsertPerfInTrackOrder(iWell, zPerfData, qOK)
                        Case Else
                            jPerf = InsertPerfInTrackOrder(iWell, zPerfData, qOK)
                    End Select
                End If
            Else
                jPerf = iFirst
            End If
            ' qPerfDualPor is set outside this routine. When set, zCompLine is replaced from
            ' element 14 of zPerfData, and the flag is cleared so this happens for one call only.
            If qPerfDualPor Then
                zCompLine = zPerfData(14)
                qPerfDualPor = False
            End If
            ' A slot of -1 from an insert helper means nothing is written.
            If jPerf <> -1 Then
                ' A matched slot is fully overwritten, so a repeated perforation replaces the
                ' earlier values. Elements 6, 8, 11 and 18 to 20 are never written here.
                vWellPerfData_AG(0, jPerf - 1, iWell - 1) = zILoc
                vWellPerfData_AG(1, jPerf - 1, iWell - 1) = zJLoc
                vWellPerfData_AG(2, jPerf - 1, iWell - 1) = zKLoc
                vWellPerfData_AG(4, jPerf - 1, iWell - 1) = zSetN
                vWellPerfData_AG(3, jPerf - 1, iWell - 1) = zStat
                vWellPerfData_AG(5, jPerf - 1, iWell - 1) = zTrans
                vWellPerfData_AG(9, jPerf - 1, iWell - 1) = zDFac
                vWellPerfData_AG(7, jPerf - 1, iWell - 1) = zEfKh
                vWellPerfData_AG(10, jPerf - 1, iWell - 1) = zDirPn
                vWellPerfData_AG(12, jPerf - 1, iWell - 1) = zGeoLine
                vWellPerfData_AG(13, jPerf - 1, iWell - 1) = zPerfLine
                vWellPerfData_AG(14, jPerf - 1, iWell - 1) = zCompLine
                vWellPerfData_AG(15, jPerf - 1, iWell - 1) = zILGRLoc
                vWellPerfData_AG(16, jPerf - 1, iWell - 1) = zJLGRLoc
                vWellPerfData_AG(17, jPerf - 1, iWell - 1) = zKLGRLoc
                vWellPerfData_AG(21, jPerf - 1, iWell - 1) = zDualPor
            End If
        End If
LocalExit:
        Exit Sub
LocalError:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - UpdatePerfList", qOK)
        Resume LocalExit
    End Sub
End Module
