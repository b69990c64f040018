' Translates the data records of an Eclipse WCONHIST keyword into IMEX producer state, operate
' constraints and rate history, after first marking the keyword and then each record line as
' translated. Each record is padded with defaults to eleven fields and its well is registered as a
' producer. It is then given an open or shut state, and its rates and pressures are converted to
' the current unit system. One controlling constraint is picked from the control-mode field. The
' resulting *OPERATE list is written for every well whose name matches the record's root name, and
' a time-stamped history row is appended to the matching xFHF_AG entry. Target and alter entries
' gathered across all records are handed to UpdateTargetList and UpdateAlterList only after the
' last line, and any runtime error is logged through DataImporterDebug and leaves qOK False.
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' iPos locates the keyword in zEclipse_AG, nTrans and nTransKey are counters passed through to
    ''' the translation-flagging routines, and qComments is handed on to the comment translator; qOK
    ''' reports success back to the caller.
    ''' </summary>
    Public Sub TransLateEclipseKeyWCONHIST(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' qOK is cleared before anything else so that an early exit through the error handler
        ' still reports failure.
        qOK = False
        ' Any runtime error in the routine jumps to L1, which logs it and returns without setting
        ' qOK.
        On Error GoTo L1

        Dim dBHP, dGasRate, dGasLift, dLiquidRate, dOilRate, dWaterRate As Double
        Dim dResvRate, dTHP, dVal As Double
        Dim iEnd, iKeyPos, iStartValuePos, iVfpIndex, iDash, iNumber, iArgLoop As Integer
        Dim iItem, iLast, iEcllLine, iAlter, iRateCount, iWell As Integer
        Dim qCompListAdd, qWCONGruptarClear, qCompListUsed, qDebug, qWCONShutin, qNewOpen As Boolean
        Dim qNewWell, qFound, qFirstCheck, qNeedDefault, qAllZero As Boolean
        Dim qWCONWell As Boolean = True
        Dim qComShutin As Boolean = False
        Dim iNumTarget As Integer = 0
        Dim iNumAlter As Integer = 0
        Dim iPTwellFlag As Integer = 0
        Dim iNumOperate As Integer = 0

        Dim zEclipseLine As String = ""
        Dim zNewName As String = ""
        Dim zStat As String = ""
        Dim zCtrlMode As String = ""
        Dim zHistCtlMode As String = ""
        Dim zGroupOverride As String = ""
        Dim zNewVal As String = ""
        Dim zNewOpenwell As String = ""
        Dim zWellRootName As String = ""
        Dim zCheckName As String = ""
        Dim zVfp As String = ""
        Dim zNewWell As String = ""

        ' xInputStrings receives the eleven WCONHIST fields (indices 0 to 10) after defaults are
        ' applied, while zArr keeps the raw argument text so later steps can tell an explicitly
        ' entered value from a defaulted one.
        Dim xInputStrings(10) As String
        Dim zArr(10) As String
        Dim zDefOverride(10) As String
        Dim zWellInitializationData(2) As String
        ' Holds the well name, state string, control keyword and control value, in that order, for
        ' UpdateGroupWellDefinition.
        Dim zWellOperCtrl(3) As String
        Dim zControl(14) As String
        Dim zOperateCtrl(9) As String
        Dim zMultControl(9) As String
        ' Row 0 holds the well name, row 2 the control keyword and row 3 its value, with one
        ' column per well; columns are added with ReDim Preserve, which can only grow the last
        ' dimension.
        Dim zTargetArr(3, 0) As String
        ' Row 0 holds the well name and row 1 a space-separated "oil gas water" rate string, one
        ' column per reservoir-controlled well.
        Dim zAlterArr(1, 0) As String
        ' Lists the wells whose operate list has already been rebuilt during this keyword, so a
        ' repeated well is treated as already used.
        Dim zPTWellName(0) As String

        'operate constraint strings in the order oil, water, gas, liquid, reservoir, bhp, thp
        zOperateCtrl(3) = "*OPERATE *MAX *STO "
        ' Index iAlter - 1 selects the entry here, so iAlter values 4 to 10 map to indices 3 to 9
        ' (oil, water, gas, liquid, reservoir, BHP, THP); indices 0 to 2 are never filled.
        zOperateCtrl(4) = "*OPERATE *MAX *STW "
        zOperateCtrl(5) = "*OPERATE *MAX *STG "
        zOperateCtrl(6) = "*OPERATE *MAX *STL "
        zOperateCtrl(7) = "*OPERATE *MAX *BHF "
        zOperateCtrl(8) = "*OPERATE *MIN *BHP "
        zOperateCtrl(9) = "*OPERATE *MIN *WHP "

        ' Bare control keywords indexed the same way as zOperateCtrl, used in the well control
        ' record and in the target list.
        zMultControl(3) = "*STO"
        zMultControl(4) = "*STW"
        zMultControl(5) = "*STG"
        zMultControl(6) = "*STL"
        zMultControl(7) = "*BHF"
        zMultControl(8) = "*BHP"
        zMultControl(9) = "*WHP"

        iNumTarget = 0
        iNumAlter = 0

        'default values of the WCONHIST arguments
        zDefOverride(0) = "*"
        ' Each index matches a WCONHIST field position: status defaults to 'OPEN', rates and
        ' pressures to 0.0, and the VFP and ALQ fields to 0.
        zDefOverride(1) = "'OPEN'"
        zDefOverride(2) = " "
        zDefOverride(3) = "0.0"
        zDefOverride(4) = "0.0"
        zDefOverride(5) = "0.0"
        zDefOverride(6) = "0"
        zDefOverride(7) = "0"
        zDefOverride(8) = "0.0"
        zDefOverride(9) = "0.0"
        zDefOverride(10) = "0.0"

        'get EclData position boundaries
        getEclipseKeywordLimits(iPos, iKeyPos, iStartValuePos, iEnd, iNumber, qDebug)

        'mark all the record lines in the eclipse main UI file array as translated. It will comment them out
        FlagKeywordAsTranslated(iPos, iKeyPos, nTrans, nTransKey, qDebug)

        ' With no data, no records are processed, but qOK still ends up True.
        If iNumber > 0 Then
            'There is data present so modify - if no data we continue to the next keyword as we can't handle only the keyword without data

            'now read lines from beginning of data
            For iEcllLine = iStartValuePos To iEnd

                'read in successive lines
                zEclipseLine = zEclipse_AG(iEcllLine - 1)

                ' Both flags are per line: qFound marks an existing target or alter entry, and
                ' qFirstCheck marks reservoir-rate (RE) control.
                qFound = False
                qFirstCheck = False

                'process the next line if there any items left to process
                If Not String.IsNullOrEmpty(zEclipseLine) Then

                    'translate any comment lines
                    If checkIfCommentLine(zEclipseLine) Then

                        ' Copies the Eclipse comment line into the IMEX run array rather than
                        ' treating it as a record.
                        TransLateCommentsToImex(qComments, iEcllLine + 1, iEcllLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)

                    Else

                        'read in arguments as strings and return number of items as iArgLoop
                        processEclipseArgumentLine(zEclipseLine, zArr, iArgLoop, qDebug)

                        ' A line that yields no arguments produces neither constraints nor
                        ' history.
                        If iArgLoop > 0 Then

                            'WCONHIST ( WELLNAME  STATUS  MANAGER  ORATE  WRATE  GRATE  VFP  ALQ  THP  BHP  WGRAT ) /
                            'updates all the arguments, replacing defaulted ones with the default values
                            upDateArguments(zArr, iArgLoop, zDefOverride, 11, xInputStrings, qDebug)

                            'get well name in Imex format
                            zNewName = xInputStrings(0)

                            ' When UpdateWellTypes returns True, the well is added to the local
                            ' well list and qNewPerf_G is set.
                            qNewWell = UpdateWellTypes(zNewName, "PROD")

                            'add data for intialization comment
                            zWellInitializationData(0) = "*PRODUCER "
                            zWellInitializationData(1) = ""

                            If qNewWell Then
                                UpdateLocalWellList(zNewName, zWellList_AG, iWellList_AG, nWellList_G)
                                qNewPerf_G = True
                            End If

                            'save current Eclipse status
                            zStat = xInputStrings(1).Substring(0, 2).Trim

                            'handle shutin calculation
                            zCtrlMode = xInputStrings(1).Substring(0, 3).Trim
                            If InStr(1, zCtrlMode, "SH", CompareMethod.Binary) > 0 Then
                                zWellInitializationData(2) = "*SHUTIN "

                            ElseIf InStr(1, zCtrlMode, "ST", CompareMethod.Binary) > 0 Then
                                checkwellstatus(zNewName, qComShutin)
                                If qComShutin Then
                                    zWellInitializationData(2) = "*SHUTIN "
                                Else
                                    zWellInitializationData(2) = "*MODELSHUT " & setWellName(zNewName) & " *ON" & Environment.NewLine & "*SHUTIN "
                                End If

                            ElseIf InStr(1, zStat, "O", CompareMethod.Binary) > 0 Then
                                zWellInitializationData(2) = "*OPEN "
                            End If

                            ' Stores the state chosen from the status field; it can be replaced
                            ' further down if the control value turns out to be zero.
                            UpdateWellState(zNewName, zWellInitializationData(2), qDebug)

                            'control mode string is the xInputStrings(2) value unless overridden globally
                            If qWHISTCTLOverride_G Then
                                'default to Global value
                                zHistCtlMode = zWHISTCTLMode_G
                                zStat = zHistCtlMode.Substring(0, 2).Trim

                                ' An exact "BHP" gives an empty zGroupOverride, so the "GRA" test
                                ' below cannot pick gas control for it.
                                If xInputStrings(2) = "BHP" Then
                                    zGroupOverride = ""
                                Else
                                    zGroupOverride = zHistCtlMode.Substring(0, 4).Trim
                                End If

                            Else
                                zStat = xInputStrings(2).Substring(0, 2).Trim

                                If xInputStrings(2) = "BHP" Then
                                    zGroupOverride = ""
                                Else
                                    zGroupOverride = Left(xInputStrings(2), 4).Trim
                                End If

                            End If

                            ' An iAlter of 0 means no controlling constraint has been chosen yet.
                            iAlter = 0

                            'orate, m3/day
                            dOilRate = CDbl(xInputStrings(3))
                            If IsNumeric(xInputStrings(3)) Then
                                dVal = CDbl(xInputStrings(3))
                                dOilRate = convertValue("ORAT", "", zUnits_G, dVal)
                            End If

                            'wrate, m3/day
                            dWaterRate = CDbl(xInputStrings(4))
                            If IsNumeric(xInputStrings(4)) Then
                                dVal = CDbl(xInputStrings(4))
                                dWaterRate = convertValue("WRAT", "", zUnits_G, dVal)
                            End If

                            'grate, m3/day
                            dGasRate = CDbl(xInputStrings(5))
                            If IsNumeric(xInputStrings(5)) Then
                                dVal = CDbl(xInputStrings(5))
                                dGasRate = convertValue("GRAT", "", zUnits_G, dVal)
                            End If

                            'liquid rate is oil plus water
                            dLiquidRate = 0.0
                            If CDbl(xInputStrings(3)) > 0.0 Then dLiquidRate = dLiquidRate + CDbl(xInputStrings(3))
                            If CDbl(xInputStrings(4)) > 0.0 Then dLiquidRate = dLiquidRate + CDbl(xInputStrings(4))

                            'reservoir rate is oil plus water plus gas
                            dResvRate = 0.0
                            If CDbl(xInputStrings(3)) > 0.0 Then dResvRate = dResvRate + CDbl(xInputStrings(3))
                            If CDbl(xInputStrings(4)) > 0.0 Then dResvRate = dResvRate + CDbl(xInputStrings(4))
                            If CDbl(xInputStrings(5)) > 0.0 Then dResvRate = dResvRate + CDbl(xInputStrings(5))

                            'alq m3/day
                            dGasLift = 0.0
                            ' dGasLift keeps the unconverted ALQ value for the history row, while
                            ' the converted value goes to the gas-lift output below.
                            If IsNumeric(xInputStrings(7)) Then dGasLift = CDbl(xInputStrings(7))

                            'If argument field is real, convert it - Note that value can be zero which is fine
                            If IsNumeric(xInputStrings(7)) Then

                                ' Only a nonzero ALQ appends the well name to zWellListOutput and
                                ' the converted rate to zGasLiftValue, keeping both
                                ' space-separated lists in step.
                                If CDbl(xInputStrings(7)) <> 0 Then
                                    dVal = CDbl(xInputStrings(7))
                                    dVal = convertValue("GRAT", "", zUnits_G, dVal)

                                    'add in definition of gas lift well type and gas rate equivalent
                                    zWellListOutput = zWellListOutput & setWellName(xInputStrings(0)) & " "
                                    zGasLiftValue = zGasLiftValue & " " & dVal.ToString
                                End If

                            End If

                            'bhp
                            dBHP = 0.0
                            ' Field 10 (index 9) is BHP and field 9 (index 8) is THP; both stay
                            ' 0.0 when not numeric.
                            If IsNumeric(xInputStrings(9)) Then
                                dBHP = CDbl(xInputStrings(9))
                                dBHP = convertValue("PRES", "", zUnits_G, dBHP)
                            End If

                            'thp
                            dTHP = 0.0
                            If IsNumeric(xInputStrings(8)) Then
                                dTHP = CDbl(xInputStrings(8))
                                dTHP = convertValue("PRES", "", zUnits_G, dTHP)
                            End If

                            'select the controlling rate from the control mode
                            If InStr(1, zStat, "O", CompareMethod.Binary) > 0 Then
                                iAlter = 4
                                zNewVal = dOilRate.ToString
                                If zNewVal = "0" Then zNewVal = "0.000"

                            ElseIf InStr(1, zStat, "W", CompareMethod.Binary) > 0 Then
                                iAlter = 5
                                zNewVal = dWaterRate.ToString
                                If zNewVal = "0" Then zNewVal = "0.000"

                            ElseIf InStr(1, zGroupOverride, "GRA", CompareMethod.Binary) > 0 Then
                                iAlter = 6
                                zNewVal = dGasRate.ToString
                                If zNewVal = "0" Then zNewVal = "0.000"

                            ElseIf InStr(1, zStat, "L", CompareMethod.Binary) > 0 Then
                                iAlter = 7
                                zNewVal = dLiquidRate.ToString

                            ElseIf InStr(1, zStat, "RE", CompareMethod.Binary) > 0 Then
                                iAlter = 8
                                zNewVal = dResvRate.ToString
                                qFirstCheck = True

                            ElseIf InStr(1, zStat, "B", CompareMethod.Binary) > 0 Then
                                iAlter = 9
                                zNewVal = dBHP.ToString
                                If zNewVal = "0" Then zNewVal = "0.000"

                            ElseIf InStr(1, zStat, "T", CompareMethod.Binary) > 0 Then
                                iAlter = 10
                                zNewVal = dTHP.ToString
                                If zNewVal = "0" Then zNewVal = "0.000"

                            End If

                            'update the control mode
                            UpdateWellControlMode(zNewName, zStat, qDebug)

                            'check for a constraint data only well
                            If CDbl(zNewVal) = 0.0 And zWellInitializationData(2) = "*OPEN " Then
                                checkwellstatus(zNewName, qComShutin)
                                If qComShutin Then
                                    zWellInitializationData(2) = "*SHUTIN "
                                Else
                                    zWellInitializationData(2) = "*MODELSHUT " & setWellName(zNewName) & " *ON" & Environment.NewLine & "*SHUTIN "
                                End If
                                UpdateWellState(zNewName, zWellInitializationData(2), qDebug)
                            End If

                            zWellOperCtrl(0) = zNewName
                            zWellOperCtrl(1) = zWellInitializationData(2)
                            ' For example iAlter 4 picks zMultControl(3), "*STO".
                            zWellOperCtrl(2) = zMultControl(iAlter - 1)
                            zWellOperCtrl(3) = zNewVal

                            'VFP table number
                            If iArgLoop > 6 Then
                                If IsNumeric(xInputStrings(6)) Then
                                    zVfp = CheckVFPINDEX("VFPPROD", xInputStrings(6))
                                    iVfpIndex = CInt(zVfp)
                                    If iVfpIndex = 0 Then
                                        'RestorePreviousValue() checks to see if this keyword already exists with the same value
                                        RestorePreviousValue(xInputStrings(0), iVfpIndex, 23, qDebug)
                                    End If
                                End If
                            End If

                            ' Every known well whose check name equals the record's root name
                            ' receives the record, so one record can set up several wells.
                            If nWellNames_G > 0 Then

                                'get root of the target well name
                                qNewOpen = WellNameRoot(zNewName, zWellRootName, iDash)

                                For iWell = 1 To nWellNames_G

                                    ' The constraint count restarts for each matching well, so
                                    ' zControl is rebuilt per well.
                                    iNumOperate = 0
                                    getWellNames(iWell, qNewOpen, iDash, zNewWell, zCheckName, qDebug)

                                    If zWellRootName = zCheckName Then
                                        ' Overwriting field 0 makes the later operate-list calls
                                        ' and UpdateWellProperty use the matched well name.
                                        xInputStrings(0) = zNewWell
                                        zWellOperCtrl(0) = zNewWell

                                        ' Returns the flags that decide below whether the operate
                                        ' list is rebuilt and whether the target or alter lists
                                        ' are updated.
                                        UpdateGroupWellDefinition(zWellOperCtrl, zWCONHISTWellList_AG, nWCONHISTWellList_G, iVfpIndex.ToString, qCompListUsed, qCompListAdd, qWCONGruptarClear, qWCONShutin, qWCONWell)

                                        'check whether the well is already on the local list
                                        If iPTwellFlag > 0 Then
                                            For iItem = 1 To iPTwellFlag
                                                If zNewWell = zPTWellName(iItem - 1) Then qCompListUsed = True
                                            Next
                                        End If

                                        ' Only a *MODELSHUT ... *ON state is added to the open
                                        ' list, with the well name appended, so that model status
                                        ' is kept.
                                        If Not qCompListUsed And Not qWCONShutin And Not qComShutin Then
                                            If InStr(1, zWellInitializationData(2), "MODEL", CompareMethod.Binary) > 0 And InStr(1, zWellInitializationData(2), "ON", CompareMethod.Binary) > 0 Then
                                                'need to ensure that model status is not removed in adding to the completions list
                                                zNewOpenwell = zWellInitializationData(2) & setWellName(zNewName)
                                                UpdateOpenList(zNewOpenwell, qDebug)
                                            End If
                                        End If

                                        ' Rebuilds the operate list when the well is already in
                                        ' use, must not be added to the completion list, or is not
                                        ' a WCONHIST well.
                                        If qCompListUsed Or Not qCompListAdd Or Not qWCONWell Then
                                            'add new well to local list
                                            iPTwellFlag = iPTwellFlag + 1
                                            ReDim Preserve zPTWellName(iPTwellFlag - 1)
                                            zPTWellName(iPTwellFlag - 1) = zNewWell
                                            qAllZero = True
                                            qNeedDefault = True

                                            'reservoir control - add the oil, water and gas constraints
                                            If qFirstCheck Then
                                                iAlter = 0
                                                For iItem = 4 To 6
                                                    iNumOperate = iNumOperate + 1
                                                    If iItem = 4 Then
                                                        zControl(iNumOperate - 1) = zOperateCtrl(iItem - 1) & dOilRate.ToString
                                                    ElseIf iItem = 5 Then
                                                        zControl(iNumOperate - 1) = zOperateCtrl(iItem - 1) & dWaterRate.ToString
                                                    ElseIf iItem = 6 Then
                                                        zControl(iNumOperate - 1) = zOperateCtrl(iItem - 1) & dGasRate.ToString
                                                    End If
                                                Next
                                                qNeedDefault = False
                                            End If

                                            'add the controlling constraint
                                            If iAlter <> 0 Then
                                                iNumOperate = iNumOperate + 1
                                                If Val(zNewVal) > 0 Then
                                                    qAllZero = False
                                                ElseIf zWellInitializationData(2) = "*OPEN " Then
                                                    checkwellstatus(zNewName, qComShutin)
                                                    If qComShutin Then
                                                        zWellInitializationData(2) = "*SHUTIN "
                                                    Else
                                                        zWellInitializationData(2) = "*MODELSHUT " & setWellName(zNewName) & " *ON" & Environment.NewLine & "*SHUTIN "
                                                    End If
                                                End If
                                                zControl(iNumOperate - 1) = zOperateCtrl(iAlter - 1) & zNewVal
                                                qNeedDefault = False
                                            End If

                                            'no control found yet - use the first rate that is not a default
                                            If qNeedDefault Then
                                                If iArgLoop > 7 Then
                                                    iLast = 8
                                                Else
                                                    iLast = iArgLoop
                                                End If
                                                For iItem = 4 To iLast
                                                    If iItem <> iAlter Then
                                                        If IsNumeric(zArr(iItem - 1)) Then
                                                            If zArr(iItem - 1) <> zDefOverride(iItem - 1) Then
                                                                If Val(xInputStrings(iItem - 1)) > 0 Then qAllZero = False
                                                                iNumOperate = iNumOperate + 1
                                                                zControl(iNumOperate - 1) = zOperateCtrl(iItem - 1) & xInputStrings(iItem - 1)
                                                                qNeedDefault = False
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' The last field for the pressure fallback is 10 when
                                            ' nothing has been added yet or more than ten
                                            ' arguments were given, otherwise iArgLoop.
                                            If iNumOperate = 0 Or iArgLoop > 10 Then
                                                iLast = 10
                                            Else
                                                iLast = iArgLoop
                                            End If

                                            'still no control - use the pressure constraint
                                            If qNeedDefault Then
                                                If iLast > 9 Then
                                                    If Not IsNumeric(zArr(9)) Then iLast = 9
                                                End If
                                                For iItem = iLast To iLast
                                                    If iItem <> iAlter Then
                                                        If iNumOperate = 0 And qAllZero Then qAllZero = False
                                                        iNumOperate = iNumOperate + 1
                                                        zControl(iNumOperate - 1) = zOperateCtrl(iItem - 1) & xInputStrings(iItem - 1)
                                                    End If
                                                Next
                                            End If

                                            ' Reservoir control ends the list with an
                                            ' *OPERATE-HIST line naming the well, after its three
                                            ' rate constraints.
                                            If qFirstCheck Then
                                                iNumOperate = iNumOperate + 1
                                                zControl(iNumOperate - 1) = "*OPERATE-HIST '" & zNewWell & "' *RSV"
                                            End If

                                            'replace the well's operate list with the new constraints
                                            ResetOperateList(xInputStrings(0), qDebug, -99999)
                                            For iItem = 1 To iNumOperate
                                                If iItem = 1 Then
                                                    UpdateOperateList(zWellInitializationData, True, xInputStrings(0), zControl(iItem - 1), qDebug)
                                                Else
                                                    UpdateOperateList(zWellInitializationData, False, xInputStrings(0), zControl(iItem - 1), qDebug)
                                                End If
                                            Next
                                        End If

                                        ' The target and alter lists are only updated for wells
                                        ' not already used and allowed onto the completion list.
                                        If Not qCompListUsed And qCompListAdd Then

                                            ' A reservoir-controlled well stores its rates in oil,
                                            ' gas, water order, which differs from the oil, water,
                                            ' gas order of its operate lines. An existing entry
                                            ' for the well is overwritten rather than duplicated.
                                            If qFirstCheck Then
                                                'alter list holds oil, gas and water rates
                                                If iNumAlter > 0 Then
                                                    For iItem = 1 To iNumAlter
                                                        If zNewWell = zAlterArr(0, iItem - 1) Then
                                                            zAlterArr(0, iItem - 1) = zNewWell
                                                            zAlterArr(1, iItem - 1) = dOilRate.ToString & " " & dGasRate.ToString & " " & dWaterRate.ToString
                                                            qFound = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If

                                                If Not qFound Then
                                                    iNumAlter = iNumAlter + 1
                                                    ReDim Preserve zAlterArr(1, iNumAlter - 1)
                                                    zAlterArr(0, iNumAlter - 1) = zNewWell
                                                    zAlterArr(1, iNumAlter - 1) = dOilRate.ToString & " " & dGasRate.ToString & " " & dWaterRate.ToString
                                                End If

                                            Else
                                                'target list holds the control and its value
                                                If iNumTarget > 0 Then
                                                    For iItem = 1 To iNumTarget
                                                        If zNewWell = zTargetArr(0, iItem - 1) Then
                                                            zTargetArr(0, iItem - 1) = zNewWell
                                                            zTargetArr(2, iItem - 1) = zMultControl(iAlter - 1)
                                                            zTargetArr(3, iItem - 1) = zNewVal
                                                            qFound = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If

                                                If Not qFound Then
                                                    iNumTarget = iNumTarget + 1
                                                    ReDim Preserve zTargetArr(3, iNumTarget - 1)
                                                    zTargetArr(0, iNumTarget - 1) = zNewWell
                                                    zTargetArr(2, iNumTarget - 1) = zMultControl(iAlter - 1)
                                                    zTargetArr(3, iNumTarget - 1) = zNewVal
                                                End If

                                            End If

                                        End If

                                    End If

                                Next

                            End If

                            ' Uses whichever name field 0 holds last, the original record name or
                            ' the last matched well, with the VFP index as property 23.
                            UpdateWellProperty(xInputStrings(0), iVfpIndex.ToString, 23, qDebug)

                        End If

                        'save the time rate history for the well
                        If iArgLoop > 0 Then

                            ' The root is computed again for the history, and zNewName is
                            ' overwritten by each candidate from getWellNames.
                            getNameRoot(zNewName, zWellRootName, iDash, qNewOpen)

                            For iWell = 1 To nWellNames_G

                                getWellNames(iWell, qNewOpen, iDash, zNewName, zCheckName, qDebug)

                                If zCheckName = zWellRootName Then

                                    ' With no history entries at all, the well loop stops at once.
                                    If iFHF_G = 0 Then Exit For

                                    ' The search stops at the entry whose name matches the
                                    ' candidate well.
                                    For iItem = 1 To iFHF_G
                                        If xFHF_AG(iItem - 1).zName = zNewName Then Exit For
                                    Next

                                    'extend the history arrays if full
                                    If xFHF_AG(iItem - 1).iTimeRates > UBound(xFHF_AG(iItem - 1).zTimeRates, 1) Then
                                        iRateCount = UBound(xFHF_AG(iItem - 1).zTimeRates, 1) + 10
                                        ReDim Preserve xFHF_AG(iItem - 1).zTimeRates(iRateCount - 1)
                                        ReDim Preserve xFHF_AG(iItem - 1).dTimeRates(8, iRateCount - 1)
                                        ReDim Preserve xFHF_AG(iItem - 1).dWEFAC(iRateCount - 1)
                                    End If

                                    xFHF_AG(iItem - 1).zName = zNewName
                                    xFHF_AG(iItem - 1).qUsed = True
                                    ' The row count is incremented before the row is filled, so
                                    ' rows occupy indices 0 to iTimeRates - 1.
                                    iRateCount = xFHF_AG(iItem - 1).iTimeRates + 1
                                    xFHF_AG(iItem - 1).iTimeRates = iRateCount
                                    ' The row holds the control-mode text, then the simulation
                                    ' time, converted oil, water and gas, the raw liquid sum, raw
                                    ' gas lift and converted BHP. When more than ten arguments
                                    ' were given, row 7 also holds field 11 as entered.
                                    xFHF_AG(iItem - 1).zTimeRates(iRateCount - 1) = xInputStrings(2)
                                    xFHF_AG(iItem - 1).dTimeRates(0, iRateCount - 1) = dCurrSimulTime_G
                                    xFHF_AG(iItem - 1).dTimeRates(1, iRateCount - 1) = dOilRate
                                    xFHF_AG(iItem - 1).dTimeRates(2, iRateCount - 1) = dWaterRate
                                    xFHF_AG(iItem - 1).dTimeRates(3, iRateCount - 1) = dGasRate
                                    xFHF_AG(iItem - 1).dTimeRates(4, iRateCount - 1) = dLiquidRate
                                    xFHF_AG(iItem - 1).dTimeRates(5, iRateCount - 1) = dGasLift
                                    xFHF_AG(iItem - 1).dTimeRates(6, iRateCount - 1) = dBHP
                                    If iArgLoop > 10 Then
                                        If IsNumeric(xInputStrings(10)) Then
                                            xFHF_AG(iItem - 1).dTimeRates(7, iRateCount - 1) = CDbl(xInputStrings(10))
                                        End If
                                    End If

                                End If

                            Next

                        End If

                    End If

                End If

                ' Resets the flag before the next record line.
                qAllZero = False

                'flag this line as handled
                FlagLineAsTranslated(iEcllLine, nTrans, qDebug)

            Next

            'empty the target and alter lists into the stored lists
            If iNumTarget <> 0 Then UpdateTargetList(zTargetArr, iNumTarget, qDebug)
            If iNumAlter <> 0 Then UpdateAlterList(zAlterArr, iNumAlter, qDebug)

        End If

        ' Reached only when every step finished without a runtime error.
        qOK = True
L0:
        Return
L1:
        ' The log entry carries the error text and the routine name; Resume L0 then clears the
        ' error and exits with qOK still False.
        Call DataImporterDebug("DEBUG", ErrorToString() & " " & "in ECLipse2ImexSCHEDULE" & " - TransLateEclipseKeyWCONHIST", qDebug)
        Resume L0

    End Sub

End Module
