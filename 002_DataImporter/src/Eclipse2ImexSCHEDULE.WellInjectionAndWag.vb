' Translates three Eclipse schedule keywords (injector definitions, water-alternating-gas cycles
' and well open/shut changes) into Imex well and group keywords kept in shared module state. Each
' routine gets its keyword's line range from getEclipseKeywordLimits and marks the keyword and its
' data lines as translated. It copies comment lines across and parses every other line into
' arguments merged over a default table. The injector routine stores each well's raw rate and
' pressure limits in zWELLWAGList_AG, and the cycle routine reads that table by well name and then
' empties it, so injector lines must be translated before the cycle keyword that uses them. A
' run-time error is logged and ends the routine with qOK left False.
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Translates one injector keyword block. For each data line it sets the injected phase, an
    ''' optional VFP index and fixed values, then builds an ordered list of up to three *OPERATE
    ''' *MAX constraints. It also records the well's limits for a later cycle keyword, and either
    ''' rewrites the operate list or queues a target entry. Queued targets are flushed once after
    ''' all lines.
    ''' </summary>
    Public Sub TransLateEclipseKeyWELLINJE(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer,
                                           ByRef qOK As Boolean)
        qOK = False
        ' Any failure, such as CDbl on a defaulted "*" limit, jumps to Err_ and logs the message.
        ' The rest of the block is abandoned, qOK stays False and targets queued so far are never
        ' flushed.
        On Error GoTo Err_

        Dim iLine As Integer
        Dim iBlock As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim iArg As Integer
        Dim iPerfDef As Integer
        Dim qError As Boolean
        Dim nLen As Integer
        Dim dValue As Double
        Dim nModified As Integer
        Dim qChangeComp As Boolean = True
        Dim qAllFluidInjectorsHaveBeenDefined As Boolean = True
        Dim qINJallowed As Boolean = False
        Dim qWellAllowed As Boolean = False
        Dim qDefaultAllowedINJ As Boolean = False
        Dim qNewWell As Boolean
        Dim zArgList As String()
        Dim zArgDefault As String()
        Dim zArgDefNew As String()
        Dim zOper As String()
        Dim zString As String = ""
        Dim zVFPINJ As String = ""
        Dim zWell As String = ""
        Dim zWellType As String = ""
        Dim zStr As String = ""
        Dim zStr1 As String = ""
        Dim zStr2 As String = ""
        Dim zInputLine As String = ""
        Dim iLoop1 As Integer
        Dim wTemp() As String
        Dim wTempValues() As String
        Dim iType As Integer
        ' Each target is a column: row 0 holds the well name, row 2 the target type and row 3 the
        ' value, and row 1 is never written here. ReDim Preserve can grow only the last dimension,
        ' so columns are added, not rows.
        Dim zTarget(3, 0) As String
        Dim nTarget As Integer = 0
        Dim nArgs As Integer
        Dim qNext_L As Boolean
        Dim qWhat_L As Boolean
        Dim qComp As Boolean
        Dim qTemp As Boolean
        Dim qPres As Boolean

        ' Sized for 23 arguments (indexes 0 to 22), matching the count passed to updateArguments.
        ReDim zArgList(22)
        ReDim zArgDefNew(22)
        ReDim zArgDefault(22)

        ReDim wTemp(2)
        ReDim wTempValues(2)
        ReDim zOper(14)
        Dim zTargetType(3) As String

        ' Fills the positions a line leaves out. For the optional positions 9, 10, 15 and 20 to
        ' 22, "*" fails IsNumeric and is skipped rather than converted.
        zArgDefault(0) = "*" 'Root(base) name of the well
        zArgDefault(1) = "*"
        zArgDefault(2) = "*" 'Injection fluid
        zArgDefault(3) = "*"
        zArgDefault(4) = "*"
        zArgDefault(5) = "*" 'Maximum allowed surface flow rate of water.
        zArgDefault(6) = "*" 'Maximum allowed surface flow rate of gas.
        zArgDefault(7) = "*" 'Maximum allowed bottom hole pressure
        zArgDefault(8) = "*" 'Maximum allowed wellhead pressure
        zArgDefault(9) = "*"
        zArgDefault(10) = "*"
        zArgDefault(11) = "1.0"
        zArgDefault(12) = "W"
        zArgDefault(13) = "*"
        zArgDefault(14) = "*"
        zArgDefault(15) = "*"
        zArgDefault(16) = "*"
        zArgDefault(17) = "*"
        zArgDefault(18) = "*"
        zArgDefault(19) = "*"
        zArgDefault(20) = "*"
        zArgDefault(21) = "*"
        zArgDefault(22) = "*"

        getEclipseKeywordLimits(iPos, iBlock, iStart, iEnd, nLen, qError)
        FlagKeywordAsTransLated(iPos, iBlock, nTrans, nTransKey, qError)

        If nLen > 0 Then
            For iLine = iStart To iEnd
                ' zEclipse_AG is zero-based while iStart..iEnd count from 1, hence iLine - 1.
                zInputLine = EclipseDictionaryGlobals.zEclipse_AG(iLine - 1)
                'Look for comments
                If checkIfCommentLine(zInputLine) Then
                    ' Comment lines are copied to the output and bypass argument parsing and the
                    ' FlagLineAsTransLated call below.
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qError)
                Else
                    'Process the line
                    getEclipseData.processEclipseArgumentLine(zInputLine, zArgList, nArgs, qError)

                    If nArgs > 0 Then
                        ' After this merge all 23 entries of zArgDefNew can be read without
                        ' checking nArgs.
                        Call updateArguments(zArgList, nArgs, zArgDefault, 23, zArgDefNew, qError)

                        zWell = zArgDefNew(0)

                        If QE300_G Then
                            wTemp(0) = "*INJECTOR "
                        Else
                            wTemp(0) = "*INJECTOR *MOBWEIGHT "
                        End If

                        If String.IsNullOrEmpty(zArgDefNew(1)) = False Then
                            nLen = zArgDefNew(1).Length
                        Else
                            nLen = 0
                        End If

                        ' Only the first two characters of the fluid argument are examined, so
                        ' "GAS" and "GA" both give "GA"; a shorter value is used whole.
                        If nLen > 1 Then
                            zStr1 = zArgDefNew(1).Substring(0, 2).Trim
                        Else
                            zStr1 = zArgDefNew(1).Substring(0, nLen).Trim
                        End If

                        ' Gas is tested before water. A value containing neither letter, such as a
                        ' composition name, falls through to the warning and is treated as gas.
                        If InStr(1, zStr1, "G") > 0 Then
                            zStr = "*GAS"
                            zWellType = "INJG"
                        Else
                            If InStr(1, zStr1, "W") > 0 Then
                                zStr = "*WATER"
                                zWellType = "INJW"
                            Else

                                zString = "Warning: the composition of the injection fluid is not supported in the WELLINJE. " &
                                          zArgDefNew(2) & " is translated into GAS."
                                If qSilent_G = False Then
                                    MsgBox(zString)
                                End If
                                DataImporterDebug("DEBUG", zString, qError)

                                zStr = "*GAS"
                                zWellType = "INJG"
                            End If
                        End If
                        ' The well is added to the local list and qNewPerf_G raised only when
                        ' UpdateWellTypes returns True.
                        qNewWell = UpdateWellTypes(zWell, zWellType)
                        If qNewWell Then
                            qNewPerf_G = True
                            Call UpdateLocalWellList(zWell, Ecl2ImexGlobals.zWellList_AG, Ecl2ImexGlobals.iWellList_AG, Ecl2ImexGlobals.nWellList_G)
                        End If

                        wTemp(1) = "*INCOMP " & zStr

                        ' The optional pressures at positions 9 and 10 are converted in place only
                        ' when numeric; a "*" default stays unchanged.
                        If IsNumeric(zArgDefNew(9)) Then
                            dValue = CDbl(zArgDefNew(9))
                            dValue = convertValue("PRES", "", zUnits_G, dValue)
                            zArgDefNew(9) = dValue.ToString
                        End If

                        If IsNumeric(zArgDefNew(10)) Then
                            dValue = CDbl(zArgDefNew(10))
                            dValue = convertValue("PRES", "", zUnits_G, dValue)
                            zArgDefNew(10) = dValue.ToString
                        End If

                        If IsNumeric(zArgDefNew(15)) Then
                            ' iPerfDef starts at 0 and is only overwritten when position 15 is
                            ' numeric, so otherwise it keeps the value set by an earlier line of
                            ' the block.
                            zVFPINJ = CheckVFPINDEX("VFPINJ", zArgDefNew(15))
                            iPerfDef = CInt(zVFPINJ)
                        End If

                        ' Records the VFP index as property 23 of the well; the same call is
                        ' repeated after the constraints are built.
                        Call UpdateWellProperty(zArgDefNew(0), iPerfDef.ToString, 23, qError)

                        'Look for fixed values
                        ReDim wTempValues(2)
                        If IsNumeric(zArgDefNew(20)) Then
                            wTempValues(0) = zArgDefNew(20)
                            qComp = True
                        End If
                        If IsNumeric(zArgDefNew(21)) Then
                            wTempValues(1) = zArgDefNew(21)
                            qTemp = True
                        End If
                        If IsNumeric(zArgDefNew(22)) Then
                            dValue = CDbl(zArgDefNew(22))
                            dValue = convertValue("PRES", "", zUnits_G, dValue)
                            wTempValues(2) = dValue.ToString
                            qPres = True
                        End If
                        If qComp Or qTemp Or qPres Then
                            Call UpdateWellTemperature(zWell, wTempValues, qError)
                        End If

                        If String.IsNullOrEmpty(zArgDefNew(3)) = False Then
                            nLen = zArgDefNew(3).Length
                        Else
                            nLen = 0
                        End If

                        ' zStr1 takes the first two characters and zStr2 the first three of the
                        ' control mode, each clipped to the actual length so Substring cannot
                        ' overrun.
                        If nLen > 2 Then
                            zStr1 = zArgDefNew(3).Substring(0, 2).Trim
                            zStr2 = zArgDefNew(3).Substring(0, 3).Trim
                        Else
                            If nLen > 1 Then
                                zStr1 = zArgDefNew(3).Substring(0, 2).Trim
                                zStr2 = zArgDefNew(3).Substring(0, nLen).Trim
                            Else
                                zStr1 = zArgDefNew(3).Substring(0, nLen).Trim
                                zStr2 = zArgDefNew(3).Substring(0, nLen).Trim
                            End If
                        End If

                        ' iType codes are 5 for rate, 7 for bottom-hole pressure, 8 for
                        ' tubing-head pressure and 0 for none. For example, "BHP" gives zStr1 "BH"
                        ' and so 7, and "THP" gives "TH" and so 8. "RATE" gives "RAT" and "RA" and
                        ' matches nothing, because its T lies beyond the two characters checked.
                        nModified = 0
                        iType = 0

                        If InStr(1, zStr2, "WA") > 0 Then
                            'WATend
                            iType = 5
                        Else
                            If InStr(1, zStr2, "GA") > 0 Then
                                'GASend
                                iType = 5
                            Else
                                If InStr(1, zStr1, "B") > 0 Then
                                    'BHPend
                                    iType = 7
                                Else
                                    If InStr(1, zStr1, "T") > 0 Then
                                        'THPend
                                        iType = 8
                                    End If
                                End If
                            End If
                        End If

                        ' Each line appends a row holding the raw positions 5 to 8 exactly as
                        ' read. The row is filled before the loop below converts those positions
                        ' in place. TransLateEclipseKeyWELLWAG does its own conversion when it
                        ' reads the row.
                        qWELLWAG = True
                        nWELLWAGList_G = nWELLWAGList_G + 1
                        ' Each well becomes a column of five strings, because ReDim Preserve may
                        ' only grow the second dimension.
                        ReDim Preserve zWELLWAGList_AG(4, nWELLWAGList_G - 1)
                        zWELLWAGList_AG(0, nWELLWAGList_G - 1) = zArgDefNew(0)
                        zWELLWAGList_AG(1, nWELLWAGList_G - 1) = zArgDefNew(5)
                        zWELLWAGList_AG(2, nWELLWAGList_G - 1) = zArgDefNew(6)
                        zWELLWAGList_AG(3, nWELLWAGList_G - 1) = zArgDefNew(7)
                        zWELLWAGList_AG(4, nWELLWAGList_G - 1) = zArgDefNew(8)

                        ' Two passes fill zOper in priority order, with the controlling constraint
                        ' first. For a water injector with iType 5 and a numeric raw argument 8,
                        ' zOper becomes STW, BHP, WHP. With iType 7 the list starts with BHP and
                        ' has no rate entry, and with iType 0 the first pass adds nothing.
                        For iArg = 1 To 2
                            qNext_L = False
                            ' A gas rate comes from position 6 in gas-rate units and a water rate
                            ' from position 5 in liquid units; CDbl raises an error if the
                            ' position is still "*".
                            If iType = 5 And iArg = 1 Then
                                nModified = nModified + 1
                                If zStr = "*GAS" Then
                                    dValue = CDbl(zArgDefNew(6))
                                    dValue = convertValue("GRAT", "", zUnits_G, dValue)
                                    zArgDefNew(6) = dValue.ToString
                                    zOper(nModified - 1) = "*OPERATE *MAX *STG " & zArgDefNew(6)
                                    qNext_L = True
                                Else
                                    If zStr = "*WATER" Then
                                        dValue = CDbl(zArgDefNew(5))
                                        dValue = convertValue("STO", "", zUnits_G, dValue)
                                        zArgDefNew(5) = dValue.ToString
                                        zOper(nModified - 1) = "*OPERATE *MAX *STW " & zArgDefNew(5)
                                        qNext_L = True
                                    End If
                                End If
                            End If

                            ' And binds tighter than Or, so BHP is added in pass 1 when it
                            ' controls and in pass 2 otherwise, exactly once per line.
                            If iType = 7 And iArg = 1 Or iType <> 7 And iArg = 2 Then
                                nModified = nModified + 1
                                dValue = CDbl(zArgDefNew(7))
                                dValue = convertValue("PRES", "", zUnits_G, dValue)
                                zArgDefNew(7) = dValue.ToString
                                zOper(nModified - 1) = "*OPERATE *MAX *BHP " & zArgDefNew(7)
                            End If

                            qNext_L = False
                            ' A secondary WHP constraint is added in pass 2 only when the line had
                            ' more than ten arguments and raw argument 8 is numeric. When WHP
                            ' controls, it is added in pass 1 instead.
                            If iArg = 2 Then
                                If iType <> 8 And nArgs > 10 Then
                                    If IsNumeric(zArgList(8)) Then
                                        qNext_L = True
                                    End If
                                End If
                            End If

                            If iType = 8 And iArg = 1 Or qNext_L Then
                                nModified = nModified + 1
                                dValue = CDbl(zArgDefNew(8))
                                dValue = convertValue("PRES", "", zUnits_G, dValue)
                                zArgDefNew(8) = dValue.ToString
                                zOper(nModified - 1) = "*OPERATE *MAX *WHP " & zArgDefNew(8)
                            End If
                        Next

                        ' Every translated injector is given the open state.
                        wTemp(2) = "*OPEN "
                        Call UpdateWellState(zWell, wTemp(2), qError)

                        ' This summary holds the well, its state, its phase and the rate for that
                        ' phase (position 6 for gas, 5 otherwise). The flag variables passed with
                        ' it to UpdateWellDefinitionLog decide the two branches below.
                        zTargetType(0) = zWell
                        zTargetType(1) = wTemp(2)
                        zTargetType(2) = zStr
                        If zStr = "*GAS" Then
                            zTargetType(3) = zArgDefNew(6)
                        Else
                            zTargetType(3) = zArgDefNew(5)
                        End If
                        Call UpdateWellDefinitionLog(zTargetType, zWCONINJHWellList_AG, nWCONINJHWellList_G, "WCONINJE", CInt(iPerfDef.ToString), qAllFluidInjectorsHaveBeenDefined, qINJallowed, qWellAllowed,
                                                     qDefaultAllowedINJ, qChangeComp)

                        ' After ResetOperateList for the well, the constraints are re-added in
                        ' zOper order, with qWhat_L True for the first and False for the rest.
                        ' This happens when all injectors are defined, injection or composition
                        ' change is not allowed, or a fixed value was given.
                        If qAllFluidInjectorsHaveBeenDefined Or qINJallowed = False Or qChangeComp = False Or qComp Or qTemp Or qPres Then
                            Call ResetOperateList(zArgDefNew(0), qError, -99999)

                            For iLoop1 = 1 To nModified
                                If iLoop1 = 1 Then
                                    qWhat_L = True
                                    Call UpdateOperateList(wTemp, qWhat_L, zArgDefNew(0), zOper(iLoop1 - 1), qError)
                                Else
                                    qWhat_L = False
                                    Call UpdateOperateList(wTemp, qWhat_L, zArgDefNew(0), zOper(iLoop1 - 1), qError)
                                End If
                            Next
                        End If

                        ' The well is queued as a target only when injection is allowed, not all
                        ' injectors are defined and no fixed value was given. When qChangeComp is
                        ' also False, both this branch and the operate rewrite run for the same
                        ' line.
                        If qAllFluidInjectorsHaveBeenDefined = False And qINJallowed = True And qComp = False And qTemp = False And qPres = False Then
                            nTarget = nTarget + 1
                            ReDim Preserve zTarget(3, nTarget - 1)
                            zTarget(0, nTarget - 1) = zWell

                            ' For iType 0 only the well name is stored, and the type and value
                            ' rows stay empty.
                            If iType = 5 Then
                                zTarget(2, nTarget - 1) = zStr
                                If zStr = "*WATER" Then
                                    zTarget(3, nTarget - 1) = zArgDefNew(5)
                                Else
                                    If zStr = "*GAS" Then
                                        zTarget(3, nTarget - 1) = zArgDefNew(6)
                                    End If
                                End If
                            Else
                                If iType = 7 Then
                                    zTarget(2, nTarget - 1) = "*BHP"
                                    zTarget(3, nTarget - 1) = zArgDefNew(7)
                                Else
                                    If iType = 8 Then
                                        zTarget(2, nTarget - 1) = "*WHP"
                                        zTarget(3, nTarget - 1) = zArgDefNew(8)
                                    End If
                                End If
                            End If
                        End If
                        Call UpdateWellProperty(zArgDefNew(0), iPerfDef.ToString, 23, qError)
                    End If
                    ' Every non-comment line is flagged, including lines that parsed to no
                    ' arguments.
                    Call FlagLineAsTransLated(iLine, nTrans, qError)
                    ' The fixed-value flags are only ever set to True above, so they are cleared
                    ' here for each line. Otherwise one well's fixed value would force the rewrite
                    ' and block the target queue for every later well in the block.
                    qTemp = False
                    qComp = False
                    qPres = False
                End If
            Next
        End If

        ' Targets from all lines are passed to UpdateTargetList in a single call, and only when at
        ' least one was queued.
        If nTarget <> 0 Then
            Call UpdateTargetList(zTarget, nTarget, qError)
        End If

        qOK = True

Finished_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELLINJE", qError)
        Resume Finished_
    End Sub

    ''' <summary>
    ''' Translates a cycle keyword. For each data line it combines the well's cycle settings with
    ''' the limits stored by TransLateEclipseKeyWELLINJE into a seven-line *GCONCYCLE_START to
    ''' *GCONCYCLE_END block, which is passed to InsertLines. Afterwards the stored limit table is
    ''' emptied.
    ''' </summary>
    Public Sub TransLateEclipseKeyWELLWAG(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer,
                                          ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_

        Dim iLine As Integer
        Dim iLine1 As Integer
        Dim iBlock As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim nLen As Integer
        Dim qError As Boolean
        Dim dValue As Double
        Dim nOper As Integer
        Dim nArgs As Integer

        Dim zArgList() As String
        Dim zArgDefault() As String
        Dim zArgDefNew() As String
        Dim zLine2() As String
        Dim zWell As String = ""
        Dim zStr As String = ""
        Dim zStr1 As String = ""
        Dim zInputLine As String = ""
        Dim zAROp As String = ""
        Dim zSTOP As String = ""
        Dim zSTOG As String = ""
        Dim zTimeLimit As String = ""
        Dim zKeyword As String = ""
        Dim zSTO As String = ""
        Dim zAgpr As String = ""

        ' qWELLWAG stays False while this block runs and is set True again at the end, once the
        ' stored table has been emptied.
        qWELLWAG = False

        ReDim zArgList(13)
        ReDim zArgDefNew(13)
        ReDim zArgDefault(13)
        ReDim zLine2(11)

        zArgDefault(0) = "*" 'Root(base) name of the well
        zArgDefault(1) = "T" 'T-Time interval
        'M-Time period (month)
        'Y- Time period (year)
        zArgDefault(2) = "*" 'W-Water
        'G-Gas
        zArgDefault(3) = "*" 'Maximum duration of injection, (days/month/year)
        zArgDefault(4) = "*"
        zArgDefault(5) = "*"
        zArgDefault(6) = "0.0"
        zArgDefault(7) = "0.0"
        zArgDefault(8) = "RATE" 'TARGETTYPE of production well
        zArgDefault(9) = "RATE" 'TARGETTYPE of injection well
        zArgDefault(10) = "*"
        zArgDefault(11) = "*"
        zArgDefault(12) = "*"
        zArgDefault(13) = "*"

        'Get keyword limits
        getEclipseKeywordLimits(iPos, iBlock, iStart, iEnd, nLen, qError)
        FlagKeywordAsTransLated(iPos, iBlock, nTrans, nTransKey, qError)

        ' Called once before any cycle line is read, so operate entries gathered by earlier
        ' keywords are handled before the cycle blocks.
        Call OutputOperateList(qError)

        If nLen > 0 Then
            For iLine = iStart To iEnd
                zInputLine = EclipseDictionaryGlobals.zEclipse_AG(iLine - 1)

                If checkIfCommentLine(zInputLine) Then
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qError)
                Else
                    'Process the line
                    Call getEclipseData.processEclipseArgumentLine(zInputLine, zArgList, nArgs, qError)

                    If nArgs > 0 Then


                        ' After merging with the 14 defaults, positions 6 and 7 hold "0.0" and
                        ' positions 8 and 9 hold "RATE" when omitted.
                        Call updateArguments(zArgList, nArgs, zArgDefault, 14, zArgDefNew, qError)

                        zWell = zArgDefNew(0)

                        ' Durations at positions 3 and 5 are converted to days, with a month
                        ' counted as 30 days and a year as 365. For example, "M" with 2 gives 60
                        ' and "Y" with 0.5 gives 182.5. The tests are exact, case-sensitive
                        ' matches, and any other letter leaves both strings as the previous line
                        ' set them.
                        If zArgDefNew(1) = "T" Then
                            zTimeLimit = zArgDefNew(3)
                            zAROp = zArgDefNew(5)
                        ElseIf zArgDefNew(1) = "M" Then
                            dValue = CDbl(zArgDefNew(3)) * 30.0#
                            zTimeLimit = dValue.ToString
                            dValue = CDbl(zArgDefNew(5)) * 30.0#
                            zARop = dValue.ToString
                        ElseIf zArgDefNew(1) = "Y" Then
                            dValue = CDbl(zArgDefNew(3)) * 365.0#
                            zTimeLimit = dValue.ToString
                            dValue = CDbl(zArgDefNew(5)) * 365.0#
                            zARop = dValue.ToString
                        End If

                        ' With "W", positions 8 and 6 fill zSTO and zSTOP and positions 9 and 7
                        ' fill zSTOG and zAGPR; any other phase value swaps each pair.
                        If zArgDefNew(2) = "W" Then
                            zSTO = zArgDefNew(8)
                            zSTOG = zArgDefNew(9)
                        Else
                            zSTO = zArgDefNew(9)
                            zSTOG = zArgDefNew(8)
                        End If

                        If zArgDefNew(2) = "W" Then
                            zStop = zArgDefNew(6)
                            zAGPR = zArgDefNew(7)
                        Else
                            zStop = zArgDefNew(7)
                            zAGPR = zArgDefNew(6)
                        End If

                        zStr1 = ""
                        zStr = ""
                        ' All stored rows are scanned with no early exit, so when a well has
                        ' duplicate rows the last match wins. Row 1 becomes zStr1 as a liquid rate
                        ' and row 2 becomes zStr as a gas rate. A missing or non-numeric row
                        ' leaves the string empty, and it then appears blank in *MAXRATES.
                        For iLine1 = 1 To nWELLWAGList_G
                            If zWELLWAGList_AG(0, iLine1 - 1) = zWell Then
                                If IsNumeric(zWELLWAGList_AG(1, iLine1 - 1)) Then
                                    dValue = CDbl(zWELLWAGList_AG(1, iLine1 - 1))
                                    dValue = convertValue("STO", "", zUnits_G, dValue)
                                    zStr1 = dValue.ToString
                                End If
                                If IsNumeric(zWELLWAGList_AG(2, iLine1 - 1)) Then
                                    dValue = CDbl(zWELLWAGList_AG(2, iLine1 - 1))
                                    dValue = convertValue("GRAT", "", zUnits_G, dValue)
                                    zStr = dValue.ToString
                                End If
                            End If
                        Next

                        Call UpdateWellWAG(zWell, zSTO, zSTOG, zSTOP, zAGPr)
                        nOper = nOper + 1
                        ' Seven entries go into zLine2 at the running index nOper, and the
                        ' twelve-slot array holds them all. The group name is the well name plus
                        ' "_Grp", in quotes.
                        zKeyword = "*GCONCYCLE_START "
                        zLine2(nOper - 1) = zKeyword & "'" & zArgDefNew(0) & "_Grp'"

                        nOper = nOper + 1
                        zKeyword = "    *CYCSTREAMS "
                        ' The first-injected stream is listed first in *CYCSTREAMS, *TARGETTYPES
                        ' and *MAXRATES.
                        If zArgDefNew(2) = "W" Then
                            zLine2(nOper - 1) = zKeyword & "'WATI' 'GASI'"
                        Else
                            zLine2(nOper - 1) = zKeyword & "'GASI' 'WATI'"
                        End If

                        nOper = nOper + 1
                        zKeyword = "    *NPARTS "
                        zLine2(nOper - 1) = zKeyword & "2"

                        nOper = nOper + 1
                        zKeyword = "    *TARGETTYPES"
                        If zArgDefNew(2) = "W" Then
                            zLine2(nOper - 1) = zKeyword & System.Environment.NewLine & "       'WATI' 'STW' 'STW'" &
                            System.Environment.NewLine & "       'GASI' 'STG' 'STG'"
                        Else
                            zLine2(nOper - 1) = zKeyword & System.Environment.NewLine & "       'GASI' 'STG' 'STG'" &
                            System.Environment.NewLine & "       'WATI' 'STW' 'STW'"
                        End If

                        nOper = nOper + 1
                        zKeyword = "    *MAXRATES"

                        ' Each part puts its own rate in its column and 0.0 in the other. For "W",
                        ' the WATI row is the water rate then 0.0, and the GASI row is 0.0 then
                        ' the gas rate.
                        If zArgDefNew(2) = "W" Then
                            zLine2(nOper - 1) = zKeyword & System.Environment.NewLine & "       'WATI' " & zStr1 & " 0.0" & System.Environment.NewLine &
                            "       'GASI'  0.0 " & zStr
                        Else
                            zLine2(nOper - 1) = zKeyword & System.Environment.NewLine & "       'GASI' " & zStr & " 0.0" & System.Environment.NewLine &
                            "       'WATI'  0.0 " & zStr1
                        End If

                        nOper = nOper + 1
                        zKeyword = "    *MAXTIMES"
                        ' Both day values go on one *MAXTIMES line, with the maximum injection
                        ' duration first.
                        zLine2(nOper - 1) = zKeyword & " " & zTimeLimit & " " & zARop

                        nOper = nOper + 1
                        zKeyword = "*GCONCYCLE_END"
                        zLine2(nOper - 1) = zKeyword

                        ' Passes the seven built entries; nOper is then reset so the next line
                        ' refills zLine2 from index 0.
                        Call InsertLines(zLine2, nOper, 7, qError)
                        nOper = 0

                        Call FlagLineAsTransLated(iLine, nTrans, qError)

                    End If
                End If
            Next
        End If

        ' The count returns to 0 with one blank column, so the next injector block's ReDim
        ' Preserve at count 1 reuses column 0.
        qWELLWAG = True
        nWELLWAGList_G = 0
        ReDim zWELLWAGList_AG(4, nWELLWAGList_G)

        qOK = True

Finished_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELLWAG", qError)
        Resume Finished_
    End Sub

    ''' <summary>
    ''' Translates an open/shut keyword. Each line names a well or a name root, an action and
    ''' optional completion numbers. With completion numbers the change goes to UpdatePerfStatus;
    ''' otherwise the well state is set and a matching command line is queued through
    ''' UpdateOpenList.
    ''' </summary>
    Public Sub TransLateEclipseKeyWELOPEN(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer,
                                         ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_

        Dim iLine As Integer
        Dim iBlock As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim iArg As Integer
        Dim qError As Boolean
        Dim nLen As Integer
        Dim nArgs As Integer
        Dim qBase As Boolean
        Dim qAutoDrill As Boolean
        Dim iWellName As Integer
        Dim iPosStar As Integer
        Dim iPerf() As Integer

        Dim zArgList() As String
        Dim zLine As String = ""
        Dim zInputLine As String
        Dim zWell As String = ""
        Dim zWellRoot As String
        Dim zWellNameDef As String = ""
        Dim zOpenOrShut As String
        Dim zShutMode As String
        Dim zOpenLine As String

        zOpenLine = ""

        ReDim zArgList(1)

        zInputLine = ""
        zWellRoot = ""
        zOpenOrShut = ""
        zShutMode = ""
        zOpenLine = ""

        'Get keyword limits
        getEclipseKeywordLimits(iPos, iBlock, iStart, iEnd, nLen, qError)

        FlagKeywordAsTransLated(iPos, iBlock, nTrans, nTransKey, qError)

        If nLen > 0 Then
            For iLine = iStart To iEnd
                zInputLine = EclipseDictionaryGlobals.zEclipse_AG(iLine - 1)

                If checkIfCommentLine(zInputLine) Then

                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qError)
                Else

                    Call getEclipseData.processEclipseArgumentLine(zInputLine, zArgList, nArgs, qError)

                    If nArgs > 0 Then

                        If nArgs > 1 Then
                            ' zShutMode keeps two characters and zOpenOrShut three. Because "O" is
                            ' searched for in only two characters, "STOP" (giving "ST") is not
                            ' taken as an open.
                            zShutMode = Left(zArgList(1), 2).Trim
                            zOpenOrShut = Left(zArgList(1), 3).Trim
                        Else
                            ' A line giving only a name defaults to open. The "O" test then
                            ' matches first, so the zOpenOrShut value left over from an earlier
                            ' line is never consulted.
                            zShutMode = "OPEN"
                        End If
                        zWell = zArgList(0)
                        ' Produces the root compared against each known well name. It also sets
                        ' qBase, which decides below whether well-level matching stops at the
                        ' first hit.
                        Call getNameRoot(zWell, zWellRoot, iPosStar, qBase)

                        ' Handling is well-level by default. It becomes completion-level only when
                        ' some completion number is 0 or more, with "*" counted as -1, and an
                        ' action of "AUTO" forces well-level handling again.
                        qAutoDrill = True

                        'Get perforations if any
                        If nArgs > 2 Then
                            ReDim iPerf(nArgs - 3)
                        End If

                        ' Arguments from position 3 onward are completion numbers, so argument 3
                        ' goes to iPerf(0). CInt on a non-numeric entry raises an error and ends
                        ' the block with qOK False.
                        For iArg = 3 To nArgs
                            If zArgList(iArg - 1) = "*" Then
                                iPerf(iArg - 3) = -1
                            Else
                                iPerf(iArg - 3) = CInt(zArgList(iArg - 1))
                            End If

                            If iPerf(iArg - 3) >= 0 Then
                                qAutoDrill = False
                            End If

                            If zArgList(1) = "AUTO" Then
                                qAutoDrill = True
                            End If
                        Next

                        ' Every known well name is tested against the root. The completion branch
                        ' continues through all matches, while the well-level branch stops after
                        ' its first match when qBase is False.
                        For iWellName = 1 To nWellNames_G
                            Call getWellNames(iWellName, qBase, iPosStar, zWell, zWellNameDef, qError)
                            If zWellNameDef = zWellRoot Then
                                If qAutoDrill = False Then
                                    Call UpdatePerfStatus(zWell, iWellName, iPerf, zArgList(1))
                                Else
                                    zWell = getActiveWellName(iWellName)

                                    ' "OP" gives *OPEN, and "SHU" gives *MODELSHUT ... *OFF
                                    ' followed by *SHUTIN. "STO" sets the state to *OPEN and
                                    ' queues *MODELSHUT ... *ON followed by *SHUTIN, and "AU"
                                    ' gives *AUTODRILL.
                                    If InStr(1, zShutMode, "O") > 0 Then
                                        zLine = "*OPEN "
                                        zOpenline = "*OPEN " & setWellName(zWell)
                                    ElseIf InStr(1, zOpenOrShut, "SH") > 0 Then
                                        zLine = "*SHUTIN "
                                        zOpenLine = "*MODELSHUT " & setWellName(zWell) & " *OFF" & System.Environment.NewLine & "*SHUTIN " & setWellName(zWell)
                                    ElseIf InStr(1, zOpenOrShut, "ST") > 0 Then
                                        zLine = "*OPEN "
                                        zOpenLine = "*MODELSHUT " & setWellName(zWell) & " *ON" & System.Environment.NewLine & "*SHUTIN " & setWellName(zWell)
                                    ElseIf InStr(1, zShutMode, "A") > 0 Then
                                        zLine = "*AUTODRILL "
                                        zOpenLine = "*AUTODRILL " & setWellName(zWell)
                                    Else
                                        ' An unrecognised action queues no command line, but
                                        ' UpdateWellState below is still called.
                                        zOpenLine = ""
                                    End If

                                    Call UpdateWellState(zWell, zLine, qError)

                                    If String.IsNullOrEmpty(zOpenLine) = False Then
                                        Call UpdateOpenList(zOpenLine, qError)
                                    End If

                                    If qBase = False Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Each non-comment line is flagged after all its matching wells have been
                    ' handled.
                    FlagLineAsTransLated(iLine, nTrans, qError)
                End If
            Next
        End If

        qOK = True

Finished_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELOPEN", qError)
        Resume Finished_
    End Sub

End Module
