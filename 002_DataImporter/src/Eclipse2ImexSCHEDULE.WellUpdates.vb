Imports DataImporter.ECLipse2Imex

Partial Module Eclipse2ImexSCHEDULE

    ' ===============================================================================
    '   Update perforation status
    ' ===============================================================================
    Public Sub UpdatePerfStatus(ByVal zWell As String, ByRef iNumber As Integer, ByRef iPerfInfo() As Integer, _
                                Optional ByRef zAction As String = "NONE")
        ' Any runtime error, including a non-numeric perforation item reaching CInt, is logged and
        ' ends the call; perforations already rewritten keep their new text.
        On Error GoTo Err_Renamed

        Dim qFound As Boolean
        Dim Continue_Renamed As Boolean
        Dim nCount As Integer
        Dim nElements As Integer
        Dim nStart As Integer
        Dim nStop As Integer
        Dim qFirst As Integer
        Dim iStart As Integer
        Dim iStop As Integer
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim zPerfInfo As String
        Dim zPerfStr As String
        Dim zStatus As String
        Dim zItems() As String
        Dim zNewStatus As String
        Dim qPerfComp As Boolean
        Dim qPerfJ As Boolean
        Dim qPerfK As Boolean
        Dim qConnection As Boolean
        Dim zNewWell As String
        Dim zNameLeft As String
        Dim zNameRight As String
        Dim zNewAction As String
        Dim zWellRef As String
        Dim qMulti As Boolean
        Dim ZComponent As String

        zPerfInfo = ""
        zNameLeft = ""
        zPerfStr = ""
        zNewStatus = ""
        zStatus = ""
        zNameRight = ""
        zNewWell = ""
        zNewAction = ""
        zWellRef = ""

        qMulti = False
        ' A positive iNumber limits the scan to that one 1-based well index; zero or a negative
        ' value scans every well.
        If iNumber > 0 Then
            nStart = iNumber
            nStop = iNumber
        Else
            nStart = 1
            nStop = nWellNames_G
        End If

        ' qFound and K from WellNameRoot are handed unchanged to getWellNames for each index; when
        ' qFound is False the loop ends after the first matching well that has a status (see the
        ' Exit For below).
        qFound = WellNameRoot(zWell, zNewWell, K)


        For I = nStart To nStop

            Call getWellNames(I, qFound, K, zPerfInfo, zNameRight, qMulti)
            If (zNameRight = zNewWell) Then
                ' An empty column 1 skips the well entirely and jumps past the Exit For, so such a
                ' well never ends the scan early. Rows added by UpdateWellNames start with column
                ' 1 empty.
                zStatus = vWellData_AG(1, I - 1)

                If (zStatus = "") Then GoTo L_15
                ' Column 19 gives how many perforation rows this well has; each row's text sits in
                ' slot 14 of vWellPerfData_AG.
                nCount = vWellData_AG(19, I - 1)
                If (nCount > 0) Then
                    zPerfInfo = getActiveWellName(I)

                    For J = 1 To nCount
                        zPerfStr = CStr(vWellPerfData_AG(14, J - 1, I - 1))

                        ' With no filter array, no row is matched, so the well's perforations are
                        ' left unchanged.
                        If (IsArray(iPerfInfo)) Then
                            qPerfComp = False
                            qPerfJ = False
                            qPerfK = False
                            qConnection = True

                            ' The perforation text is split on spaces; items 1 to 3 are compared
                            ' with the first three filter values and are also passed to
                            ' UpdateWellCompetion as the i, j and k location. nElements is then
                            ' reused for the filter's length.
                            Call splitSeparatedStringIntoArray(zPerfStr, " ", zItems, nElements, qMulti)
                            nElements = UBound(iPerfInfo) + 1

                            ' A filter value of 0 matches any item, and -1 in the first slot makes
                            ' all three tests pass. Example: a filter {0, 5, 0} selects only rows
                            ' whose item 2 is 5.
                            If (iPerfInfo(0) = CInt(zItems(1)) Or iPerfInfo(0) = 0 Or iPerfInfo(0) = -1) Then
                                qPerfComp = True
                            End If

                            If (iPerfInfo(1) = CInt(zItems(2)) Or iPerfInfo(1) = 0 Or iPerfInfo(0) = -1) Then
                                qPerfJ = True
                            End If
                            If (iPerfInfo(2) = CInt(zItems(3)) Or iPerfInfo(2) = 0 Or iPerfInfo(0) = -1) Then
                                qPerfK = True
                            End If

                            ' A filter with more than three values carries a completion range in
                            ' slots 3 and 4; when either is positive, UpdateWellCompetion may
                            ' clear qConnection (reset to True above), so the row changes only if
                            ' its location belongs to that range. The call is made whether or not
                            ' the location tests passed.
                            If (nElements > 3) Then

                                If (iPerfInfo(3) > 0 Or iPerfInfo(4) > 0) Then
                                    Call UpdateWellCompetion(zWell, CInt(zItems(1)), CInt(zItems(2)), CInt(zItems(3)), iPerfInfo(3), iPerfInfo(4), I, qConnection)
                                End If
                            End If

                            If (qPerfComp And qPerfJ And qPerfK And qConnection) Then

                                ' The last space-separated item is taken as the row's current
                                ' status token.
                                zNewStatus = zItems(UBound(zItems) + 1 - 1)

                                ' The action is compared in its starred form before translation,
                                ' so a SHUT request still rewrites a row that already ends in
                                ' *CLOSED.
                                zNewAction = "*" & zAction

                                If (zNewStatus <> zNewAction) Then
                                    ' SHUT and STOP are written as *CLOSED, POPN removes the
                                    ' status token, and any other action, including the default
                                    ' NONE, is written as *ACTION.
                                    If (zNewAction = "*SHUT" Or zNewAction = "*STOP") Then
                                        zNewAction = "*CLOSED"
                                    Else
                                        If (zNewAction = "*POPN") Then
                                            zNewAction = ""
                                        End If
                                    End If
                                    ' The text is cut just before its last "*" and the new action
                                    ' appended. Example: "a 3 4 5 *OPEN" with SHUT gives iStart 9
                                    ' and becomes "a 3 4 5 *CLOSED". Without any "*" the action is
                                    ' appended to the whole text with no space added.
                                    If (String.IsNullOrEmpty(zPerfStr)) Then
                                        iStart = 1
                                    Else
                                        iStart = InStrRev(zPerfStr, "*")
                                        If (iStart = 0) Then iStart = zPerfStr.Length + 1
                                    End If
                                    zPerfStr = zPerfStr.Substring(0, iStart - 1) & zNewAction
                                    ' The row is stored back, the well's related names are added
                                    ' to the shared local well list, and qNewPerf_G records that
                                    ' some perforation changed; nothing in this routine resets
                                    ' that flag.
                                    vWellPerfData_AG(14, J - 1, I - 1) = zPerfStr
                                    Call UpdateLocalWellList(zWell, zWellList_AG, iWellList_AG, nWellList_G)

                                    qNewPerf_G = True
                                End If
                            End If
                        End If
                    Next J
                End If

                ' When the root lookup did not report qFound, only the first matching well is
                ' processed.
                If (Not (qFound)) Then Exit For

            End If
