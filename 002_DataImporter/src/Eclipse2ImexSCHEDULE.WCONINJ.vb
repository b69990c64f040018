' Translates each data line of an Eclipse WCONINJ or WCONINJE injector keyword into IMEX well
' records. TransLateEclipseKeyWCONINJ fills a twelve-slot default table and finds the keyword's
' line range. For every non-comment line it merges the parsed arguments over the defaults,
' registers the well and its injection type, and records its open or shut state. It then builds a
' list of *OPERATE constraints whose first entry follows the control mode. Comment lines go to the
' comment translator, and a runtime error jumps to a handler that logs it and leaves qOK False.
Imports DataImporter.Ecl2ImexGlobals
Imports DataImporter.EclipseDictionaryGlobals

Partial Module Eclipse2ImexSCHEDULE
    Public Sub TransLateEclipseKeyWCONINJ(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' qOK becomes True only after the whole loop; the L1 path resumes past that assignment, so
        ' a caller can tell a failed keyword from a finished one.
        qOK = False
        On Error GoTo L1
        Dim nOpen, jst, jnd, j1, j2, iLines As Integer
        Dim nArgs, n, k, nOperate As Integer
        Dim iRec, nRec As Integer
        Dim qNewWell, qNewArg As Boolean
        Dim qLimit As Boolean
        Dim Temp As Double
        Dim zArgs(), zDefault(), zArgs0(), zOPerate(), zP0(), zPerf() As String
        Dim zPres As String
        Dim zOwell, zTypeI As String
        Dim zLine As String = ""
        Dim zWell As String = ""
        Dim zConvert As String = ""
        Dim zLine1 As String = ""
        Dim zExplicit As String = ""
        Dim zType As String = ""
        Dim zFloType As String = ""

        zTypeI = ""
        zPres = ""
        ' Twelve slots match the 12 passed to upDateArguments. zArgs0 keeps the raw parsed items,
        ' so later tests can tell a value the line gave from one filled in from zDefault.
        ReDim zPerf(2), zArgs(11), zArgs0(11), zDefault(11)
        ReDim zP0(99), zOPerate(14)
        zDefault(0) = "*"
        zDefault(1) = "*"
        zDefault(2) = "OPEN"
        zDefault(3) = "*"
        zDefault(4) = "1.0E+20"
        zDefault(5) = "1.0E+20"
        ' The pressure default depends on both the simulator flag and the unit system; with any
        ' other unit name zPres stays empty.
        If QE300_G Then
            If zUnits_G = "FIELD" Then
                zPres = "14700"
            ElseIf zUnits_G = "METRIC" Then
                zPres = "1014.0"
            ElseIf zUnits_G = "LAB" Then
                zPres = "1000.0"
            ElseIf zUnits_G = "PVT-M" Then
                zPres = "1014.0"
            End If
        Else
            If zUnits_G = "FIELD" Then
                zPres = "1.0E+05"
            ElseIf zUnits_G = "METRIC" Then
                zPres = "6895.0"
            ElseIf zUnits_G = "LAB" Then
                zPres = "6804.0"
            ElseIf zUnits_G = "PVT-M" Then
                zPres = "6895.0"
            End If
        End If
        ' Slots 6 to 11 get different defaults for the two keywords, but slot 8 is read as the BHP
        ' limit for both.
        If zKey = "WCONINJ" Then
            zDefault(6) = "0.0"
            zDefault(7) = "NONE"
            zDefault(8) = zPres
            zDefault(9) = "1.0E+20"
            zDefault(10) = "0.0"
            zDefault(11) = "0.0"
        ElseIf zKey = "WCONINJE" Then
            zDefault(6) = zPres
            zDefault(7) = "1.0E+20"
            zDefault(8) = "0.0" 'BHP
            If QE100_G Then
                zDefault(9) = "0.0" 'THP
            Else
                ' An empty default is not numeric, so it skips the pressure conversion below.
                zDefault(9) = ""
            End If
        End If

        'initiate list

        Call getEclipseKeywordLimits(iPos, nOpen, jst, jnd, iLines, qLimit)
        ' The keyword is flagged before its lines are read, so the flag stays even if an error
        ' later stops the loop.
        Call FlagKeywordAsTransLated(iPos, nOpen, nTrans, nTransKey, qLimit)

        If iLines > 0 Then
            For j1 = jst To jnd
                ' j1 runs over one-based line numbers while zEclipse_AG is zero-based.
                zLine = zEclipse_AG(j1 - 1)
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, j1 + 1, j1, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qLimit)
                Else
                    Call processEclipseArgumentLine(zLine, zArgs0, nArgs, qLimit)
                    If nArgs > 0 Then
                        Call upDateArguments(zArgs0, nArgs, zDefault, 12, zArgs, qLimit)
                        zWell = zArgs(0)
                        If QE300_G Then
                            zPerf(0) = "*INJECTOR "
                        Else
                            zPerf(0) = "*INJECTOR *MOBWEIGHT "
                        End If
                        ' Only the first two characters decide the phase, tested in the order O,
                        ' G, W; "WATER" gives "WA", which holds neither O nor G, so the well
                        ' becomes *WATER with type INJW.
                        zOwell = zArgs(1).Substring(0, 2).Trim
                        If InStr(1, zOwell, "O") > 0 Then
                            zConvert = "*OIL"
                            zTypeI = "INJO"
                        ElseIf InStr(1, zOwell, "G") > 0 Then
                            zConvert = "*GAS"
                            zTypeI = "INJG"
                        ElseIf InStr(1, zOwell, "W") > 0 Then
                            zConvert = "*WATER"
                            zTypeI = "INJW"
                        End If
                        ' Pressures are converted in place before any constraint text is built, so
                        ' the BHP, WHP and FVDG reference values all use converted numbers;
                        ' numeric defaults are converted too.
                        If IsNumeric(zArgs(8)) Then
                            Temp = CDbl(zArgs(8)) 'pres
                            Temp = convertValue("PRES", "", zUnits_G, Temp)
                            zArgs(8) = Temp.ToString
                        End If
                        If IsNumeric(zArgs(9)) Then
                            Temp = CDbl(zArgs(9)) 'pres
                            Temp = convertValue("PRES", "", zUnits_G, Temp)
                            zArgs(9) = Temp.ToString
                        End If
                        qNewWell = UpdateWellTypes(zWell, zTypeI)
                        If qNewWell Then
                            qNewPerf_G = True
                            UpdateLocalWellList(zWell, zWellList_AG, iWellList_AG, nWellList_G)
                        End If
                        zPerf(1) = "*INCOMP " & zConvert
                        ' Status is matched on two- and three-character prefixes in a fixed order:
                        ' "AUTO" gives "AU" and AUTODRILL, "SHUT" gives "SHU" and SHUTIN, "OPEN"
                        ' gives "OP" and OPEN, and "STOP" gives "ST" with no O, so it reaches the
                        ' last test and becomes SHUTIN.
                        zFloType = zArgs(2).Substring(0, 2).Trim
                        zExplicit = zArgs(2).Substring(0, 3).Trim
                        If InStr(1, zFloType, "A") > 0 Then
                            zPerf(2) = "*AUTODRILL "
                        ElseIf InStr(1, zExplicit, "SH") > 0 Then
                            zPerf(2) = "*SHUTIN "
                        ElseIf InStr(1, zFloType, "O") > 0 Then
                            zPerf(2) = "*OPEN "
                        ElseIf InStr(1, zExplicit, "ST") > 0 Then
                            zPerf(2) = "*SHUTIN "
                        End If
                        'set state for integrity
                        Call UpdateWellState(zWell, zPerf(2), qLimit)
                        ' j2 is one more than the zArgs index of the controlling value: "RATE"
                        ' gives "RAT" and 5 for zArgs(4), "RESV" gives 6 for zArgs(5), "BHP" gives
                        ' 9 for zArgs(8), "THP" gives "TH" and 10 for zArgs(9); any other mode
                        ' leaves 0.
                        zExplicit = zArgs(3).Substring(0, 2).Trim
                        zType = zArgs(3).Substring(0, 3).Trim
                        nOperate = 0
                        j2 = 0
                        If InStr(1, zType, "RA") > 0 Then
                            j2 = 5
                        ElseIf InStr(1, zType, "RE") > 0 Then
                            j2 = 6
                        ElseIf InStr(1, zExplicit, "B") > 0 Then
                            j2 = 9
                        ElseIf InStr(1, zExplicit, "T") > 0 Then
                            j2 = 10
                        End If
                        ' Pass 1 writes only the constraint named by the control mode, so it lands
                        ' first in zOPerate; pass 2 adds the others. Each limit is written at most
                        ' once, so zArgs(4) is converted only once.
                        For k = 1 To 2
                            qNewArg = False
                            If k = 2 Then
                                ' Extra rate limits are tested on the raw zArgs0 value, so a
                                ' default never becomes a constraint; an explicit 500 passes,
                                ' while 0 or 1.0E+20 is ignored.
                                If Not j2 = 5 And nArgs > 4 Then
                                    If IsNumeric(zArgs0(4)) Then
                                        ' A rate limit counts only when given as a positive number
                                        ' that differs from the 1.0E+20 default, compared as numbers.
                                        If Not CDbl(zArgs0(4)) = CDbl(zDefault(4)) And CDbl(zArgs0(4)) > 0 Then qNewArg = True
                                    End If
                                End If
                            End If
                            If j2 = 5 And k = 1 Or qNewArg Then
                                nOperate = nOperate + 1
                                If zConvert = "*OIL" Then
                                    Temp = CDbl(zArgs(4))
                                    ' Oil and water rates use the STO conversion, gas uses GRAT.
                                    Temp = convertValue("STO", "", zUnits_G, Temp)
                                    zArgs(4) = Temp.ToString
                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *STO " & zArgs(4)
                                ElseIf zConvert = "*GAS" Then
                                    Temp = CDbl(zArgs(4))
                                    Temp = convertValue("GRAT", "", zUnits_G, Temp)
                                    zArgs(4) = Temp.ToString
                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *STG " & zArgs(4)
                                ElseIf zConvert = "*WATER" Then
                                    Temp = CDbl(zArgs(4))
                                    Temp = convertValue("STO", "", zUnits_G, Temp)
                                    zArgs(4) = Temp.ToString
                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *STW " & zArgs(4)
                                ElseIf zConvert = "*SOLVENT" Then
                                    Temp = CDbl(zArgs(4))
                                    Temp = convertValue("GRAT", "", zUnits_G, Temp)
                                    zArgs(4) = Temp.ToString
                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *STS " & zArgs(4)
                                End If
                            End If
                            qNewArg = False
                            If k = 2 Then
                                If Not j2 = 6 And nArgs > 5 Then
                                    If IsNumeric(zArgs0(5)) Then
                                        If Not CDbl(zArgs0(5)) = CDbl(zDefault(5)) And CDbl(zArgs0(5)) > 0 Then qNewArg = True
                                    End If
                                End If
                            End If
                            If j2 = 6 And k = 1 Or qNewArg Then
                                nOperate = nOperate + 1
                                If zConvert = "*OIL" Then
                                    ' The reservoir-volume value is written without unit
                                    ' conversion.
                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *BHO " & zArgs(5)
                                ElseIf zConvert = "*GAS" Then

                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *BHG " & zArgs(5)
                                ElseIf zConvert = "*WATER" Then

                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *BHW " & zArgs(5)
                                ElseIf zConvert = "*SOLVENT" Then

                                    zOPerate(nOperate - 1) = "*OPERATE *MAX *BHS " & zArgs(5)
                                End If
                            End If
                            ' The BHP limit is written exactly once per line, in pass 1 when it
                            ' controls and in pass 2 otherwise, even from a default; so nOperate
                            ' is at least 1.
                            If j2 = 9 And k = 1 Or Not j2 = 9 And k = 2 Then
                                nOperate = nOperate + 1
                                zOPerate(nOperate - 1) = "*OPERATE *MAX *BHP " & zArgs(8) 'BHP
                            End If
                            qNewArg = False
                            If k = 2 Then
                                ' Any numeric THP on the line counts, including zero, unlike the
                                ' rate tests.
                                If Not j2 = 10 And nArgs > 9 Then
                                    If IsNumeric(zArgs0(9)) Then
                                        qNewArg = True
                                    End If
                                End If
                            End If
                            If j2 = 10 And k = 1 Or qNewArg Then
                                nOperate = nOperate + 1
                                zOPerate(nOperate - 1) = "*OPERATE *MAX *WHP " & zArgs(9)
                            End If
                        Next

                        ' The well's constraint list is cleared first; the first call passes True
                        ' with the zPerf header and the rest pass False.
                        Call ResetOperateList(zArgs(0), qLimit, -99999)
                        For n = 1 To nOperate
                            If n = 1 Then
                                Call UpdateOperateList(zPerf, True, zArgs(0), zOPerate(n - 1), qLimit)
                            Else
                                Call UpdateOperateList(zPerf, False, zArgs(0), zOPerate(n - 1), qLimit)
                            End If
                        Next

                        ' The slot 7 defaults are NONE and 1.0E+20, so this block runs only when
                        ' the line itself gives FVDG.
                        If zArgs(7) = "FVDG" Then
                            zLine1 = "*GCONI 'FIELD'"
                            iRec = 0
                            Call recordItem(zLine1, zP0, iRec, nRec, qLimit)
                            ' The injector's BHP limit is used as the reference pressure.
                            Temp = CDbl(zArgs(8))
                            zLine1 = "*VREFP " & zConvert & " " & Temp.ToString 'reference pressure should be same as the injection pressure
                            Call recordItem(zLine1, zP0, iRec, nRec, qLimit)
                            ' iRec holds the two lines stored in zP0, which are translated
                            ' together.
                            Call TransLateLines(zP0, 1, iRec, 7, qLimit)
                        End If

                    End If
                    Call FlagLineAsTransLated(j1, nTrans, qLimit)
                End If
            Next
        End If
        qOK = True
L0:
        Exit Sub
L1:
        ' Resume L0 clears the error and exits with qOK False, so later lines of this keyword are
        ' not translated.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWCONINJ", qLimit)
        Resume L0
    End Sub

End Module
