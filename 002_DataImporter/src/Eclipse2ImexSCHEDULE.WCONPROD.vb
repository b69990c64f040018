' Translates four Eclipse schedule keywords into IMEX data held in shared module-level arrays and
' lists. Each routine follows the same steps. getEclipseKeywordLimits finds the keyword's argument
' line range and FlagKeywordAsTransLated marks the keyword. Each line in that range is then read
' from zEclipse_AG: comment lines go to TransLateCommentsToImex, and other lines are tokenised by
' processEclipseArgumentLine and marked with FlagLineAsTransLated. Producer control rows become a
' well state plus an ordered list of *OPERATE constraints per well, and WPOLYMER rows become
' *INCOMPWL tokens. Separator rows go to UpdateWellSeparator or fill zSeparator_AG. Errors are
' logged and leave qOK False.
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Turns each producer control line into a well state, an ordered constraint list and a table
    ''' property, applied separately to every well the line names. Row fields are 0 well, 1 status,
    ''' 2 control mode, 3 to 7 the *MAX limits labelled in zArgsArray, 8 and 9 the *MIN pressures,
    ''' 10 a table number and 11 a value collected for output. qOK becomes True only when the whole
    ''' keyword runs without a caught error.
    ''' </summary>
    Public Sub TransLateEclipseKeyWCONPROD(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        ' Any runtime error jumps to L1, which logs it and leaves through L0 with qOK still False,
        ' abandoning the remaining lines of this keyword.
        On Error GoTo L1

        Dim n As Integer
        Dim o As Integer
        Dim lWellStartIndex As Integer
        Dim lWellEndIndex As Integer
        Dim lArguStartIndex As Integer
        Dim lArguEndIndex As Integer
        Dim j As Integer
        Dim jArgs As Integer
        Dim jLength As Integer
        Dim kToke As Integer
        Dim iToke As Integer
        Dim jToke As Integer
        Dim kPerfArguEndIndex As Integer
        Dim qOperate As Boolean
        Dim qStatus As Boolean
        Dim dNum As Double
        Dim zArgument As String = ""
        Dim ZPhase As String = ""
        Dim zCategory As String = ""
        Dim zVfp As String = ""
        Dim qWellWarning As Boolean = False
        Dim zwconArgumentsIMEX() As String
        Dim zwconArgumentsAsterisk() As String
        Dim zwconArgumentsDefault() As String
        Dim zwellList() As String
        Dim zwconArgumentsRaw() As String
        Dim zCtrlMode As String = ""
        Dim zArgsArray() As String
        Dim zArguments() As String
        Dim zOperateList() As String
        Dim jalapVfpOp As Integer
        Dim jalapVfp As Integer

        ReDim zwellList(0)
        ReDim zwconArgumentsAsterisk(2)
        ReDim zwconArgumentsIMEX(11)
        ReDim zArguments(11)
        ReDim zwconArgumentsDefault(11)
        ' Holds up to 15 constraint strings for one well; kToke counts the entries in use and is
        ' reset to 0 for each well.
        ReDim zOperateList(14)
        ReDim zArgsArray(9)

        kToke = 0
        ' Entries 3 to 9 are indexed like the argument row, so field k pairs with prefix
        ' zArgsArray(k); entries 0 to 2 are never filled.
        zArgsArray(3) = "*OPERATE *MAX *STO "
        zArgsArray(4) = "*OPERATE *MAX *STW "
        zArgsArray(5) = "*OPERATE *MAX *STG "
        zArgsArray(6) = "*OPERATE *MAX *STL "
        zArgsArray(7) = "*OPERATE *MAX *BHF "
        zArgsArray(8) = "*OPERATE *MIN *BHP "
        zArgsArray(9) = "*OPERATE *MIN *WHP "
        ' Defaults fill fields the line leaves out; 1.0E+20 in fields 3 to 7 is the no-limit value
        ' that the conversion and constraint steps below test for and skip.
        zwconArgumentsDefault(0) = "*"
        zwconArgumentsDefault(1) = "'OPEN'"
        zwconArgumentsDefault(2) = " "
        zwconArgumentsDefault(3) = "1.0E+20"
        zwconArgumentsDefault(4) = "1.0E+20"
        zwconArgumentsDefault(5) = "1.0E+20"
        zwconArgumentsDefault(6) = "1.0E+20"
        zwconArgumentsDefault(7) = "1.0E+20"
        ' Any unit system other than METRIC gets 14.7; the default is numeric, so it is later
        ' converted like a supplied value.
        If zUnits_G = "METRIC" Then
            zwconArgumentsDefault(8) = "1.013"
        ElseIf zUnits_G = "FIELD" Then
            zwconArgumentsDefault(8) = "14.7"
        Else
            zwconArgumentsDefault(8) = "14.7"
        End If
        zwconArgumentsDefault(9) = "0.0"
        zwconArgumentsDefault(10) = "0"
        zwconArgumentsDefault(11) = "0.0"
        ' When lWellEndIndex is not positive the line loop is skipped and only the keyword itself
        ' is flagged.
        getEclipseData.getEclipseKeywordLimits(iPos, lWellStartIndex, lArguStartIndex, lArguEndIndex, lWellEndIndex, qStatus)
        FlagKeywordAsTransLated(iPos, lWellStartIndex, nTrans, nTransKey, qStatus)

        If lWellEndIndex > 0 Then
            For n = lArguStartIndex To lArguEndIndex
                ' zEclipse_AG is zero-based while n counts from 1.
                zArgument = zEclipse_AG(n - 1)
                If Not String.IsNullOrEmpty(zArgument) Then
                    If checkIfCommentLine(zArgument) Then
                        TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStatus)
                    Else
                        ' zArguments receives the tokens and jArgs their count; a line with no
                        ' tokens is skipped but still flagged at the end of the loop.
                        getEclipseData.processEclipseArgumentLine(zArgument, zArguments, jArgs, qStatus)
                        If jArgs > 0 Then
                            jalapVfp = 0
                            kPerfArguEndIndex = 12
                            ' Builds the 12-field row from the tokens and zwconArgumentsDefault;
                            ' jArgs keeps the supplied count and later limits which optional
                            ' constraints are examined.
                            upDateArguments(zArguments, jArgs, zwconArgumentsDefault, kPerfArguEndIndex, zwconArgumentsIMEX, qStatus)
                            ' Expands field 0 into the individual well names in zwellList, jToke
                            ' of them, so the same row is applied to each.
                            Call checkWellList(zwconArgumentsIMEX(0), zwellList, jToke, qOK)
                            ' Snapshot of the unconverted row. Each well restores from it at the
                            ' top of the loop, because the unit conversions below overwrite the
                            ' row in place, and a second well would otherwise get twice-converted
                            ' values.
                            zwconArgumentsRaw = CType(zwconArgumentsIMEX.Clone(), String())
                            For j = 1 To jToke
                                zwconArgumentsRaw.CopyTo(zwconArgumentsIMEX, 0)
                                zwconArgumentsIMEX(0) = zwellList(j - 1)
                                ' UpdateWellTypes is called with "PROD" for this well; a True
                                ' result adds it to the local well list and sets qNewPerf_G.
                                qOperate = UpdateWellTypes(zwconArgumentsIMEX(0), "PROD")
                                If qOperate Then
                                    UpdateLocalWellList(zwconArgumentsIMEX(0), zWellList_AG, iWellList_AG, nWellList_G)
                                    qNewPerf_G = True
                                End If
                                ' Fields 8 and 9 are converted as pressures whenever numeric,
                                ' defaults included; for example the 14.7 default passes through
                                ' convertValue with zUnits_G before use.
                                If (IsNumeric(zwconArgumentsIMEX(8))) Then
                                    dNum = CDbl(zwconArgumentsIMEX(8))
                                    dNum = convertValue("PRES", "", zUnits_G, dNum)
                                    zwconArgumentsIMEX(8) = dNum.ToString
                                End If
                                If (IsNumeric(zwconArgumentsIMEX(9))) Then
                                    dNum = CDbl(zwconArgumentsIMEX(9))
                                    dNum = convertValue("PRES", "", zUnits_G, dNum)
                                    zwconArgumentsIMEX(9) = dNum.ToString
                                End If
                                ' Rate fields are converted only when numeric and not 1.0E+20, so
                                ' the no-limit text stays exact and still matches
                                ' zwconArgumentsDefault in the constraint loop. Field 5 uses GRAT,
                                ' fields 3, 4 and 6 use STO, and field 7 is left as given.
                                If (IsNumeric(zwconArgumentsIMEX(5))) Then
                                    If (CDbl(zwconArgumentsIMEX(5)) <> 1.0E+20) Then
                                        dNum = CDbl(zwconArgumentsIMEX(5))
                                        dNum = convertValue("GRAT", "", zUnits_G, dNum)
                                        zwconArgumentsIMEX(5) = dNum.ToString
                                    End If
                                End If
                                If (IsNumeric(zwconArgumentsIMEX(3))) Then
                                    If (CDbl(zwconArgumentsIMEX(3)) <> 1.0E+20) Then
                                        dNum = CDbl(zwconArgumentsIMEX(3))
                                        dNum = convertValue("STO", "", zUnits_G, dNum)
                                        zwconArgumentsIMEX(3) = dNum.ToString
                                    End If
                                End If
                                If (IsNumeric(zwconArgumentsIMEX(4))) Then
                                    If (CDbl(zwconArgumentsIMEX(4)) <> 1.0E+20) Then
                                        dNum = CDbl(zwconArgumentsIMEX(4))
                                        dNum = convertValue("STO", "", zUnits_G, dNum)
                                        zwconArgumentsIMEX(4) = dNum.ToString
                                    End If
                                End If
                                If (IsNumeric(zwconArgumentsIMEX(6))) Then
                                    If (CDbl(zwconArgumentsIMEX(6)) <> 1.0E+20) Then
                                        dNum = CDbl(zwconArgumentsIMEX(6))
                                        dNum = convertValue("STO", "", zUnits_G, dNum)
                                        zwconArgumentsIMEX(6) = dNum.ToString
                                    End If
                                End If
                                ' Field 2 is split into ZPhase, its first two characters, and
                                ' zCategory, up to its first four. For example ORAT gives OR and
                                ' ORAT, BHP gives BH and BHP, and the single-space default gives
                                ' two empty strings.
                                If String.IsNullOrEmpty(zwconArgumentsIMEX(2)) Then
                                    jLength = 0
                                Else
                                    jLength = zwconArgumentsIMEX(2).Length
                                End If
                                If jLength > 3 Then
                                    ZPhase = zwconArgumentsIMEX(2).Substring(0, 2).Trim
                                    zCategory = zwconArgumentsIMEX(2).Substring(0, 4).Trim
                                ElseIf jLength > 1 Then
                                    ZPhase = zwconArgumentsIMEX(2).Substring(0, 2).Trim
                                    zCategory = zwconArgumentsIMEX(2).Substring(0, jLength).Trim
                                Else
                                    ZPhase = zwconArgumentsIMEX(2).Substring(0, jLength).Trim
                                    zCategory = zwconArgumentsIMEX(2).Substring(0, jLength).Trim
                                End If
                                zCtrlMode = ZPhase

                                iToke = 0
                                kToke = 0
                                ' Tests run in order and the first hit picks the primary field
                                ' iToke-1: O gives 3, W 4, GRA in zCategory 5, L 6, RE 7, B 8, T
                                ' 9. Anything else leaves iToke 0 with no primary constraint.
                                ' Because O is tested first, any mode with O in its first two
                                ' characters selects field 3.
                                If InStr(1, ZPhase, "O") > 0 Then
                                    iToke = 4
                                ElseIf InStr(1, ZPhase, "W") > 0 Then
                                    iToke = 5
                                ElseIf InStr(1, zCategory, "GRA") > 0 Then
                                    iToke = 6
                                ElseIf InStr(1, ZPhase, "L") > 0 Then
                                    iToke = 7
                                ElseIf InStr(1, ZPhase, "RE") > 0 Then
                                    iToke = 8
                                ElseIf InStr(1, ZPhase, "B") > 0 Then
                                    iToke = 9
                                ElseIf InStr(1, ZPhase, "T") > 0 Then
                                    iToke = 10
                                End If

                                ' qOperate starts True and is cleared when a positive constraint
                                ' value is seen, or when the pressure loop starts with nothing
                                ' collected; a still-True flag later turns an open status into
                                ' *SHUTIN.
                                qOperate = True
                                If (iToke <> 0) Then
                                    ' The control-mode constraint always takes the first slot,
                                    ' even when its value is zero or the default, so it is the
                                    ' entry later passed with the True flag. For example, field 3
                                    ' holding 500 under an O mode yields "*OPERATE *MAX *STO "
                                    ' followed by the converted 500.
                                    kToke = kToke + 1
                                    If (Val(zwconArgumentsIMEX(iToke - 1)) > 0.0#) Then qOperate = False
                                    zOperateList(kToke - 1) = zArgsArray(iToke - 1) & zwconArgumentsIMEX(iToke - 1)
                                End If
                                ' Secondary rate limits are scanned only over fields the line
                                ' supplied, capped at field 7: jArgs 5 scans fields 3 and 4, while
                                ' jArgs 12 scans 3 to 7; the primary field is skipped so it is not
                                ' listed twice.
                                If jArgs > 7 Then
                                    jalapVfpOp = 8
                                Else
                                    jalapVfpOp = jArgs
                                End If
                                For o = 4 To jalapVfpOp
                                    If o <> iToke Then
                                        If IsNumeric(zwconArgumentsIMEX(o - 1)) Then
                                            ' The string comparison with the default drops
                                            ' untouched 1.0E+20 limits. Every other numeric value
                                            ' is appended, zero included, though only a positive
                                            ' one clears qOperate.
                                            If (zwconArgumentsIMEX(o - 1) <> zwconArgumentsDefault(o - 1)) Then
                                                If (Val(zwconArgumentsIMEX(o - 1)) > 0.0#) Then qOperate = False
                                                kToke = kToke + 1
                                                zOperateList(kToke - 1) = zArgsArray(o - 1) & zwconArgumentsIMEX(o - 1)
                                            End If
                                        End If
                                    End If
                                Next o

                                ' The pressure loop normally reaches field 8 only when the line
                                ' had at least 9 values. With no constraint collected yet it is
                                ' forced to run, so such a row still gets a field 8 entry when its
                                ' value is positive. For example, jArgs 7 with an O mode gives
                                ' jalapVfpOp 7 and the loop is skipped.
                                If (kToke = 0 Or jArgs > 10) Then
                                    jalapVfpOp = 10
                                Else
                                    jalapVfpOp = jArgs
                                End If
                                ' Field 9 is included only when it is numeric and field 10 is
                                ' numeric and CheckVFPINDEX returns at least 1; otherwise the
                                ' range stops at field 8. jalapVfp keeps the value CheckVFPINDEX
                                ' returned and stays 0 when it is not called.
                                If jalapVfpOp > 9 Then
                                    If (Not IsNumeric(zwconArgumentsIMEX(9))) Then
                                        jalapVfpOp = 9
                                    ElseIf IsNumeric(zwconArgumentsIMEX(10)) Then
                                        zVfp = CheckVFPINDEX("VFPPROD", zwconArgumentsIMEX(10))
                                        jalapVfp = CType(zVfp, Integer)
                                        If (jalapVfp < 1) Then jalapVfpOp = 9
                                    ElseIf jalapVfpOp < 11 Then
                                        jalapVfpOp = 9
                                    Else
                                        jalapVfpOp = 9
                                    End If
                                End If

                                For o = 9 To jalapVfpOp
                                    If (o <> iToke) Then
                                        ' With nothing collected before this loop, qOperate is
                                        ' cleared here, so the status step below keeps such a well
                                        ' open even if its pressures are zero.
                                        If (kToke = 0 And qOperate) Then qOperate = False
                                        ' Pressure entries are added only for positive values, so
                                        ' the 0.0 default of field 9 never produces one.
                                        If (Val(zwconArgumentsIMEX(o - 1)) > 0.0#) Then
                                            kToke = kToke + 1
                                            zOperateList(kToke - 1) = zArgsArray(o - 1) & zwconArgumentsIMEX(o - 1)
                                        End If
                                    End If
                                Next o

                                ' Runs for this well before UpdateOperateList receives the row's
                                ' new entries.
                                ResetOperateList(zwconArgumentsIMEX(0), qStatus, -99999)
                                zwconArgumentsAsterisk(0) = "*PRODUCER "
                                zwconArgumentsAsterisk(1) = ""
                                ' Status field 1 is split like field 2 but into two and three
                                ' characters; the 'OPEN' default, quotes included, gives ZPhase 'O
                                ' and zCategory 'OP.
                                If String.IsNullOrEmpty(zwconArgumentsIMEX(1)) Then
                                    jLength = 0
                                Else
                                    jLength = zwconArgumentsIMEX(1).Length
                                End If
                                If jLength > 2 Then
                                    ZPhase = zwconArgumentsIMEX(1).Substring(0, 2).Trim
                                    zCategory = zwconArgumentsIMEX(1).Substring(0, 3).Trim
                                ElseIf jLength = 2 Then
                                    ZPhase = zwconArgumentsIMEX(1).Substring(0, 2).Trim
                                    zCategory = zwconArgumentsIMEX(1).Substring(0, 2).Trim
                                Else
                                    ZPhase = zwconArgumentsIMEX(1).Substring(0, jLength).Trim
                                    zCategory = zwconArgumentsIMEX(1).Substring(0, jLength).Trim
                                End If
                                ' Only an A in the first two characters yields *AUTODRILL, and an
                                ' O yields *OPEN only when qOperate was cleared; every other path,
                                ' including SH, ST and unrecognised text, ends in *SHUTIN. For
                                ' example, an open row of four values under an O mode with field 3
                                ' set to 0 keeps qOperate True and is written as *SHUTIN.
                                If InStr(1, ZPhase, "A") > 0 Then
                                    zwconArgumentsAsterisk(2) = "*AUTODRILL "
                                ElseIf InStr(1, zCategory, "SH") > 0 Then
                                    zwconArgumentsAsterisk(2) = "*SHUTIN "
                                ElseIf InStr(1, ZPhase, "O") > 0 Then
                                    If (Not qOperate) Then
                                        zwconArgumentsAsterisk(2) = "*OPEN "
                                    Else
                                        zwconArgumentsAsterisk(2) = "*SHUTIN "
                                    End If
                                ElseIf InStr(1, zCategory, "ST") > 0 Then
                                    zwconArgumentsAsterisk(2) = "*SHUTIN "
                                Else
                                    zwconArgumentsAsterisk(2) = "*SHUTIN "
                                End If

                                ' zCtrlMode still holds the two-character field 2 prefix; when
                                ' qWellWarning comes back True, an *OPERATE-HIST entry switching
                                ' the well off is appended as the last constraint.
                                checkwellCtrlMode(zwconArgumentsIMEX(0), zCtrlMode, qWellWarning)

                                If qWellWarning Then
                                    kToke = kToke + 1
                                    zOperateList(kToke - 1) = "*OPERATE-HIST '" & zwconArgumentsIMEX(0) & "' *OFF"
                                End If

                                ' The chosen state is stored before any constraints are passed on.
                                UpdateWellState(zwconArgumentsIMEX(0), zwconArgumentsAsterisk(2), qStatus)
                                ' The first entry is sent with True and later ones with False,
                                ' keeping the order built above; with kToke 0 nothing is sent.
                                For o = 1 To kToke
                                    If o = 1 Then
                                        UpdateOperateList(zwconArgumentsAsterisk, True, zwconArgumentsIMEX(0), zOperateList(o - 1), qStatus)
                                    Else
                                        UpdateOperateList(zwconArgumentsAsterisk, False, zwconArgumentsIMEX(0), zOperateList(o - 1), qStatus)
                                    End If
                                Next o

                                ' Property 23 receives jalapVfp as text, 0 when no table number
                                ' was looked up.
                                UpdateWellProperty(zwconArgumentsIMEX(0), jalapVfp.ToString, 23, qStatus)

                                ' A numeric non-zero field 11 is converted as GRAT, then the well
                                ' name and value are appended to zWellListOutput and
                                ' zGasLiftValue, which grow in step and are not reset here.
                                If (IsNumeric(zwconArgumentsIMEX(11))) Then
                                    If (CDbl(zwconArgumentsIMEX(11)) <> 0.0#) Then
                                        dNum = CDbl(zwconArgumentsIMEX(11))
                                        dNum = convertValue("GRAT", "", zUnits_G, dNum)
                                        zWellListOutput = zWellListOutput & setWellName(zwconArgumentsIMEX(0)) & " "
                                        zGasLiftValue = zGasLiftValue & " " & dNum.ToString
                                    End If
                                End If

                            Next j
                        End If
                    End If
                End If
                ' Every line of the range is flagged, comment and token-less lines included.
                FlagLineAsTransLated(n, nTrans, qStatus)
            Next n
        End If

        qOK = True
L0:     Exit Sub

' ErrorToString describes the pending error; Resume L0 clears it and leaves with qOK False.
L1:     DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWCONPROD", qStatus)
        Resume L0

    End Sub

    ''' <summary>
    ''' For each argument line, emits an *INCOMPWL token naming each matching well, followed by the
    ''' line's second and third values, both through TransLateTokenToImex into the IMEX run arrays.
    ''' </summary>
    Public Sub TransLateEclipseKeyWPOLYMER(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim n As Integer
        Dim lWellStartIndex As Integer
        Dim lWellEndIndex As Integer
        Dim lArguStartIndex As Integer
        Dim lArguEndIndex As Integer
        Dim jToke As Integer
        Dim zWell As String
        Dim zToke As String
        Dim zImex As String
        Dim zwellToken As String
        Dim zWellImex As String
        Dim zWellName As String
        Dim zWellNameRoot As String
        Dim zArgument As String
        Dim zArguments() As String
        Dim iArguments As Integer
        Dim ToToken As Integer
        Dim ImToken As Integer
        Dim lWellMatchIndex As Integer
        Dim lWellRootIndex As Integer
        Dim qWellStar As Boolean
        Dim qStatus As Boolean

        qOK = False
        On Error GoTo L1

        zwellToken = ""
        zWellImex = ""
        zToke = ""
        zImex = ""
        zArgument = ""
        zWell = ""
        zWellName = ""
        zWellNameRoot = ""
        ' Room for three values: a well token and the two values emitted after it.
        ReDim zArguments(2)
        lWellMatchIndex = 0

        getEclipseData.getEclipseKeywordLimits(iPos, lWellStartIndex, lArguStartIndex, lArguEndIndex, lWellEndIndex, qStatus)
        FlagKeywordAsTransLated(iPos, lWellStartIndex, nTrans, nTransKey, qStatus)

        ' An empty range leaves through L0 before qOK is set, so the caller sees False here,
        ' unlike the other routines in this module.
        If lWellEndIndex <= 0 Then
            GoTo L0
        End If
        For n = lArguStartIndex To lArguEndIndex
            zArgument = zEclipse_AG(n - 1)
            ' Comment lines, and lines yielding no tokens, skip FlagLineAsTransLated in this
            ' routine.
            If checkIfCommentLine(zArgument) Then
                TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStatus)
                Continue For
            End If
            getEclipseData.processEclipseArgumentLine(zArgument, zArguments, iArguments, qStatus)

            If (iArguments <= 0) Then Continue For
            zwellToken = zArguments(0)
            ' WellNameRoot reduces the first token to zWellNameRoot and lWellRootIndex and returns
            ' qWellStar; the loop compares each known well's name from getWellNames with that
            ' root.
            qWellStar = WellNameRoot(zwellToken, zWellNameRoot, lWellRootIndex)

            ' Each match emits two tokens in order. When qWellStar is False the first match ends
            ' the search; otherwise every matching well gets its own pair.
            For ToToken = 1 To nWellNames_G
                getWellNames(ToToken, qWellStar, lWellRootIndex, zWell, zWellName, qStatus)
                If zWellName = zWellNameRoot Then
                    ' The name written after *INCOMPWL comes from getActiveWellName for the
                    ' matching index, passed through setWellName.
                    zToke = "*INCOMPWL " & setWellName(getActiveWellName(ToToken))
                    Call TransLateTokenToImex(0, 0, 0, zToke, zImex, lWellMatchIndex, zWellImex, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, ImToken, jToke, qStatus)
                    ' The second and third values are joined by one space and emitted as a single
                    ' token after the well token.
                    zToke = zArguments(1) & " " & zArguments(2)
                    Call TransLateTokenToImex(0, 0, 0, zToke, zImex, lWellMatchIndex, zWellImex, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, ImToken, jToke, qStatus)
                    If qWellStar = False Then Exit For
                End If
            Next ToToken
            FlagLineAsTransLated(n, nTrans, qStatus)

        Next n

        qOK = True
L0:     Exit Sub

L1:     DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWPOLYMER", qStatus)
        Resume L0

    End Sub

    ''' <summary>
    ''' Passes the first two values of each argument line, as iPtr and fakewe, to
    ''' UpdateWellSeparator; no defaults are applied and lines with no tokens are only flagged.
    ''' </summary>
    Public Sub TransLateEclipseKeyWSEPCOND(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim n As Integer
        Dim lWellStartIndex As Integer
        Dim lWellEndIndex As Integer
        Dim lArguStartIndex As Integer
        Dim lArguEndIndex As Integer
        Dim zArgument As String
        Dim zArguments() As String
        Dim fakewe, iPtr As String
        Dim zwconArgumentsAsterisk() As String
        Dim jArgs As Integer
        Dim qStatus As Boolean

        qOK = False
        On Error GoTo L1

        iPtr = ""
        zArgument = ""
        fakewe = ""
        ReDim zArguments(1)
        ReDim zwconArgumentsAsterisk(1)

        getEclipseData.getEclipseKeywordLimits(iPos, lWellStartIndex, lArguStartIndex, lArguEndIndex, lWellEndIndex, qStatus)
        FlagKeywordAsTransLated(iPos, lWellStartIndex, nTrans, nTransKey, qStatus)

        If lWellEndIndex > 0 Then
            For n = lArguStartIndex To lArguEndIndex
                zArgument = zEclipse_AG(n - 1)
                If checkIfCommentLine(zArgument) Then
                    TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStatus)
                    Continue For
                End If
                ' The line is split straight into the two-slot array whose first two entries are
                ' read below.
                getEclipseData.processEclipseArgumentLine(zArgument, zwconArgumentsAsterisk, jArgs, qStatus)
                If jArgs > 0 Then
                    iPtr = zwconArgumentsAsterisk(0)
                    fakewe = zwconArgumentsAsterisk(1)
                    UpdateWellSeparator(iPtr, fakewe, qStatus)
                End If
                FlagLineAsTransLated(n, nTrans, qStatus)
            Next n
        End If

        qOK = True
L0:     Exit Sub

L1:     DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWSEPCOND", qStatus)
        Resume L0

    End Sub

    ''' <summary>
    ''' Rebuilds zSeparator_AG from this keyword's rows, one column per line. It then fills outlet
    ''' fields left at zero: a liquid outlet goes to the next stage of the same separator or to
    ''' 'OIL', and a gas outlet to 'GAS'.
    ''' </summary>
    Public Sub TransLateEclipseKeySEPCOND(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                          ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim n As Integer
        Dim lWellStartIndex As Integer
        Dim lWellEndIndex As Integer
        Dim lArguStartIndex As Integer
        Dim lArguEndIndex As Integer
        Dim iArguments As Integer
        Dim zArgument As String = ""
        Dim zArguments() As String
        Dim zwconArgumentsAsterisk() As String
        Dim zwconArgumentsDefault() As String
        Dim iSep As Integer
        Dim qStatus As Boolean

        Dim zname As String
        Dim zGroup As String
        Dim zStage As String
        Dim zTemp As String
        Dim zpress As String
        Dim zliqfrac As String
        Dim zgasfrac As String
        Dim zkvalue As String
        Dim zplant As String
        Dim zEOS As String
        Dim zNGLTemp As String
        Dim zNGLpres As String
        Dim iHold As Integer

        qOK = False
        On Error GoTo L1

        zname = ""
        zGroup = ""
        zStage = ""
        zTemp = ""
        zpress = ""
        zliqfrac = ""
        zgasfrac = ""
        zkvalue = ""
        zplant = ""
        zEOS = ""
        zNGLTemp = ""
        zNGLpres = ""

        ReDim zwconArgumentsAsterisk(11)
        ReDim zArguments(11)
        ReDim zwconArgumentsDefault(11)

        ' Fields 3 and 4 follow the unit system: FIELD gets 60 and 14.6959, METRIC 15.56 and
        ' 1.01325, and any other system 15.56 and 1. The zero defaults of fields 5 and 6 are what
        ' the outlet pass below resolves.
        zwconArgumentsDefault(0) = " "
        zwconArgumentsDefault(1) = " "
        zwconArgumentsDefault(2) = "1"
        If zUnits_G = "FIELD" Then
            zwconArgumentsDefault(3) = "60"
        Else
            zwconArgumentsDefault(3) = "15.56"
        End If
        If zUnits_G = "FIELD" Then
            zwconArgumentsDefault(4) = "14.6959"
        ElseIf zUnits_G = "METRIC" Then
            zwconArgumentsDefault(4) = "1.01325"
        Else
            zwconArgumentsDefault(4) = "1"
        End If
        zwconArgumentsDefault(5) = "0"
        zwconArgumentsDefault(6) = "0"
        zwconArgumentsDefault(7) = "0"
        zwconArgumentsDefault(8) = "0"
        zwconArgumentsDefault(9) = "1"
        zwconArgumentsDefault(10) = "*"
        zwconArgumentsDefault(11) = "*"

        getEclipseData.getEclipseKeywordLimits(iPos, lWellStartIndex, lArguStartIndex, lArguEndIndex, lWellEndIndex, qStatus)
        FlagKeywordAsTransLated(iPos, lWellStartIndex, nTrans, nTransKey, qStatus)

        ' nSeparator restarts at zero, so the rows of this keyword replace any earlier count.
        nSeparator = 0
        If lWellEndIndex > 0 Then
            For n = lArguStartIndex To lArguEndIndex
                zArgument = zEclipse_AG(n - 1)
                If checkIfCommentLine(zArgument) Then
                    TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStatus)
                    Continue For
                End If
                getEclipseData.processEclipseArgumentLine(zArgument, zArguments, iArguments, qStatus)
                If iArguments > 0 Then
                    Call upDateArguments(zArguments, iArguments, zwconArgumentsDefault, 12, zwconArgumentsAsterisk, qStatus)

                    zname = zwconArgumentsAsterisk(0)
                    zGroup = zwconArgumentsAsterisk(1)
                    zStage = zwconArgumentsAsterisk(2)
                    zTemp = zwconArgumentsAsterisk(3)
                    zpress = zwconArgumentsAsterisk(4)
                    zliqfrac = zwconArgumentsAsterisk(5)
                    zgasfrac = zwconArgumentsAsterisk(6)
                    zkvalue = zwconArgumentsAsterisk(7)
                    zplant = zwconArgumentsAsterisk(8)
                    zEOS = zwconArgumentsAsterisk(9)
                    zNGLTemp = zwconArgumentsAsterisk(10)
                    zNGLpres = zwconArgumentsAsterisk(11)

                    nSeparator += 1
                    ' ReDim Preserve may only grow the last dimension, so the 12 fields use the
                    ' first index and separators the second; the IS_*_CG constants are one-based,
                    ' hence the -1.
                    ReDim Preserve zSeparator_AG(11, nSeparator - 1)

                    zSeparator_AG(IS_SEPNAME_CG - 1, nSeparator - 1) = zname
                    zSeparator_AG(IS_SEPGROUP_CG - 1, nSeparator - 1) = zGroup
                    zSeparator_AG(IS_STAGE_CG - 1, nSeparator - 1) = zStage
                    zSeparator_AG(IS_SEPTEMP_CG - 1, nSeparator - 1) = zTemp
                    zSeparator_AG(IS_SEPPRES_CG - 1, nSeparator - 1) = zpress
                    zSeparator_AG(IS_LIQOUT_CG - 1, nSeparator - 1) = zliqfrac
                    zSeparator_AG(IS_GASOUT_CG - 1, nSeparator - 1) = zgasfrac
                    zSeparator_AG(IS_KVAL_CG - 1, nSeparator - 1) = zkvalue
                    zSeparator_AG(IS_GASPLANT_CG - 1, nSeparator - 1) = zplant
                    zSeparator_AG(IS_EOS_CG - 1, nSeparator - 1) = zEOS
                    zSeparator_AG(IS_NGLTEMP_CG - 1, nSeparator - 1) = zNGLTemp
                    zSeparator_AG(IS_NGLPRES_CG - 1, nSeparator - 1) = zNGLpres
                End If
                FlagLineAsTransLated(n, nTrans, qStatus)

            Next n

            ' Only the following row is compared, so chaining happens only when stages of one
            ' separator are adjacent. For example, rows SEP stage 1 and SEP stage 2, both with
            ' liquid outlet 0, give row 1 the value 2 (its stage plus one) and row 2, the last
            ' row, 'OIL'.
            For iSep = 1 To nSeparator
                If Int(zSeparator_AG(IS_LIQOUT_CG - 1, iSep - 1)) = 0 Then
                    If iSep = nSeparator Then
                        zSeparator_AG(IS_LIQOUT_CG - 1, iSep - 1) = "'OIL'"
                        Exit For
                    ElseIf zSeparator_AG(IS_SEPNAME_CG - 1, iSep - 1) = zSeparator_AG(IS_SEPNAME_CG - 1, iSep) Then
                        iHold = Int(zSeparator_AG(IS_STAGE_CG - 1, iSep - 1))
                        iHold = iHold + 1
                        zSeparator_AG(IS_LIQOUT_CG - 1, iSep - 1) = iHold.ToString
                    Else
                        zSeparator_AG(IS_LIQOUT_CG - 1, iSep - 1) = "'OIL'"
                    End If
                End If
            Next

            ' Gas outlets are not chained; any zero becomes 'GAS', whatever the row's stage.
            For iSep = 1 To nSeparator
                If Int(zSeparator_AG(IS_GASOUT_CG - 1, iSep - 1)) = 0 Then
                    zSeparator_AG(IS_GASOUT_CG - 1, iSep - 1) = "'GAS'"
                End If
            Next
        End If

        qOK = True
L0:     Exit Sub

L1:     DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeySEPCOND", qStatus)
        Resume L0

    End Sub


End Module