L_15:       Next I

L0:
        Exit Sub
Err_Renamed:
        ' The handler resumes at L0, so the routine returns normally to its caller after logging.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdatePerfStatus", qMulti)
        Resume L0

    End Sub




    ''' <summary>
    ''' Decides whether the location (iLoc, jLoc, kLoc) belongs to any completion number from
    ''' kLCompletion to kUCompletion and writes the answer to qConnection. With a completion table
    ''' (nCompletion &gt; 0) it checks zWellLump_AG rows; otherwise it compares against the well's
    ''' own perforation rows at indexes kLCompletion to kUCompletion. An empty range, or a table
    ''' with no row for the number and well, leaves qConnection as the caller set it.
    ''' </summary>
    Private Sub UpdateWellCompetion(ByRef zWell As String, ByRef iLoc As Integer, ByRef jLoc As Integer, ByRef kLoc As Integer, _
                                    ByRef kLCompletion As Integer, ByRef kUCompletion As Integer, ByRef iWell As Integer, ByRef qConnection As Boolean)
        On Error GoTo Err_Renamed
        Dim Err_Renamed As Boolean
        Dim K As Integer
        Dim I As Integer
        Dim qPositive As Boolean
        Dim zProperty(2) As String
        Dim J As Integer

        For K = kLCompletion To kUCompletion

            If (nCompletion > 0) Then
                For I = 1 To nCompletion
                    ' A row applies when its lump number equals K and its name is the well or "*";
                    ' rows failing these two tests leave qConnection untouched.
                    If (CInt(zWellLump_AG(IS_WELLLUMPNUM_CG - 1, I - 1)) = K) Then
                        If ((zWellLump_AG(IS_WELLLUMPNAME_CG - 1, I - 1) = zWell) Or (zWellLump_AG(IS_WELLLUMPNAME_CG - 1, I - 1) = "*")) Then
                            ' An i or j of 0 in the row matches any location, and k must lie
                            ' between the row's KULOC and KLLOC values inclusive. A later row
                            ' overwrites an earlier False, and the first True ends the row scan.
                            If ((CInt(zWellLump_AG(IS_WELLLUMPILOC_CG - 1, I - 1)) = iLoc) Or (CInt(zWellLump_AG(IS_WELLLUMPILOC_CG - 1, I - 1)) = 0)) Then
                                If ((CInt(zWellLump_AG(IS_WELLLUMPJLOC_CG - 1, I - 1)) = jLoc) Or (CInt(zWellLump_AG(IS_WELLLUMPJLOC_CG - 1, I - 1)) = 0)) Then
                                    If (kLoc >= CInt(zWellLump_AG(IS_WELLLUMPKULOC_CG - 1, I - 1)) And kLoc <= CInt(zWellLump_AG(IS_WELLLUMPKLLOC_CG - 1, I - 1))) Then
                                        qConnection = True
                                        Exit For
                                    Else
                                        qConnection = False
                                    End If
                                Else
                                    qConnection = False
                                End If
                            Else
                                qConnection = False
                            End If
                        End If
                    End If
                    Next I
            Else
                ' Without a table, the perforation rows of well iWell in the range are searched
                ' for an exact i, j, k match in columns 0 to 2; this scan does not depend on K, so
                ' each pass of the outer loop repeats it.
                For J = kLCompletion To kUCompletion
                    zProperty(0) = CStr(vWellPerfData_AG(0, J - 1, iWell - 1))
                    zProperty(1) = CStr(vWellPerfData_AG(1, J - 1, iWell - 1))
                    zProperty(2) = CStr(vWellPerfData_AG(2, J - 1, iWell - 1))

                    If ((iLoc = CInt(zProperty(0))) And (jLoc = CInt(zProperty(1))) And (kLoc = CInt(zProperty(2)))) Then
                        qConnection = True
                        Exit For
                    Else
                        qConnection = False
                    End If
                Next J
            End If


			' A True ends the completion loop; otherwise qConnection keeps the value from the last
			' row examined.
			If(qConnection) Then Exit For

        Next K

L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE -  UpdateWellCompetion", Err_Renamed)
        Resume L0

    End Sub


	Private Sub QueryWellNumber(ByRef zWell As String, ByRef nWell As Integer)
		On Error GoTo Err_Renamed

		Dim Err_Renamed As Boolean
		Dim I As Integer

		' nWell stays 0 when no row's column 0 equals zWell; otherwise it becomes the 1-based
		' index of the first such row. The comparison is late-bound through CObj.
		nWell = 0
		For I = 1 To nWellNames_G
			If (CObj(zWell) = vWellData_AG(0, I - 1)) Then
				nWell = I
				Exit For
			End If
		Next I


L0:
		Exit Sub
Err_Renamed:
		Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - QueryWellNumber", Err_Renamed)
		Resume L0

	End Sub


    ' ===============================================================================
    '   Update the local well list 
    ' ===============================================================================
    Public Sub UpdateLocalWellList(ByRef zWell As String, ByRef zWellList() As String, ByRef iWellList() As Integer, ByRef nWells As Integer)
        On Error GoTo Err_Renamed

        Dim Err_Renamed As Boolean
        Dim I As Integer
        Dim nCount As Integer
        Dim K As Integer
        Dim J As Integer
        Dim iWell() As Integer
        Dim qWell As Boolean
        Dim zRoot As String
        Dim zNewWell As String
        Dim zRefWell As String
        Dim zWellData() As String
        Dim qFound As Boolean

        zNewWell = ""
        zRoot = ""
        zRefWell = ""

        ' With no wells there is nothing to collect, and the lists are left unchanged.
        If (nWellNames_G < 1) Then Exit Sub

        ' Scratch arrays sized to the well count hold the names and 1-based indexes of every well
        ' whose reference name equals the root of zWell; J counts them.
        ReDim iWell(nWellNames_G - 1)
        ReDim zWellData(nWellNames_G - 1)

        qWell = False
        qFound = WellNameRoot(zWell, zRoot, K)
        J = 0
        For I = 1 To nWellNames_G Step 1
            Call getWellNames(I, qFound, K, zNewWell, zRefWell, Err_Renamed)
            If (zRoot = zRefWell) Then
                J = J + 1
                zWellData(J - 1) = zNewWell
                iWell(J - 1) = I
            End If
        Next I

        For I = 1 To J
            qWell = False
            ' A candidate is skipped when its name already appears among the first nWells entries;
            ' because nWells grows as names are added, a name repeated within one call is also
            ' added only once, with its first index.
            For K = 1 To nWells
                If (zWellData(I - 1) = zWellList(K - 1)) Then
                    qWell = True
                    Exit For
                End If
            Next K
            If (Not (qWell)) Then
                nWells = nWells + 1
                ' When full, the lists grow to ten slots beyond the new count. Example: with
                ' UBound 4 (five slots) and nWells now 6, both are redimensioned to UBound 15.
                ' zWellList must already be dimensioned, and iWellList must be at least as long,
                ' since only zWellList's bound is checked.
                If (nWells > UBound(zWellList) + 1) Then
                    ReDim Preserve zWellList(nWells + 10 - 1)
                    ReDim Preserve iWellList(nWells + 10 - 1)
                End If
                zWellList(nWells - 1) = zWellData(I - 1)
                iWellList(nWells - 1) = iWell(I - 1)
            End If

        Next I

L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateLocalWellList", Err_Renamed)
        Resume L0

    End Sub

    ' ===============================================================================
    '   Update operate list
    ' ===============================================================================
    Private Sub UpdateOperateList(ByRef zType() As String, ByRef qType As Boolean, ByRef zWell As String, ByRef zOperate As String, _
                                  ByRef qOK As Boolean)
        On Error GoTo Err_Renamed

        Dim Err_Renamed As Boolean
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim qFound As Boolean
        Dim qModelshut As Boolean
        Dim zWellName As String
        Dim zNewWell As String
        Dim zRefWell As String
        Dim iCondition As Integer
        Dim itype As Integer

        zWellName = ""
        zNewWell = ""
        zRefWell = ""
        ' Both helpers return a 1-based position into zOperate_AG, or -1 when the text is not
        ' recognised; in that case nothing is stored but qOK is still set True.
        iCondition = whichOperateCondition(zOperate, qType)
        itype = whichOperateType(zOperate)

        If (Not (iCondition = -1) And Not (itype = -1)) Then

            qFound = WellNameRoot(zWell, zNewWell, K)
            For J = 1 To nWellNames_G
                Call getWellNames(J, qFound, K, zWellName, zRefWell, Err_Renamed)
                If (zRefWell = zNewWell) Then
                    ' For each well sharing the root, the operate text goes into its slot, and
                    ' column 20 is set to 1.
                    zOperate_AG(iCondition - 1, itype - 1, J - 1) = zOperate
                    vWellData_AG(20, J - 1) = 1
                    zWellName = getActiveWellName(J)
                    ' The type texts (slots 0 to 2) are written when qType is set or when this
                    ' well has none yet, so without qType the first call for a well wins. Slots 0
                    ' and 2 get the well name appended through setWellName; slot 2 is written only
                    ' when zType(2) is not empty. zType needs at least three entries.
                    If (qType Or String.IsNullOrEmpty(zOperateType_AG(1, J - 1))) Then
                        zOperateType_AG(0, J - 1) = zType(0) & setWellName(zWellName)
                        zOperateType_AG(1, J - 1) = zType(1)
                        If (Not (String.IsNullOrEmpty(zType(2)))) Then
                            ' If column 11 is False, this well's MODELSHUT text is replaced with
                            ' an explicit *MODELSHUT name *OFF followed by *SHUTIN. The caller's
                            ' zType is left as it was for the other wells.
                            Dim zState As String = zType(2)
                            If (InStr(1, zState, "MODELSHUT") > 0) Then
                                qModelshut = CBool(vWellData_AG(11, J - 1))
                                If (Not (qModelshut)) Then
                                    zState = "*MODELSHUT " & setWellName(zWellName) & " *OFF" & Environment.NewLine & "*SHUTIN "
                                End If
                            End If
                            zOperateType_AG(2, J - 1) = zState & setWellName(zWellName)
                        End If
                    End If
                    ' Each matched well is recorded by its active name and flagged in
                    ' qOperateWell_AG, which UpdateMonitorList also writes.
                    zOperateWell_AG(J - 1) = zWellName
                    qOperateWell_AG(J - 1) = True

                    If (Not (qFound)) Then Exit For
                End If
            Next J
        End If

        ' qOK is not cleared on entry; an error skips this line, so qOK then keeps the caller's
        ' value.
        qOK = True

L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpDateOperateList", Err_Renamed)
        Resume L0

    End Sub

    ' ===============================================================================
    '   Update monitor list
    ' ===============================================================================
    Private Sub UpdateMonitorList(ByRef zWell As String, ByRef zMonitor As String, ByRef qProducerOnly As Boolean, ByRef qOK As Boolean)
        On Error GoTo Err_Renamed

        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim qFound As Boolean
        Dim qModelshut As Boolean
        Dim zWellName As String
        Dim zNewWell As String
        Dim zRefWell As String
        Dim iCondition As Integer
        Dim itype As Integer

        zWellName = ""
        zNewWell = ""
        zRefWell = ""
        iCondition = whichMonitorCondition(zMonitor)
        itype = whichMonitorType(zMonitor)

        If (Not (iCondition = -1) And Not (itype = -1)) Then

            qFound = WellNameRoot(zWell, zNewWell, K)
            For J = 1 To nWellNames_G
                Call getWellNames(J, qFound, K, zWellName, zRefWell, qModelshut)
                If (zRefWell = zNewWell) Then
                    zWellName = getActiveWellName(J)
                    ' Column 24 must read "PROD" unless qProducerOnly is False. A skipped
                    ' non-producer does not stop the scan, because the Exit For for an unreported
                    ' root sits inside this test.
                    If ((vWellData_AG(24, J - 1) = "PROD") Or (Not (qProducerOnly))) Then
                        zMonitor_AG(iCondition - 1, itype - 1, J - 1) = zMonitor
                        zOperateWell_AG(J - 1) = zWellName
                        qOperateWell_AG(J - 1) = True
                        If (Not (qFound)) Then Exit For
                    End If
                End If
            Next J
        End If

        qOK = True

L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpDateMonitorList", qModelshut)
        Resume L0

    End Sub

    ' ===============================================================================
    '  Update well properties
    ' ===============================================================================
    Public Sub UpdateWellNames(ByRef zItem As String, ByRef zLgr As String, ByRef zIHeel As String, ByRef zJHeel As String, ByRef zGroup As String, _
                               ByRef zRefDepth As String, ByRef zPhase As String, ByRef zStatus As String, ByRef qXFlow As Boolean)
        On Error GoTo Err_Renamed

        Dim zItem1 As String
        Dim zItem2 As String
        Dim zLgrRef As String
        Dim I As Integer
        Dim K As Integer
        Dim nCount As Integer
        Dim qOK As Boolean
        Dim qWell As Boolean

        K = 0
        qWell = False

        zItem1 = ""
        zItem2 = ""
        zLgrRef = ""
        zItem2 = zItem

        If (nWellNames_G > 0) Then
            For I = 1 To nWellNames_G Step 1
                zItem1 = CStr(vWellData_AG(0, I - 1))
                zLgrRef = CStr(vWellData_AG(2, I - 1))
                ' A row matches only when both its name (column 0) and column 2 equal the given
                ' values, so the same name with a different zLgr gets a separate row.
                If (zItem1 = zItem2 And zLgr = zLgrRef) Then
                    qWell = True
                    K = I
                    If (CObj(zGroup) = vWellData_AG(5, K - 1) And zPhase = vWellData_AG(7, K - 1)) Then

                    End If
                    Exit For
                End If
            Next I
        End If

        ' An existing row has columns 3 to 7, 11 and 18 overwritten; columns 0 to 2 and the rest
        ' keep their values.
        If (qWell) Then
            vWellData_AG(3, K - 1) = zIHeel
            vWellData_AG(4, K - 1) = zJHeel
            vWellData_AG(11, K - 1) = qXFlow
            vWellData_AG(5, K - 1) = zGroup
            vWellData_AG(6, K - 1) = zRefDepth
            vWellData_AG(7, K - 1) = zPhase
            vWellData_AG(18, K - 1) = zStatus
        Else

            ' A new row is written at index nWellNames_G after CheckNumberWells is given the new
            ' count; column 1 starts empty, so UpdatePerfStatus skips this well until something
            ' sets it.
            nCount = nWellNames_G + 1
            CheckNumberWells(nCount, qOK)

            vWellData_AG(0, nCount - 1) = zItem2
            vWellData_AG(1, nCount - 1) = ("")
            vWellData_AG(2, nCount - 1) = zLgr
            vWellData_AG(3, nCount - 1) = zIHeel
            vWellData_AG(4, nCount - 1) = zJHeel
            vWellData_AG(11, nCount - 1) = qXFlow
            vWellData_AG(5, nCount - 1) = zGroup
            vWellData_AG(6, nCount - 1) = zRefDepth
            vWellData_AG(7, nCount - 1) = zPhase
            vWellData_AG(18, nCount - 1) = zStatus
            vWellData_AG(25, nCount - 1) = ("")
            ' The count is raised last, so an error while filling the row leaves the well count as
            ' it was.
            nWellNames_G = nCount
        End If


L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateWellNames", qOK)
        Resume L0

    End Sub

    Public Sub checkwellstatus(ByRef zWell As String, ByRef qModelshut As Boolean)
        On Error GoTo Err_Renamed

        Dim Err_Renamed As Boolean
        Dim I As Integer
        Dim K As Integer
        Dim nCount As Integer
        Dim qWell As Boolean
        Dim qShut As Boolean
        Dim zWells As String
        Dim zStatus As String

        zWells = ""

        K = 0
        qWell = False
        nCount = nWellNames_G

        ' When no row's column 0 equals zWell, qModelshut keeps the caller's value.
        If (nCount > 0) Then
            For I = 1 To nCount Step 1
                zWells = CStr(vWellData_AG(0, I - 1))

                If (zWells = zWell) Then
                    qWell = True
                    K = I
                    zStatus = CStr(vWellData_AG(18, I - 1))
                    qShut = CBool(vWellData_AG(11, I - 1))
                    ' True only when column 18 contains "ST" and column 11 is True; for example
                    ' "STOP" with True gives True, while "SHUT" gives False because it lacks "ST".
                    If ((InStr(1, zStatus, "ST") > 0) And qShut) Then
                        qModelshut = True
                    Else
                        qModelshut = False
                    End If
                    Exit For
                End If

            Next I
        End If

L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - checkwellstatus", Err_Renamed)
        Resume L0

    End Sub

    Public Sub checkwellCtrlMode(ByRef zWell As String, ByRef zCtrlMode As String, ByRef qMode As Boolean)
        On Error GoTo Err_Renamed

        Dim Err_Renamed As Boolean
        Dim I As Integer
        Dim K As Integer
        Dim nCount As Integer
        Dim qWell As Boolean
        Dim zWells As String
        Dim zMode As String

        zWells = ""

        K = 0
        qWell = False
        nCount = nWellNames_G

        If (nCount > 0) Then
            For I = 1 To nCount Step 1
                zWells = CStr(vWellData_AG(0, I - 1))

                If (zWells = zWell) Then
                    qWell = True
                    K = I
                    zMode = CStr(vWellData_AG(26, I - 1))
                    ' True only when column 26 contains "RE" and differs from zCtrlMode; a stored
                    ' "RESV" gives True against "ORAT" and False against "RESV". If zWell has no
                    ' row, qMode keeps the caller's value.
                    If ((InStr(1, zMode, "RE") > 0) And (zMode <> zCtrlMode)) Then
                        qMode = True
                    Else
                        qMode = False
                    End If
                    Exit For
                End If

            Next I
        End If


L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - checkwellCtrlMode", Err_Renamed)
        Resume L0

    End Sub

    Public Sub SearchPerfOrderingOption(ByRef iPos As Integer, ByRef qOKL As Boolean)
        Dim I As Integer
        Dim J As Integer
        Dim J0 As Integer
        Dim J1 As Integer
        Dim K As Integer
        Dim K0 As Integer
        Dim K1 As Integer
        Dim nL As Integer
        Dim qOption As Boolean
        Dim zNewLine As String
        Dim zStr As String

        zStr = ""
        ' K0 and K1 come from column 7 of iSections_AG (rows 2 and 3) and bound the keyword
        ' search; zKeyWords_AG is read 1-based here, at J-1.
        K0 = EclipseDictionaryGlobals.iSections_AG(2, 7)
        K1 = EclipseDictionaryGlobals.iSections_AG(3, 7)

        ' J0 ends on the nearest "DATES" at or before iPos, or on K0 if there is none; J1 scans
        ' forward the same way to the nearest "DATES" or K1. Example: iPos 50 with DATES at 42 and
        ' 57 gives J0 = 42 and J1 = 57.
        For J = iPos To K0 Step -1
            zStr = EclipseDictionaryGlobals.zKeyWords_AG(J - 1)
            If (zStr = "DATES") Then
                J0 = J
                Exit For
            End If
            J0 = J


        Next J

        For J = iPos To K1 Step 1
            zStr = EclipseDictionaryGlobals.zKeyWords_AG(J - 1)
            If (zStr = "DATES") Then
                J1 = J
                Exit For
            End If
            J1 = J
        Next J

        For I = J0 To J1
            zStr = EclipseDictionaryGlobals.zKeyWords_AG(I - 1)
            If (zStr = "COMPORD") Then

            End If
        Next I

        Exit Sub

Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - SearchPerfOrderingOption", qOKL)
        Resume L2
L2:

    End Sub


    Private Function validWellProperty(ByRef iProp As Integer) As Boolean
        On Error GoTo Err_Renamed
        Dim Err_Renamed As Boolean
        Dim I As Integer

        validWellProperty = False

        ' Accepts 1 to 27, so a valid iProp - 1 addresses vWellData_AG columns 0 to 26.
        If (iProp > 0) Then

            If (iProp <= 27) Then
                validWellProperty = True
            End If
        End If

L0:
        Exit Function
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - validWellProperty", Err_Renamed)
        Resume L0

    End Function


    Private Sub UpdateWellProperty(ByRef zWell As String, ByRef zValue As String, ByRef iProp As Integer, ByRef qOK As Boolean)
        ' qOK starts False and is set True on any normal finish, including an out-of-range iProp,
        ' so True means no error occurred, not that a value was written.
        qOK = False
        On Error GoTo Err_Renamed

        Dim I As Integer
        Dim K As Integer
        Dim qFound As Boolean
        Dim qModelshut As Boolean
        Dim zWellName As String
        Dim zNewWell As String
        Dim zRefWell As String

        zNewWell = ""
        zWellName = ""
        zRefWell = ""

        If (Not (validWellProperty(iProp))) Then GoTo L_99

        ' Every well whose reference name equals the root gets zValue in column iProp - 1; this
        ' scan never stops early.
        Call getNameRoot(zWell, zWellName, K, qFound)
        For I = 1 To nWellNames_G
            Call getWellNames(I, qFound, K, zNewWell, zRefWell, qModelshut)
            If (zRefWell = zWellName) Then
                vWellData_AG(iProp - 1, I - 1) = zValue

            End If
        Next I

L_99:
        qOK = True


L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateWellProperty", qModelshut)
        Resume L0

    End Sub

    Private Sub RestorePreviousValue(ByRef zWell As String, ByRef zValue As String, ByRef iProp As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim I As Integer
        Dim K As Integer
        Dim qFound As Boolean
        Dim qModelshut As Boolean
        Dim zWellName As String
        Dim zNewWell As String
        Dim zRefWell As String

        zNewWell = ""
        zWellName = ""
        zRefWell = ""

        If (Not (validWellProperty(iProp))) Then GoTo L_99

        Call getNameRoot(zWell, zWellName, K, qFound)
        For I = 1 To nWellNames_G
            Call getWellNames(I, qFound, K, zNewWell, zRefWell, qModelshut)
            If (zRefWell = zWellName) Then
                ' With several matching wells the last one's value is returned; with none, zValue
                ' keeps what the caller passed.
                zValue = CStr(vWellData_AG(iProp - 1, I - 1))

            End If
        Next I

L_99:
        qOK = True


L0:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - RestorePreviousValue", qModelshut)
        Resume L0

    End Sub


End Module
