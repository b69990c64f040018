Partial Module Eclipse2ImexSCHEDULE
    Public Sub TransLateEclipseKeyWCONINJE(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        ' qOK starts False and is set True only after the last step, so any runtime error routed
        ' to Err_Handler leaves it False.
        qOK = False
        On Error GoTo Err_Handler
        Dim iLine As Integer
        Dim i As Integer
        Dim m As Integer
        Dim iCheck As Integer
        Dim ioftype As Integer
        Dim rateIndex As Integer
        Dim nWellLen As Integer
        Dim nPos As Integer
        Dim nArgs As Integer
        Dim qOK1 As Boolean
        Dim qName As Boolean
        Dim qNewWell As Boolean
        Dim qOpen As Boolean
        Dim qPres As Boolean
        Dim qHistory As Boolean
        Dim qSkipOper As Boolean
        Dim nRateNeeded As Boolean
        Dim WellRoot As String = ""
        Dim fCheck As Double
        Dim WellType As String = ""
        Dim WellTypeLog As String = ""
        Dim WellName As String = ""
        Dim UnitLine As String = ""
        Dim cmode As String = ""
        Dim cmode1 As String = ""
        Dim zunit1 As String
        Dim zunit2 As String
        Dim vfpIndex As Integer
        Dim ProductionWellName As String = ""
        Dim BaseName As String = ""
        Dim lDefault As Boolean
        Dim lWellTypeList As Boolean
        'strings for open data
        Dim OPENWellName As String = ""
        Dim nEntry As Integer
        Dim iend As Integer
        ' One slot per WCONINJE field used below; zArgument, Argument and zDefault all share this
        ' width.
        Const nArgMax As Integer = 10
        Dim ikeyStart As Integer
        Dim mRow As Integer
        Dim ipos_max As Integer
        ' These flags are initialised once, not per record, so each record sees the values left by
        ' the previous UpdateWellDefinitionLog call.
        qNewWell = True
        qOpen = False
        qPres = False
        qHistory = False
        qSkipOper = True
        'updating arguments
        Dim zArgument(0 To nArgMax - 1) As String
        Dim Argument(0 To nArgMax - 1) As String
        Dim zDefault(0 To nArgMax - 1) As String
        Dim KeyWord(0 To 2) As String
        ' Holds the constraint lines for one record in write order; each constraint type is
        ' written at most once, so at most four slots are filled.
        Dim well(0 To 14) As String
        Dim wellDataIn(0 To 3) As String
        ' Row 0 holds the well name, row 2 the constraint keyword and row 3 its value; the column
        ' count grows by one per collected well.
        Dim ErrorCheck(0 To 3, 0 To 0) As String
        nEntry = 0
        ' Defaults by slot, as used below: 0 well name, 1 injected fluid, 2 status, 3 control
        ' mode, 4 surface rate, 5 reservoir rate, 6 BHP limit, 7 THP limit, 8 VFP table.
        zDefault(0) = "*" 'well name
        zDefault(1) = "*"
        zDefault(2) = "'OPEN'"
        zDefault(3) = "*" 'cmode
        zDefault(4) = "1.0E+20"
        zDefault(5) = "1.0E+20"

        ' The BHP default depends on zUnits_G: FIELD, METRIC, or any other setting.
        If zUnits_G = "FIELD" Then
            zDefault(6) = "1.0E+05"
        ElseIf zUnits_G = "METRIC" Then
            zDefault(6) = "6895"
        Else
            zDefault(6) = "6804"
        End If
        zDefault(7) = "1.0E+20"
        zDefault(8) = "0"
        zDefault(9) = "0.0"

        ' Finds where this keyword's data starts and ends; iend to mRow are the record lines that
        ' follow.
        getEclipseKeywordLimits(iPos, ikeyStart, iend, mRow, ipos_max, qOK1)

        ' The keyword line is marked as translated before its records are processed.
        FlagKeywordAsTransLated(iPos, ikeyStart, nTrans, nTransKey, qOK1)

        If ipos_max > 0 Then
            For iLine = iend To mRow

                ' Line numbers here are 1-based, while zEclipse_AG is indexed from 0.
                UnitLine = EclipseDictionaryGlobals.zEclipse_AG(iLine - 1)
                'if a comment line just write it
                If checkIfCommentLine(UnitLine) = True Then

                    ' Comment lines are copied across to the IMEX output instead of being parsed.
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOK1)

                Else ' translate the data into Imex - pattern matching
                    'update arguments
                    getEclipseData.processEclipseArgumentLine(UnitLine, Argument, nArgs, qOK1)
                    If nArgs > 0 Then
                        ' Merges the parsed fields with zDefault into zArgument, so later steps
                        ' can rely on filled slots. Argument still holds the raw fields and is
                        ' used below to tell given values from defaults.
                        Call upDateArguments(Argument, nArgs, zDefault, nArgMax, zArgument, qOK1)

                        WellName = zArgument(0)
                        ' QE300_G decides whether *MOBWEIGHT is added to the injector keyword.
                        If QE300_G Then
                            KeyWord(0) = "*INJECTOR "
                        Else
                            KeyWord(0) = "*INJECTOR *MOBWEIGHT "
                        End If
                        'first argument if well name 
                        'second argument is the injected fluid
                        If String.IsNullOrEmpty(zArgument(1)) Then
                            ioftype = 0
                        Else
                            ioftype = zArgument(1).Length
                        End If
                        ' Only the first two characters of the fluid are tested, checked in the
                        ' order O, G, W. For example "WATER" gives "WA", which fails O and G and
                        ' matches W, so the result is *WATER/INJW. If nothing matches, WellType
                        ' keeps the previous record's value.
                        If ioftype > 1 Then
                            cmode = zArgument(1).Substring(0, 2).Trim
                        Else
                            cmode = zArgument(1).Substring(0, ioftype).Trim
                        End If
                        If InStr(1, cmode, "O") > 0 Then
                            WellType = "*OIL"
                            WellTypeLog = "INJO"
                        ElseIf InStr(1, cmode, "G") > 0 Then
                            WellType = "*GAS"
                            WellTypeLog = "INJG"
                        ElseIf InStr(1, cmode, "W") > 0 Then
                            WellType = "*WATER"
                            WellTypeLog = "INJW"
                        End If

                        ' A True result marks new perforation data as pending and adds the well to
                        ' the local well list.
                        lWellTypeList = UpdateWellTypes(WellName, WellTypeLog)

                        If lWellTypeList = True Then
                            qNewPerf_G = True
                            Call UpdateLocalWellList(WellName, zWellList_AG, iWellList_AG, nWellList_G)
                        End If

                        ' add incomp
                        KeyWord(1) = "*INCOMP " & WellType

                        ' transLate value
                        If IsNumeric(zArgument(6)) Then
                            fCheck = CDbl(zArgument(6))
                            zunit1 = "PRES"
                            zunit2 = ""
                            fCheck = convertValue(zunit1, zunit2, zUnits_G, fCheck)
                            zArgument(6) = fCheck.ToString
                        End If
                        If IsNumeric(zArgument(7)) Then
                            fCheck = CDbl(zArgument(7))
                            zunit2 = "PRES"
                            zunit1 = ""
                            fCheck = convertValue(zunit2, zunit1, zUnits_G, fCheck)
                            zArgument(7) = fCheck.ToString
                        End If

                        ' The VFP table number is mapped through CheckVFPINDEX and parsed back to
                        ' an integer. It is stored as well property 23 here and again after the
                        ' record.
                        If IsNumeric(zArgument(8)) Then
                            ProductionWellName = CheckVFPINDEX("VFPINJ", zArgument(8))
                            vfpIndex = CInt(ProductionWellName)
                        End If

                        UpdateWellProperty(zArgument(0), vfpIndex.ToString, 23, qOK1)

                        ' find out wether it operates on rate or pressure??
                        If String.IsNullOrEmpty(zArgument(3)) Then
                            ioftype = 0
                        Else
                            ioftype = zArgument(3).Length
                        End If
                        ' The control mode is reduced to its first two characters (cmode) and
                        ' first three characters (cmode1), or fewer for shorter text.
                        If ioftype > 2 Then
                            cmode = zArgument(3).Substring(0, 2).Trim
                            cmode1 = zArgument(3).Substring(0, 3).Trim
                        Else
                            If ioftype > 1 Then
                                cmode = zArgument(3).Substring(0, 2).Trim
                                cmode1 = zArgument(3).Substring(0, ioftype).Trim
                            Else
                                cmode = zArgument(3).Substring(0, ioftype).Trim
                                cmode1 = zArgument(3).Substring(0, ioftype).Trim
                            End If
                        End If
                        nWellLen = 0
                        rateIndex = 0

                        ' Selects the primary control: "RATE" gives cmode1 "RAT", so index 5
                        ' (surface rate). "RESV" gives "RES", so 6 (reservoir rate). "BHP" gives
                        ' cmode "BH", so 7. "THP" gives "TH", so 8. Anything else leaves 0.
                        If InStr(1, cmode1, "RA") > 0 Then
                            rateIndex = 5
                        ElseIf InStr(1, cmode1, "RE") > 0 Then
                            rateIndex = 6
                        ElseIf InStr(1, cmode, "B") > 0 Then
                            rateIndex = 7
                        ElseIf InStr(1, cmode, "T") > 0 Then
                            rateIndex = 8
                        End If

                        ' Pass 1 writes only the primary control, so it lands first in the well
                        ' array. Pass 2 appends the other limits. For example, a RATE well gets
                        ' its rate line in pass 1, then BHP and possibly reservoir rate and THP in
                        ' pass 2.
                        For iCheck = 1 To 2
                            nRateNeeded = False
                            If iCheck = 2 Then
                                ' In pass 2 a secondary surface rate is added only if the raw
                                ' field was given, is numeric, differs from the default text and
                                ' is positive. A field filled only by the default therefore never
                                ' adds a constraint.
                                If rateIndex <> 5 And nArgs > 4 Then
                                    If IsNumeric(Argument(4)) Then
                                        If Argument(4) <> zDefault(4) AndAlso CDbl(Argument(4)) > 0 Then
                                            nRateNeeded = True
                                        End If
                                    End If
                                End If
                            End If
                            If (rateIndex = 5 And iCheck = 1) Or nRateNeeded = True Then
                                nWellLen = nWellLen + 1
                                ' Oil and water surface rates are both converted with the "STO"
                                ' unit, and gas with "GRAT". The converted value is written back
                                ' to zArgument(4), so the WAG list and definition log below see
                                ' the converted rate.
                                If WellType = "*OIL" Then
                                    fCheck = CDbl(zArgument(4))

                                    zunit2 = "STO"
                                    zunit1 = ""
                                    fCheck = convertValue(zunit2, zunit1, zUnits_G, fCheck)
                                    zArgument(4) = fCheck.ToString

                                    well(nWellLen - 1) = "*OPERATE *MAX *STO " & zArgument(4)
                                ElseIf WellType = "*GAS" Then
                                    fCheck = CDbl(zArgument(4))

                                    zunit2 = "GRAT"
                                    zunit1 = ""
                                    fCheck = convertValue(zunit2, zunit1, zUnits_G, fCheck)
                                    zArgument(4) = fCheck.ToString

                                    well(nWellLen - 1) = "*OPERATE *MAX *STG " & zArgument(4)
                                ElseIf WellType = "*WATER" Then
                                    fCheck = CDbl(zArgument(4))

                                    zunit2 = "STO"
                                    zunit1 = ""
                                    fCheck = convertValue(zunit2, zunit1, zUnits_G, fCheck)
                                    zArgument(4) = fCheck.ToString

                                    well(nWellLen - 1) = "*OPERATE *MAX *STW " & zArgument(4)
                                ElseIf WellType = "*SOLVENT" Then
                                    fCheck = CDbl(zArgument(4))

                                    zunit2 = "GRAT"
                                    zunit1 = ""
                                    fCheck = convertValue(zunit2, zunit1, zUnits_G, fCheck)
                                    zArgument(4) = fCheck.ToString

                                    well(nWellLen - 1) = "*OPERATE *MAX *STS " & zArgument(4)
                                End If
                            End If
                            nRateNeeded = False
                            If iCheck = 2 Then
                                ' Reservoir rate follows the same rule as surface rate, using the
                                ' raw slot 5. The value is written without unit conversion.
                                If rateIndex <> 6 And nArgs > 5 Then
                                    If IsNumeric(Argument(5)) Then
                                        If Argument(5) <> zDefault(5) And CInt(Argument(5)) > 0 Then
                                            nRateNeeded = True
                                        End If
                                    End If
                                End If
                            End If
                            If (rateIndex = 6 And iCheck = 1) Or nRateNeeded = True Then
                                nWellLen = nWellLen + 1
                                If WellType = "*OIL" Then
                                    well(nWellLen - 1) = "*OPERATE *MAX *BHO " & zArgument(5)
                                ElseIf WellType = "*GAS" Then
                                    well(nWellLen - 1) = "*OPERATE *MAX *BHG " & zArgument(5)
                                ElseIf WellType = "*WATER" Then
                                    well(nWellLen - 1) = "*OPERATE *MAX *BHW " & zArgument(5)
                                ElseIf WellType = "*SOLVENT" Then
                                    well(nWellLen - 1) = "*OPERATE *MAX *BHS " & zArgument(5)
                                End If
                            End If
                            'must alwaYS BE WRITTEN
                            If (rateIndex = 7 And iCheck = 1) Or (rateIndex <> 7 And iCheck = 2) Then
                                nWellLen = nWellLen + 1
                                well(nWellLen - 1) = "*OPERATE *MAX *BHP " & zArgument(6)
                            End If
                            nRateNeeded = False
                            If iCheck = 2 Then
                                ' A secondary THP limit is added whenever the raw slot 7 is
                                ' numeric; there is no positivity or default check here.
                                If rateIndex <> 8 And nArgs > 7 Then
                                    If IsNumeric(Argument(7)) Then
                                        nRateNeeded = True
                                    End If
                                End If
                            End If

                            If (rateIndex = 8 And iCheck = 1) Or nRateNeeded = True Then
                                nWellLen = nWellLen + 1
                                well(nWellLen - 1) = "*OPERATE *MAX *WHP " & zArgument(7)
                            End If

                        Next iCheck

                        ' Every record appends a WAG entry: row 0 name, row 1 water rate or row 2
                        ' gas rate, row 3 BHP and row 4 THP. ReDim Preserve can only grow the last
                        ' dimension, which is why entries are columns.
                        qWELLWAG = True
                        nWELLWAGList_G = nWELLWAGList_G + 1
                        ReDim Preserve zWELLWAGList_AG(0 To 4, 0 To nWELLWAGList_G - 1)
                        zWELLWAGList_AG(0, nWELLWAGList_G - 1) = zArgument(0)
                        If WellType = "*WATER" Then
                            zWELLWAGList_AG(1, nWELLWAGList_G - 1) = zArgument(4)
                        ElseIf WellType = "*GAS" Then
                            zWELLWAGList_AG(2, nWELLWAGList_G - 1) = zArgument(4)
                        End If
                        If IsNumeric(zArgument(6)) Then
                            zWELLWAGList_AG(3, nWELLWAGList_G - 1) = zArgument(6)
                        End If
                        If IsNumeric(zArgument(7)) Then
                            zWELLWAGList_AG(4, nWELLWAGList_G - 1) = zArgument(7)
                        End If

                        'check for shut, open or drill
                        If String.IsNullOrEmpty(zArgument(2)) Then
                            ioftype = 0
                        Else
                            ioftype = zArgument(2).Length
                        End If
                        ' Status is read from slot 2 the same way as the control mode. The default
                        ' "'OPEN'" gives cmode "'O", which lands on *OPEN. "SHUT" gives cmode1
                        ' "SHU", and "STOP" gives "STO"; both map to *SHUTIN. "AUTO" gives cmode
                        ' "AU", which maps to *AUTODRILL. If none matches, KeyWord(2) keeps the
                        ' previous record's status.
                        If ioftype > 2 Then
                            cmode = zArgument(2).Substring(0, 2).Trim
                            cmode1 = zArgument(2).Substring(0, 3).Trim
                        Else
                            If ioftype > 1 Then
                                cmode = zArgument(2).Substring(0, 2).Trim
                                cmode1 = zArgument(2).Substring(0, ioftype).Trim
                            Else
                                cmode = zArgument(2).Substring(0, ioftype).Trim
                                cmode1 = zArgument(2).Substring(0, ioftype).Trim
                            End If
                        End If
                        If InStr(1, cmode, "A") > 0 Then
                            KeyWord(2) = "*AUTODRILL "
                        ElseIf InStr(1, cmode1, "SH") > 0 Or nWellLen = 0 Then
                            KeyWord(2) = "*SHUTIN "
                        ElseIf InStr(1, cmode, "O") > 0 Then
                            KeyWord(2) = "*OPEN "
                        ElseIf InStr(1, cmode1, "ST") > 0 Then
                            KeyWord(2) = "*SHUTIN "
                        End If
                        '==========================================================
                        ' need to write back the well status section - this well 
                        UpdateWellState(WellName, KeyWord(2), qOK1)

                        wellDataIn(0) = WellName
                        wellDataIn(1) = KeyWord(2)
                        If rateIndex = 5 Then
                            wellDataIn(2) = WellType
                            wellDataIn(3) = zArgument(4)
                        ElseIf rateIndex = 6 Then
                            ' The reservoir-rate label is built from the fluid's first letter, so
                            ' "*WATER" gives "*BHW" and "*GAS" gives "*BHG". If rateIndex is 0,
                            ' slots 2 and 3 keep the previous record's values.
                            wellDataIn(2) = "*BH" & Mid(WellType, 2, 1)
                            wellDataIn(3) = zArgument(5)
                        ElseIf rateIndex = 7 Then
                            wellDataIn(2) = "*BHP"
                            wellDataIn(3) = zArgument(6)
                        ElseIf rateIndex = 8 Then
                            wellDataIn(2) = "*WHP"
                            wellDataIn(3) = zArgument(7)
                        End If
                        ' The flags after this call decide below whether the operate list is
                        ' rewritten and whether the well is collected for the target check.
                        UpdateWellDefinitionLog(wellDataIn, Ecl2ImexGlobals.zWCONINJHWellList_AG, Ecl2ImexGlobals.nWCONINJHWellList_G, "WCONINJE", CInt(vfpIndex.ToString), qNewWell, qOpen, qPres, qHistory, qSkipOper)
                        '==========================================================
                        If qNewWell = True Or qOpen = False Or qSkipOper = False Then
                            ResetOperateList(zArgument(0), qOK1, -99999)
                            For i = 1 To nWellLen
                                If i = 1 Then
                                    lDefault = True
                                    UpdateOperateList(KeyWord, lDefault, zArgument(0), well(i - 1), qOK1)
                                Else
                                    lDefault = False
                                    UpdateOperateList(KeyWord, lDefault, zArgument(0), well(i - 1), qOK1)
                                End If
                            Next i
                        End If
                        ' Wells already defined and open are collected into ErrorCheck with their
                        ' primary constraint. These go to UpdateTargetList after the loop instead
                        ' of rewriting the operate list.
                        If qNewWell = False And qOpen = True Then
                            nEntry = nEntry + 1
                            ReDim Preserve ErrorCheck(0 To 3, 0 To nEntry - 1)
                            ErrorCheck(0, nEntry - 1) = WellName
                            If rateIndex = 5 Then
                                ErrorCheck(2, nEntry - 1) = WellType
                                ErrorCheck(3, nEntry - 1) = zArgument(4)
                            ElseIf rateIndex = 6 Then
                                If WellType = "*WATER" Then
                                    ErrorCheck(2, nEntry - 1) = "*BHW"
                                ElseIf WellType = "*GAS" Then
                                    ErrorCheck(2, nEntry - 1) = "*BHG"
                                End If
                                ErrorCheck(3, nEntry - 1) = zArgument(5)
                            ElseIf rateIndex = 7 Then
                                ErrorCheck(2, nEntry - 1) = "*BHP"
                                ErrorCheck(3, nEntry - 1) = zArgument(6)
                            ElseIf rateIndex = 8 Then
                                ErrorCheck(2, nEntry - 1) = "*WHP"
                                ErrorCheck(3, nEntry - 1) = zArgument(7)
                            ElseIf rateIndex = 0 Then
                                If CDbl(zArgument(5)) > 0 Then
                                    If WellType = "*WATER" Then
                                        ErrorCheck(2, nEntry - 1) = "*BHW"
                                    ElseIf WellType = "*GAS" Then
                                        ErrorCheck(2, nEntry - 1) = "*BHG"
                                    End If
                                    ErrorCheck(3, nEntry - 1) = zArgument(5)
                                ElseIf CDbl(zArgument(6)) > 0 Then
                                    ErrorCheck(2, nEntry - 1) = "*BHP"
                                    ErrorCheck(3, nEntry - 1) = zArgument(6)
                                ElseIf CDbl(zArgument(7)) > 0 Then
                                    ErrorCheck(2, nEntry - 1) = "*WHP"
                                    ErrorCheck(3, nEntry - 1) = zArgument(7)
                                End If

                                ' same problem if the well existing as a producing well in the same simulation like gas cycle
                                getNameRoot(WellName, WellRoot, nPos, qName)

                                For m = 1 To nWellNames_G
                                    getWellNames(m, qName, nPos, WellName, BaseName, qOK1)
                                    If BaseName = WellRoot Then
                                        WellName = getActiveWellName(m)
                                        Exit For
                                    End If

                                Next m

                                ' An open status is also recorded in the open list under the
                                ' resolved well name.
                                If KeyWord(2) = "*OPEN " Then
                                    OPENWellName = "*OPEN " & setWellName(WellName)
                                    If String.IsNullOrEmpty(OPENWellName) = False Then
                                        Call UpdateOpenList(OPENWellName, qOK1)
                                    End If
                                End If

                            End If

                        End If  ' OPERATE DATA

                    End If

                    ' This runs for every non-comment line, including ones that parse to no
                    ' arguments, using zArgument and vfpIndex as last set.
                    UpdateWellProperty(zArgument(0), vfpIndex.ToString, 23, qOK1)

                    ' comment or line to indicate its been translateD
                    FlagLineAsTransLated(iLine, nTrans, qOK1)
                End If
            Next iLine
        End If
        ' The collected open wells are handed over once, after all records; an error during the
        ' loop skips this step.
        If nEntry <> 0 Then
            Call UpdateTargetList(ErrorCheck, nEntry, qOK1)
        End If
        qOK = True
Exit_Handler:
        Exit Sub
Err_Handler:
        ' Logs the runtime error text with the routine name, then leaves through Exit_Handler with
        ' qOK still False.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWCONINJE", qOK1)
        Resume Exit_Handler
    End Sub

End Module
