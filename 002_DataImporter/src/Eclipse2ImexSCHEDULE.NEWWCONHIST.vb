Option Strict Off
Option Explicit On

Imports DataImporter.PEBI
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Works on the keyword at iPos, whose line range comes from getEclipseKeywordLimits. nTrans
    ''' and nTransKey are handed on to the flagging and comment routines, and qComments is passed
    ''' through to TransLateCommentsToImex.
    ''' </summary>
    Public Sub TransLateEclipseKeyNEWWCONHIST(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        ' qOK is set True only after all lines are done, so the error path returns it as False.
        qOK = False
        On Error GoTo Err_Renamed

        Dim zLine As String = ""
        Dim zLine1 As String
        Dim zKeyWord As String = ""
        Dim zWrk As String = ""
        Dim zWrk0 As String = ""
        Dim zWrk1 As String = ""
        Dim zWrk2 As String = ""
        Dim zWrk3 As String = ""
        Dim zWrk4 As String = ""
        Dim zWrk5 As String = ""
        Dim zWrk6 As String = ""
        Dim zWrk7 As String = ""
        ' Slot 0 is the well type, slot 1 is empty and slot 2 holds the status text; the whole
        ' array goes to UpdateOperateList.
        Dim zWrkArray(2) As String
        Dim zArray(10) As String
        Dim zArray_In(10) As String
        Dim zArrayI(10) As String
        Dim zWellState As String = ""
        Dim zWrk00 As String = ""
        Dim zWrk_Well As String = ""
        Dim zWrk_Well0 As String = ""
        Dim zWrk_Well1 As String = ""
        Dim zWrk_Well2 As String = ""
        Dim zWrk_Well3 As String = ""
        Dim zWrkWellName As String = ""
        Dim zWrkLine(3) As String
        ' Holds the constraint lines built for one matched well; the rate-mode path fills four of
        ' them: three maximums plus the *OPERATE-HIST line.
        Dim zOperateList(14) As String
        ' Starts with one empty slot and nSkipWell at 0, then grows by ReDim Preserve. Being
        ' local, it lasts across all lines of this keyword block but not across calls.
        Dim zSkipWell(0) As String
        ' Row 0 holds the well name and row 1 holds the text "oil gas water" of unit-converted
        ' rates; the last dimension grows one entry per new well.
        Dim zAlter(1, 0) As String
        ' Row 0 holds the well name, row 2 the IMEX target keyword and row 3 the target value; row
        ' 1 is not written here.
        Dim zTarget(3, 0) As String

        ' Indices 3 to 9 line up with iChar values 4 to 10, so entries are always read as
        ' zOPERATE(iChar - 1).
        Dim zOPERATE(9) As String
        Dim zOPERATEIMEX(9) As String
        Dim qActiveWell As Boolean = True
        Dim qAlter As Boolean
        Dim qSkip As Boolean
        Dim zTest As String = ""
        Dim qFirstTimeOpen As Boolean
        Dim qOn As Boolean
        Dim query As Boolean
        Dim qOK1 As Boolean
        Dim bret As Boolean
        Dim bret1 As Boolean
        Dim qNew As Boolean
        Dim zWellState_New As Boolean
        Dim qClose As Boolean = False
        Dim qOpenedWell As Boolean
        Dim qNewWell As Boolean
        Dim qShutWell As Boolean
        Dim qInGroup As Boolean
        Dim qNewGroup As Boolean
        Dim qNewOperate As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim l As Integer
        Dim k As Integer
        Dim ioffset As Integer
        Dim iEndOfLine As Integer
        Dim iEndOfFile As Integer
        Dim iCount As Integer
        Dim iType As Integer
        Dim idummy As Integer
        Dim in_ As Integer
        Dim iWellin As Integer
        Dim iOperateList As Integer = 0
        Dim nSkipWell As Integer = 0
        Dim p As Integer
        Dim qq As Integer
        Dim WMPF          As Integer
        Dim qQuestion As Boolean

        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim w As Double

        Dim v1 As Double
        Dim v2 As Double
        Dim v3 As Double
        Dim v4 As Double
        Dim v5 As Double

        Dim iChar As Integer = 0
        Dim icount1 As Integer = 0
        Dim qPre2003 As Boolean = False
        Dim iWell As Integer = 0
        Dim iFB As Integer = 0

        zOPERATE(3) = "*OPERATE *MAX *STO "
        zOPERATE(4) = "*OPERATE *MAX *STW "
        zOPERATE(5) = "*OPERATE *MAX *STG "
        zOPERATE(6) = "*OPERATE *MAX *STL "
        zOPERATE(7) = "*OPERATE *MAX *BHF "
        zOPERATE(8) = "*OPERATE *MIN *BHP "
        zOPERATE(9) = "*OPERATE *MIN *WHP "

        ' Same indexing as zOPERATE: iChar 4 gives *STO, and iChar 8 (the RE mode) gives *BHF.
        zOPERATEIMEX(3) = "*STO"
        zOPERATEIMEX(4) = "*STW"
        zOPERATEIMEX(5) = "*STG"
        zOPERATEIMEX(6) = "*STL"
        zOPERATEIMEX(7) = "*BHF"
        zOPERATEIMEX(8) = "*BHP"
        zOPERATEIMEX(9) = "*WHP"

        ' Counts of filled entries in zAlter and zTarget, kept for the whole block and used after
        ' the line loop.
        Dim nAlter As Integer = 0
        Dim nTarget As Integer = 0

        ' Eleven slots, matching indices 0 to 10 of zArray and zArray_In.
        Const nArray As Integer = 11

        ' Fallback values handed to upDateArguments; a position is also treated as user-given when
        ' its token differs from these strings.
        zArray_In(0) = "*"
        zArray_In(1) = "'OPEN'"
        zArray_In(2) = " "
        zArray_In(3) = "0.0"
        zArray_In(4) = "0.0"
        zArray_In(5) = "0.0"
        zArray_In(6) = "0"
        zArray_In(7) = "0"
        zArray_In(8) = "0.0"
        zArray_In(9) = "0.0"
        zArray_In(10) = "0.0"

        '  code for NEWWCONHIST keyword 

        getEclipseKeywordLimits(iPos, iEndOfLine, iEndOfFile, iCount, iType, qSkip)

        ' The keyword is flagged before the iType test, so it is marked translated even when no
        ' data lines are processed.
        FlagKeywordAsTransLated(iPos, iEndOfLine, nTrans, nTransKey, qSkip)

        ' A positive iType from getEclipseKeywordLimits is needed before any data line is read.
        If iType > 0 Then

            ' i is a 1-based line index over the range set by getEclipseKeywordLimits, hence
            ' zEclipse_AG(i - 1).
            For i = iEndOfFile To iCount
                zWrk0 = zEclipse_AG(i - 1)
                ' The mode flags are reset per line; exactly one of qFirstTimeOpen, qOn,
                ' qQuestion, query or qAlter is set by the mode chain below, and they decide the
                ' operate and target branches.
                qOK1 = False
                qAlter = False
                query = False
                qFirstTimeOpen = False
                qOn = False
                qQuestion = False
                If Not String.IsNullOrEmpty(zWrk0) Then
                    If checkIfCommentLine(zWrk0) Then
                        TransLateCommentsToImex(qComments, i + 1, i, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qSkip)
                    Else
                        ' Splits the line into zArrayI and sets in_ to the token count; a line
                        ' giving no tokens is only flagged as translated.
                        getEclipseData.processEclipseArgumentLine(zWrk0, zArrayI, in_, qSkip)
                        If in_ > 0 Then
                            upDateArguments(zArrayI, in_, zArray_In, nArray, zArray, qSkip)
                            zWrk_Well = zArray(0)
                            ' A True result makes the well a new local well and sets qNewPerf_G.
                            qNew = UpdateWellTypes(zWrk_Well, "PROD")
                            zWrkArray(0) = "*PRODUCER "
                            zWrkArray(1) = ""
                            If qNew Then
                                UpdateLocalWellList(zWrk_Well, zWellList_AG, iWellList_AG, nWellList_G)
                                qNewPerf_G = True
                            End If

                            ' Reads the first two and three characters of the status. "SHUT" gives
                            ' "SH" and "SHU", "STOP" gives "ST" and "STO", "OPEN" gives "OP" and
                            ' "OPE", and the default "'OPEN'" gives "'O". The status needs at
                            ' least three characters.
                            zWrk1 = zArray(1).Substring(0, 2).Trim
                            zWrk2 = zArray(1).Substring(0, 3).Trim

                            ' The tests run in order SH, ST, O; if none match, zWrkArray(2) keeps
                            ' the value it already held.
                            If InStr(1, zWrk2, "SH") > 0 Then
                                zWrkArray(2) = "*SHUTIN "
                            ElseIf InStr(1, zWrk2, "ST") > 0 Then
                                ' A stopped well is plain *SHUTIN when checkwellstatus reports it
                                ' closed. Otherwise it gets a *MODELSHUT ... *ON line followed by
                                ' *SHUTIN. The same two-way rule is repeated wherever a well is
                                ' shut below.
                                checkwellstatus(zWrk_Well, qClose)
                                If qClose Then
                                    zWrkArray(2) = "*SHUTIN "
                                Else
                                    zWrkArray(2) = "*MODELSHUT " & setWellName(zWrk_Well) & " *ON" _
                                                   & Environment.NewLine & "*SHUTIN "
                                End If
                            ElseIf InStr(1, zWrk1, "O") > 0 Then
                                zWrkArray(2) = "*OPEN "
                            End If
                            ' Records the status chosen above; it may be replaced again if the
                            ' primary target turns out to be zero.
                            UpdateWellState(zWrk_Well, zWrkArray(2), qSkip)

                            ' With the global override, the control code comes from
                            ' zWHISTCTLMode_G, but the BHP test still reads the record's own mode
                            ' in zArray(2).
                            If qWHISTCTLOverride_G Then
                                zWrk3 = zWHISTCTLMode_G ' overriding control mode
                                zWrk1 = zWrk3.Substring(0, 2).Trim
                                If CStr(zArray(2)) = "BHP" Then
                                    zWrk_Well2 = ""
                                Else
                                    zWrk_Well2 = Left(zWrk3, 4).Trim
                                End If
                            Else
                                ' zWrk1 is the two-letter code tested by the mode chain, and
                                ' zWrk_Well2 is the four-letter form used only for the GRA test.
                                zWrk1 = zArray(2).Substring(0, 2).Trim
                                If CStr(zArray(2)) = "BHP" Then
                                    zWrk_Well2 = ""
                                Else
                                    zWrk_Well2 = Left(zArray(2), 4).Trim
                                End If
                            End If

                            iChar = 0

                            ' Option Strict Off lets the string convert implicitly. The value is
                            ' then replaced by the oil rate converted with zUnits_G when it is
                            ' numeric, and water and gas follow the same pattern.
                            x = zArray(3)
                            If IsNumeric(zArray(3)) Then
                                w = CDbl(zArray(3))
                                x = convertValue("ORAT", "", zUnits_G, w)
                            End If
                            y = zArray(4)
                            If IsNumeric(zArray(4)) Then
                                w = CDbl(zArray(4))
                                y = convertValue("WRAT", "", zUnits_G, w)
                            End If
                            z = zArray(5)
                            If IsNumeric(zArray(5)) Then
                                w = CDbl(zArray(5))
                                z = convertValue("GRAT", "", zUnits_G, w)
                            End If
                            ' w is the liquid sum of the raw, unconverted oil and water fields,
                            ' and a zero or negative field adds nothing. For example, oil 100 and
                            ' water 50 give 150.
                            w = 0.0#
                            If CDbl(zArray(3)) > 0.0# Then
                                w = w + CDbl(zArray(3))
                            End If
                            If CDbl(zArray(4)) > 0.0# Then
                                w = w + CDbl(zArray(4))
                            End If
                            ' v1 adds the raw gas field as well. Oil 100, water 50 and gas 2000
                            ' give 2150, which is the RE-mode target.
                            v1 = 0.0#
                            If CDbl(zArray(3)) > 0.0# Then
                                v1 = v1 + CDbl(zArray(3))
                            End If
                            If CDbl(zArray(4)) > 0.0# Then
                                v1 = v1 + CDbl(zArray(4))
                            End If
                            If CDbl(zArray(5)) > 0.0# Then
                                v1 = v1 + CDbl(zArray(5))
                            End If

                            ' Raw value of field 7, kept unconverted for history row 5.
                            v2 = 0.0#
                            If IsNumeric(zArray(7)) Then

                                v2 = CDbl(zArray(7))
                            End If
                            ' A nonzero numeric field 7 is converted as a gas rate and appended to
                            ' the shared zWellListOutput and zGasLiftValue strings, so names and
                            ' values stay in matching order.
                            If IsNumeric(zArray(7)) Then
                                If CDbl(zArray(7)) <> 0.0# Then
                                    v3 = CDbl(zArray(7))
                                    v3 = convertValue("GRAT", "", zUnits_G, v3)
                                    zWellListOutput = zWellListOutput & setWellName(zArray(0)) & " "
                                    zGasLiftValue = zGasLiftValue & " " & v3.ToString
                                End If
                            End If

                            ' Field 9 becomes v4 (BHP mode and history row 6), and field 8 below
                            ' becomes v5 (THP mode); both are converted as pressures.
                            v4 = 0.0#
                            If IsNumeric(zArray(9)) Then
                                v4 = CDbl(zArray(9))
                                v4 = convertValue("PRES", "", zUnits_G, v4)
                            End If

                            v5 = 0.0#
                            If IsNumeric(zArray(8)) Then
                                v5 = CDbl(zArray(8))
                                v5 = convertValue("PRES", "", zUnits_G, v5)
                            End If
                            '   code to manipulate the test arguments

                            If InStr(1, zWrk1, "O") > 0 Then
                                ' The mode chain tests the two-letter code in order, so the first
                                ' match wins. ORAT→"OR"→iChar 4, WRAT→"WR"→5, GRAT matches through
                                ' zWrk_Well2 "GRAT"→6, LRAT→"LR"→7, RESV→"RE"→8, BHP→"BH"→9, and
                                ' THP→"TH"→10. A zero shows as "0.000" except in the L and RE
                                ' branches.
                                iChar = 4
                                zWrk00 = x.ToString
                                qFirstTimeOpen = True
                                If zWrk00 = "0" Then
                                    zWrk00 = "0.000"
                                End If
                            ElseIf InStr(1, zWrk1, "W") > 0 Then
                                iChar = 5
                                zWrk00 = y.ToString
                                qOn = True
                                If zWrk00 = "0" Then
                                    zWrk00 = "0.000"
                                End If
                            ElseIf InStr(1, zWrk_Well2, "GRA") > 0 Then
                                iChar = 6
                                zWrk00 = z.ToString
                                qQuestion = True
                                If zWrk00 = "0" Then
                                    zWrk00 = "0.000"
                                End If
                            ElseIf InStr(1, zWrk1, "L") > 0 Then
                                iChar = 7
                                zWrk00 = w.ToString
                                query = True
                            ElseIf InStr(1, zWrk1, "RE") > 0 Then
                                iChar = 8
                                zWrk00 = v1.ToString
                                qAlter = True
                            ElseIf InStr(1, zWrk1, "B") > 0 Then
                                iChar = 9
                                zWrk00 = v4.ToString
                                If zWrk00 = "0" Then
                                    zWrk00 = "0.000"
                                End If
                            ElseIf InStr(1, zWrk1, "T") > 0 Then
                                iChar = 10
                                zWrk00 = v5.ToString
                                If zWrk00 = "0" Then
                                    zWrk00 = "0.000"
                                End If
                            End If
                            ' Stores the two-letter control code for the well.
                            UpdateWellControlMode(zWrk_Well, zWrk1, qSkip)

                            ' A zero primary target on an open well shuts it with the same closed
                            ' and model-shut rule; CDbl reads "0.000" as zero.
                            If CDbl(zWrk00) = 0.0# And zWrkArray(2) = "*OPEN " Then
                                checkwellstatus(zWrk_Well, qClose)
                                If qClose Then
                                    zWrkArray(2) = "*SHUTIN "
                                Else
                                    zWrkArray(2) = "*MODELSHUT " & setWellName(zWrk_Well) & " *ON" _
                                                   & Environment.NewLine & "*SHUTIN "
                                End If
                                UpdateWellState(zWrk_Well, zWrkArray(2), qSkip)
                            End If

                            ' These four parts (well, status, IMEX target keyword and value) are
                            ' what UpdateGroupWellDefinition receives.
                            zWrkLine(0) = zWrk_Well
                            zWrkLine(1) = zWrkArray(2)
                            ' iChar must be 4 to 10 here; for example BHP mode gives iChar 9 and
                            ' "*BHP".
                            zWrkLine(2) = zOPERATEIMEX(iChar - 1)
                            zWrkLine(3) = zWrk00

                            '   update VFPPROD table if present

                            iWellin = 0
                            ' The VFPPROD index is taken only when more than six tokens were read
                            ' and field 6 is numeric. CheckVFPINDEX returns text, which CInt turns
                            ' into the table index.
                            If in_ > 6 Then
                                If IsNumeric(zArray(6)) Then
                                    zTest = CheckVFPINDEX("VFPPROD", zArray(6))
                                    iWellin = CInt(zTest)
                                End If
                            End If
                            If iWellin = 0 Then
                                zTest = CStr(iWellin)
                                RestorePreviousValue(zArray(0), zTest, 23, qSkip)
                                iWellin = CInt(zTest)
                            End If

                            ' Every registered well whose root name equals the root of the
                            ' record's name gets the same line, so one record can update several
                            ' wells.
                            If nWellNames_G > 0 Then
                                bret = WellNameRoot(zWrk_Well, zWrk_Well1, iFB)
                                For iWell = 1 To nWellNames_G
                                    iOperateList = 0
                                    getWellNames(iWell, bret, iFB, zWrk_Well3, zWrk_Well0, qSkip)
                                    If zWrk_Well1 = zWrk_Well0 Then
                                        zArray(0) = zWrk_Well3
                                        zWrkLine(0) = zWrk_Well3
                                        ' Sets qOpenedWell, qNewWell, qShutWell, qInGroup and
                                        ' qActiveWell for this well, and these flags pick the
                                        ' branches below.
                                        UpdateGroupWellDefinition(zWrkLine, zWCONHISTWellList_AG, nWCONHISTWellList_G,
                                                          CInt(iWellin.ToString), qOpenedWell, qNewWell, qShutWell, qInGroup, qActiveWell)
                                        ' A well already handled earlier in this keyword block
                                        ' counts as opened, so it goes through the operate-list
                                        ' path again.
                                        If nSkipWell > 0 Then
                                            For k = 1 To nSkipWell
                                                If zWrk_Well3 = zSkipWell(k - 1) Then
                                                    qOpenedWell = True
                                                End If
                                            Next k
                                        End If
                                        ' qClose holds the result of the most recent
                                        ' checkwellstatus call. A model-shut-on status is queued
                                        ' for reopening only for wells not opened, not grouped and
                                        ' not closed.
                                        If Not qOpenedWell And Not qInGroup And Not qClose Then
                                            If InStr(1, zWrkArray(2), "MODEL") > 0 And InStr(1, zWrkArray(2), "ON") > 0 Then
                                                zTest = zWrkArray(2) & setWellName(zWrk_Well)
                                                UpdateOpenList(zTest, qSkip)
                                            End If
                                        End If
                                        '   update skip well list
                                        If qOpenedWell Or Not qNewWell Or Not qActiveWell Then
                                            ' Adds the well to the block's skip list; a well seen
                                            ' again is added once more.
                                            nSkipWell = nSkipWell + 1
                                            ReDim Preserve zSkipWell(nSkipWell - 1)
                                            zSkipWell(nSkipWell - 1) = zWrk_Well3
                                            qNewGroup = True
                                            qNewOperate = True
                                            '   code for OPERATE or SHUT etc keywords
                                            If qAlter Or query Or qFirstTimeOpen Or qOn Or qQuestion Then
                                                ' Rate-history modes get three maximums built from
                                                ' converted oil, water and gas. For example, x=100,
                                                ' y=50 and z=2000 give "*OPERATE *MAX *STO 100",
                                                ' "... *STW 50" and "... *STG 2000". iChar is set to
                                                ' 0 so the single-constraint step is skipped.
                                                iChar = 0
                                                For j = 4 To 6
                                                    iOperateList = iOperateList + 1
                                                    If j = 4 Then
                                                        zOperateList(iOperateList - 1) = zOPERATE(j - 1) & x.ToString
                                                    ElseIf j = 5 Then
                                                        zOperateList(iOperateList - 1) = zOPERATE(j - 1) & y.ToString
                                                    Else
                                                        zOperateList(iOperateList - 1) = zOPERATE(j - 1) & z.ToString
                                                    End If
                                                Next j
                                                qNewOperate = False
                                            End If
                                            '   addition arguments to well constraints
                                            If iChar <> 0 Then
                                                ' The BHP and THP modes reach this step and add one
                                                ' constraint. For example, BHP 150 gives "*OPERATE
                                                ' *MIN *BHP 150".
                                                iOperateList = iOperateList + 1
                                                ' A target that is not positive shuts an open well.
                                                ' The changed status reaches the output only through
                                                ' zWrkArray in the UpdateOperateList calls, because
                                                ' UpdateWellState is not called here.
                                                If Val(zWrk00) > 0 Then
                                                    qNewGroup = False
                                                Else
                                                    If zWrkArray(2) = "*OPEN " Then
                                                        checkwellstatus(zWrk_Well, qClose)
                                                        If qClose Then
                                                            zWrkArray(2) = "*SHUTIN "
                                                        Else
                                                            zWrkArray(2) = "*MODELSHUT " & setWellName(zWrk_Well) & " *ON" _
                                                                           & Environment.NewLine & "*SHUTIN "
                                                        End If
                                                    End If
                                                End If
                                                zOperateList(iOperateList - 1) = zOPERATE(iChar - 1) & zWrk00
                                                qNewOperate = False
                                            End If
                                            '   write out additional remaining pre-gaslift data

                                            If qNewOperate Then
                                                If in_ > 7 Then
                                                    qq = 8
                                                Else
                                                    qq = in_
                                                End If
                                                For j = 4 To qq
                                                    If j = iChar Then Continue For
                                                    If IsNumeric(zArrayI(j - 1)) Then
                                                        If zArrayI(j - 1) <> zArray_In(j - 1) Then
                                                            If Val(zArray(j - 1)) > 0.0# Then
                                                                qNewGroup = False
                                                            End If
                                                            iOperateList = iOperateList + 1
                                                            zOperateList(iOperateList - 1) = zOPERATE(j - 1) & zArray(j - 1)
                                                            qNewOperate = False

                                                            Exit For

                                                        End If
                                                    End If
                                                Next j
                                            End If


                                            If iOperateList = 0 Or in_ > 10 Then
                                                qq = 10
                                            Else
                                                qq = in_
                                            End If

                                            If qNewOperate Then
                                                If qq > 9 Then
                                                    If IsNumeric(zArrayI(9)) = False Then
                                                        qq = 9
                                                    End If
                                                End If
                                                For j = qq To qq
                                                    If j = iChar Then Continue For
                                                    If iOperateList = 0 And qNewGroup Then qNewGroup = False
                                                    iOperateList = iOperateList + 1
                                                    If j = 10 Then
                                                        zOperateList(iOperateList - 1) = zOPERATE(8) & v4.ToString
                                                    Else
                                                        zOperateList(iOperateList - 1) = zOPERATE(9) & v5.ToString
                                                    End If

                                                Next j
                                            End If

                                            ' The active-well name from the same index iWell goes
                                            ' into the quoted well name of the history line.
                                            zWrkWellName = getActiveWellName(iWell)

                                            ' Adds one *OPERATE-HIST line whose keyword follows
                                            ' the mode: RE→*RSV, L→*STL, O→*STO, W→*STW, GRA→*STG;
                                            ' the BHP and THP modes add none.
                                            If qAlter Then
                                                iOperateList = iOperateList + 1
                                                zOperateList(iOperateList - 1) = "*OPERATE-HIST '" & zWrkWellName & "' *RSV"

                                            ElseIf query Then
                                                iOperateList = iOperateList + 1
                                                zOperateList(iOperateList - 1) = "*OPERATE-HIST '" & zWrkWellName & "' *STL"
                                            ElseIf qFirstTimeOpen Then
                                                iOperateList = iOperateList + 1
                                                zOperateList(iOperateList - 1) = "*OPERATE-HIST '" & zWrkWellName & "' *STO"
                                            ElseIf qOn Then
                                                iOperateList = iOperateList + 1
                                                zOperateList(iOperateList - 1) = "*OPERATE-HIST '" & zWrkWellName & "' *STW"
                                            ElseIf qQuestion Then
                                                iOperateList = iOperateList + 1
                                                zOperateList(iOperateList - 1) = "*OPERATE-HIST '" & zWrkWellName & "' *STG"
                                            End If

                                            ' Called once for the well before any entry of this
                                            ' line's list is passed on.
                                            ResetOperateList(zArray(0), qSkip, -99999)

                                            ' Entries go out in list order, and only the first is
                                            ' passed with zWellState_New True.
                                            For j = 1 To iOperateList
                                                If j = 1 Then
                                                    zWellState_New = True
                                                    UpdateOperateList(zWrkArray, zWellState_New, zArray(0), zOperateList(j - 1), qSkip)
                                                Else
                                                    zWellState_New = False
                                                    '   code for OPERATE or SHUT etc keywords
                                                    UpdateOperateList(zWrkArray, zWellState_New, zArray(0), zOperateList(j - 1), qSkip)
                                                End If
                                            Next j
                                        End If
                                        '   update target list
                                        If Not qOpenedWell And qNewWell Then
                                            ' New wells that were not opened collect targets; an
                                            ' entry is keyed by well name, so a later line for the
                                            ' same well overwrites the earlier values.
                                            qOK1 = False
                                            If qAlter Or query Or qFirstTimeOpen Or qOn Or qQuestion Then
                                                If nAlter > 0 Then
                                                    For j = 1 To nAlter
                                                        If zWrk_Well3 = zAlter(0, j - 1) Then
                                                            zAlter(0, j - 1) = zWrk_Well3
                                                            ' The text order is oil, gas, water; for example,
                                                            ' x=100, z=2000 and y=50 give "100 2000 50".
                                                            zAlter(1, j - 1) = x.ToString + " " + z.ToString + " " + y.ToString
                                                            qOK1 = True
                                                            Exit For

                                                        End If
                                                    Next j
                                                End If
                                                If qOK1 = False Then
                                                    nAlter = nAlter + 1
                                                    ReDim Preserve zAlter(1, nAlter - 1)
                                                    zAlter(0, nAlter - 1) = zWrk_Well3
                                                    zAlter(1, nAlter - 1) = x.ToString + " " + z.ToString + " " + y.ToString
                                                End If
                                            Else
                                                If nTarget > 0 Then
                                                    For j = 1 To nTarget
                                                        ' For non-rate modes the target keyword and value
                                                        ' are replaced in place when the well already has an
                                                        ' entry.
                                                        If zWrk_Well3 = zTarget(0, j - 1) Then
                                                            zTarget(0, j - 1) = zWrk_Well3
                                                            zTarget(2, j - 1) = zOPERATEIMEX(iChar - 1)
                                                            zTarget(3, j - 1) = zWrk00
                                                            qOK1 = True
                                                            Exit For
                                                        End If
                                                    Next j
                                                End If
                                                ' Otherwise the last dimension grows by one and the
                                                ' new well's keyword and value are appended.
                                                If qOK1 = False Then
                                                    nTarget = nTarget + 1
                                                    ReDim Preserve zTarget(3, nTarget - 1)
                                                    zTarget(0, nTarget - 1) = zWrk_Well3
                                                    zTarget(2, nTarget - 1) = zOPERATEIMEX(iChar - 1)
                                                    zTarget(3, nTarget - 1) = zWrk00
                                                End If
                                            End If
                                        End If

                                    End If
                                Next iWell
                            End If
                            ' Stores the VFP index under property 23 for the name now in
                            ' zArray(0).
                            UpdateWellProperty(zArray(0), iWellin.ToString, 23, qSkip)
                        End If
                        If in_ > 0 Then
                            ' The second pass finds the matching wells again and appends this
                            ' line's data to each matched well's history record.
                            getNameRoot(zWrk_Well, zWrk_Well1, iFB, bret)
                            For iWell = 1 To nWellNames_G
                                getWellNames(iWell, bret, iFB, zWrk_Well, zWrk_Well0, qSkip)
                                If zWrk_Well0 = zWrk_Well1 Then

                                    ' With no history records there is nothing to append, so the
                                    ' well loop ends.
                                    If iFHF_G = 0 Then Exit For
                                    For k = 1 To iFHF_G

                                        If xFHF_AG(k - 1).zName = zWrk_Well Then
                                            Exit For
                                        End If
                                    Next k

                                    ' Capacity grows when the next index passes the upper bound.
                                    ' With UBound 19 and iTimeRates 20, ioffset becomes 29 and the
                                    ' arrays are resized to indices 0 to 28. Only the last
                                    ' dimension of dTimeRates changes, as ReDim Preserve needs.
                                    If xFHF_AG(k - 1).iTimeRates > UBound(xFHF_AG(k - 1).zTimeRates) Then
                                        ioffset = UBound(xFHF_AG(k - 1).zTimeRates) + 10
                                        ReDim Preserve xFHF_AG(k - 1).zTimeRates(ioffset - 1)
                                        ReDim Preserve xFHF_AG(k - 1).dTimeRates(8, ioffset - 1)
                                        ReDim Preserve xFHF_AG(k - 1).dWEFAC(ioffset - 1)
                                    End If
                                    xFHF_AG(k - 1).zName = zWrk_Well
                                    xFHF_AG(k - 1).qUsed = True
                                    ' iTimeRates is the entry count, so the new entry sits at the
                                    ' old count as its index.
                                    ioffset = xFHF_AG(k - 1).iTimeRates + 1
                                    xFHF_AG(k - 1).iTimeRates = ioffset
                                    ' zTimeRates keeps the record's raw mode text, not the
                                    ' override mode.
                                    xFHF_AG(k - 1).zTimeRates(ioffset - 1) = zArray(2)
                                    ' Rows 0 to 6 hold the simulation time, the converted oil,
                                    ' water and gas rates, the raw liquid sum w, the raw field 7
                                    ' and the converted field 9 pressure.
                                    xFHF_AG(k - 1).dTimeRates(0, ioffset - 1) = dCurrSimulTime_G
                                    xFHF_AG(k - 1).dTimeRates(1, ioffset - 1) = x
                                    xFHF_AG(k - 1).dTimeRates(2, ioffset - 1) = y
                                    xFHF_AG(k - 1).dTimeRates(3, ioffset - 1) = z
                                    xFHF_AG(k - 1).dTimeRates(4, ioffset - 1) = w
                                    xFHF_AG(k - 1).dTimeRates(5, ioffset - 1) = v2
                                    xFHF_AG(k - 1).dTimeRates(6, ioffset - 1) = v4
                                    ' Row 7 is filled only when an eleventh numeric token exists;
                                    ' otherwise the slot is left unchanged.
                                    If in_ > 10 Then
                                        If IsNumeric(zArray(10)) Then
                                            xFHF_AG(k - 1).dTimeRates(7, ioffset - 1) = CDbl(zArray(10))
                                        End If
                                    End If
                                End If
                            Next iWell
                        End If
                    End If
                End If
                qNewGroup = False
                ' Every line in the range is flagged, including comment and empty lines.
                FlagLineAsTransLated(i, nTrans, qSkip)
            Next i
            ' The target and rate lists are passed on only once, after all lines, so each well
            ' keeps the values from its last line in the block.
            If nTarget <> 0 Then
                UpdateTargetList(zTarget, nTarget, qSkip)
            End If
            If nAlter <> 0 Then
                UpdateAlterList(zAlter, nAlter, qSkip)
            End If
        End If

        qOK = True
ExitHere:
        Exit Sub

' Logs the error text with the routine name through DataImporterDebug, then leaves by ExitHere
' with qOK still False.
Err_Renamed:
        zTest = "DEBUG"
        zLine1 = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyNEWWCONHIST"
        DataImporterDebug(zTest, zLine1, qSkip)
        Resume ExitHere

    End Sub

End Module
