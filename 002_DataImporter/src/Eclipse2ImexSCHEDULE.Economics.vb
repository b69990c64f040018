Partial Module Eclipse2ImexSCHEDULE

    '--------------------------------------------------------------------------------------------
    '
    '   Subroutine to convert the collected well alterations into *ALTER-HIST commands for IMEX.
    '   The Enumeration for this keyword is:
    '   *ALTER-HIST[<WellNamelist1> <newPVT-1> <WellNamelist2> <newPVT-2> .... 
    '   	     <WellNamelistn> <newPVT-n> /];
    '   Search through the wellname list for each of those wells starting with 
    '   the root name. If any match then add that well to the *ALTER-HIST list.
    '
    '---------------------------------------------------------------------------------------------
    Private Sub UpdateAlterList(ByRef zWellAlters As String(,), ByRef nWellAlters As Integer, ByRef qOK As Boolean)
        ' Set return values in case of unexpected returns (errors)
        qOK = False

        ' Any runtime error leaves qOK False and resumes at Done.
        On Error GoTo ErrorHandler

        ' Define the procedure's variables
        Dim zWell As String = ""
        Dim zParam As String = ""
        Dim zRoot As String = ""
        Dim zTarget As String = ""
        Dim n As Integer
        Dim i As Integer
        Dim j As Integer
        Dim MaxLineLength As Integer = 256
        Dim nFacLim As Integer
        Dim iW As Integer
        Dim qWellRoot As Boolean
        Dim nPos As Integer
        Dim zWname As String = ""
        Dim nWList As Integer
        Dim qHead As Boolean
        Dim zFormat(0) As String
        Dim zWells(0) As String
        Dim zAlterWells As String = ""
        Dim zAlterArgs As String = ""
        Dim zVals As String()
        Dim zIarray As String()
        Dim nAlterWells As Integer
        Dim nAlterArgs As Integer
        Dim qActive As Boolean
        Dim nAD As Integer
        Dim zPVTkeyWords As String()
        Dim mAlterArgs As Integer
        Dim m As Integer
        Dim nW As Integer
        '
        '   Initialize
        '
        qActive = True
        zAlterWells = ""
        zAlterArgs = ""
        '
        '   Process each well alteration
        '
        For iW = 1 To nWellAlters
            zWell = zWellAlters(0, iW - 1)
            zParam = zWellAlters(1, iW - 1)
            qWellRoot = WellNameRoot(zWell, zRoot, n)
            '
            '   Search through the list of wells in the model for root matches
            '
            For nWList = 1 To nWellNames_G
                Call getWellNames(nWList, qWellRoot, n, zWname, zTarget, qHead)
                '
                '   If the well does not match the root then don't transform it
                '
                If zTarget = zRoot Then
                    zAlterWells = zAlterWells & setWellName(getActiveWellName(nWList)) & "$"
                    zPVTkeyWords = zParam.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    mAlterArgs = UBound(zPVTkeyWords) + 1
                    qActive = True
                    For m = 1 To mAlterArgs
                        ' Any zero value sets qActive False for this well, so it is not added
                        ' to zTargetOpen_AG. A non-numeric
                        ' value makes CDbl raise and the routine exit through ErrorHandler.
                        If CDbl(zPVTkeyWords(m - 1)) = 0 Then qActive = False
                    Next
                    ' The full parameter text is appended once per matched well, so the values
                    ' stay aligned with the names in zAlterWells.
                    zAlterArgs = zAlterArgs & zParam & " "

                    ' Only wells whose operate type does not already contain "*OPEN" are recorded,
                    ' and only while qActive holds.
                    If InStr(1, zOperateType_AG(2, nWList - 1), "*OPEN") = 0 And qActive Then
                        nTargetOpen_G = nTargetOpen_G + 1
                        ReDim Preserve zTargetOpen_AG(nTargetOpen_G - 1)
                        zTargetOpen_AG(nTargetOpen_G - 1) = zOperateType_AG(2, nWList - 1)
                    End If
                    ' A plain name, not a root, stops at its first match in the model list.
                    If Not qWellRoot Then Exit For
                End If
            Next
        Next iW
        ' If no alterations matched any model well, no *ALTER-HIST record is written.
        If zAlterWells <> "" And zAlterArgs <> "" Then
            zAlterWells = zAlterWells.Trim()
            zAlterArgs = zAlterArgs.Trim()
            zVals = zAlterWells.Split(New Char() {"$"c}, StringSplitOptions.RemoveEmptyEntries)
            zIarray = zAlterArgs.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            nAD = 0
            nAlterWells = zVals.Length
            nAlterArgs = zIarray.Length
            ' Each well is assumed to carry the same number of PVT values. "/" gives a Double that
            ' is rounded into the Integer m. Example: 6 values over 3 wells gives m = 2.
            m = nAlterArgs / nAlterWells
            '
            '   Find unique list of wells and corresponding pvt-num
            '   Flag duplicates
            '
            For i = nAlterWells - 1 To 1 Step -1
                For j = i - 1 To 0 Step -1
                    If zVals(i) = zVals(j) Then zVals(j) = "Duplicate"
                Next j
            Next i
            For i = 0 To nAlterWells - 1
                If zVals(i) <> "Duplicate" Then
                    nAD = nAD + 1
                    ReDim Preserve zFormat(nAD - 1)
                    ReDim Preserve zWells(m * nAD - 1)
                    zFormat(nAD - 1) = zVals(i)
                    For j = 1 To m
                        ' Copies the m values of source well i into slot nAD. Example: m = 2, i =
                        ' 2, nAD = 2 sets zWells(3) = zIarray(5) and zWells(2) = zIarray(4).
                        zWells(m * nAD - j) = zIarray(m * (i + 1) - j)
                    Next j
                End If
            Next i
            '
            '
            ' Construct ALTER format
            '
            i = 0
            j = 0
            '  
            Do While j < zFormat.Length
                n = 7
                nFacLim = 0
                nPos = 0
                ' Packs wells j to i-1 into one record while both the name line and the value line
                ' stay under MaxLineLength.
                Do While n + zFormat(i).Length < MaxLineLength
                    For nW = 1 To m
                        nPos = zWells(m * (i + 1) - nW).Length + nPos
                    Next
                    If nFacLim + nPos < MaxLineLength Then
                        n = n + zFormat(i).Length + 1
                        nFacLim = nFacLim + nPos + 1
                        i = i + 1
                        nPos = 0
                        If (i >= zFormat.Length) Then Exit Do
                    Else
                        ' The value line would overflow, so the record ends before this well and
                        ' the next pass starts with it.
                        Exit Do
                    End If
                Loop
                ' Each record takes three entries: a blank line, the *ALTER-HIST line with the
                ' well names, and the line with their values.
                nAlter_G = nAlter_G + 3
                ReDim Preserve zAlter_AG(nAlter_G - 1)
                zAlter_AG(nAlter_G - 3) = ""
                zAlter_AG(nAlter_G - 2) = "*ALTER-HIST " & String.Join(" ", zFormat, j, i - j)
                ' The values of wells j to i-1 sit at indices m*j to m*i-1, so m*(i-j) entries are
                ' joined.
                zAlter_AG(nAlter_G - 1) = String.Join(" ", zWells, m * j, m * i - m * j)
                j = i
            Loop
        End If
        '
        '   Normal Termination
        '
        qOK = True
Done:   '
        '   Normal Exit
        '
        Return
        '
        '----------Error Handling -------
        '
ErrorHandler:
        '
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateAlterList", qHead)
        Resume Done
    End Sub

    '--------------------------------------------------------------------------------------------
    '
    '   Subroutine to process the WECONINJ command in ECLIPSE and convert it into minimum rate
    '   monitor commands (*STO, *STW or *STG) for the IMEX injectors.
    '   This keyword is used to check for minimum injection rates.
    '
    '--------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeyWECONINJ(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' Set return values in case of unexpected returns (errors)
        qOK = False

        On Error GoTo ErrorHandler

        ' Define the procedure's variables
        Dim zKey As String = ""
        Dim zLine As String = ""
        Dim zComment As String = ""
        Dim n As Integer
        Dim i As Integer
        Dim nLast As Integer
        Dim zArg(2) As String
        Dim Rate As Double
        Dim nToken As Integer
        Dim k As Integer
        Dim zVals(2) As String
        Dim zArgLimit(2) As String
        Dim zWell As String = ""
        Dim iWell As Integer
        Dim nWell As Integer
        Dim qOK1 As Boolean
        Dim jWell As Integer
        Dim zTarget As String = ""
        Dim qAll As Boolean
        Dim nArgs As Integer
        Dim nKey As Integer
        Dim zKeyWord As String = ""
        Dim zActiveWell As String = ""
        Dim zfield As String = ""
        Dim zLimitRate As String = ""
        Dim zRate As String = ""
        Dim nMonitor As Integer
        Dim nInc As Integer
        '
        zArgLimit(0) = "*"
        zArgLimit(1) = "0.0"
        zArgLimit(2) = "'RATE'"
        zKey = ""
        zComment = ""
        nKey = 0
        '
        '   Find the keyword and convert it to one monitor command per injector
        '
        ' Pass iPos by reference to get the limits of the keyword's lines.
        '
        Call getEclipseData.getEclipseKeywordLimits(iPos, n, i, nLast, k, qOK1)
        '
        '   Flag the token as translated
        '
        Call FlagKeywordAsTransLated(iPos, n, nTrans, nTransKey, qOK1)

        If k > 0 Then
            ' The keyword has k lines from i to nLast.  Loop through them.
            For nInc = i To nLast
                ' Get nInc-th line.
                zLine = zEclipse_AG(nInc - 1)

                If checkIfCommentLine(zLine) Then
                    ' This comment line gets written to zImexRun_AG().
                    Call TransLateCommentsToImex(qComments, nInc + 1, nInc, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOK1)
                Else
                    ' Here, we found a non - comment line.Process it.
                    Call getEclipseData.processEclipseArgumentLine(zLine, zVals, nArgs, qOK1)
                    If nArgs > 0 Then
                        ' Apply defaults to the current version of zVals()
                        ' upDateArguments() sets zArg().
                        nToken = 3
                        Call upDateArguments(zVals, nArgs, zArgLimit, nToken, zArg, qOK1)

                        zWell = zArg(0)

                        ' qAll tells whether the name is a root that can match several model
                        ' wells. zfield receives the part to compare against.
                        Call getNameRoot(zWell, zfield, jWell, qAll)

                        For nWell = 1 To nWellNames_G
                            zActiveWell = vWellData_AG(1, nWell - 1)

                            Call getWellNames(nWell, qAll, jWell, zWell, zTarget, qOK1)
                            If zTarget = zfield Then
                                ' Only wells whose data type is INJO, INJW or INJG get a
                                ' minimum-rate monitor. All other types are skipped.
                                If zActiveWell = "INJO" Then
                                    Rate = CDbl(zArg(1))
                                    Rate = convertValue("STO", "", zUnits_G, Rate)
                                    zRate = Rate.ToString
                                    zLimitRate = "*MONITOR *MIN *STO "
                                ElseIf zActiveWell = "INJW" Then
                                    Rate = CDbl(zArg(1))
                                    ' Water injection rates are converted with the same "STO"
                                    ' category as oil.
                                    Rate = convertValue("STO", "", zUnits_G, Rate)
                                    zRate = Rate.ToString
                                    zLimitRate = "*MONITOR *MIN *STW "
                                ElseIf zActiveWell = "INJG" Then
                                    Rate = CDbl(zArg(1))
                                    Rate = convertValue("GRAT", "", zUnits_G, Rate)
                                    zRate = Rate.ToString
                                    zLimitRate = "*MONITOR *MIN *STG "
                                Else
                                    zLimitRate = ""
                                End If
                                If Not String.IsNullOrEmpty(zLimitRate) Then
                                    If Rate <> 0 Then
                                        zActiveWell = getActiveWellName(nWell)
                                        zKey = "*INJECTOR " & setWellName(zActiveWell)
                                        ' The *INJECTOR line is written to the run output now. The
                                        ' monitor text itself is queued through UpdateMonitorList.
                                        Call TransLateTokenToImex(0, 0, 0, zKey, zComment, nKey, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iWell, nMonitor, qOK1)
                                        zKey = zLimitRate & zRate & " *SHUTIN"
                                        Call UpdateMonitorList(zWell, zKey, False, qOK1)
                                    End If
                                End If
                                ' A name that is not a root stops after its first match.
                                If Not qAll Then Exit For
                            End If
                        Next nWell
                    End If
                    '
                    '   Flag this line as translated
                    '
                    Call FlagLineAsTransLated(nInc, nTrans, qOK1)

                End If
            Next nInc
        End If
        '
        qOK = True
Done:
        '
        '   Normal Return
        '
        Return
        '
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWECONINJ", qOK1)
        Resume Done
    End Sub


    '-------------------------------------------------------------------------------------------
    '
    '   Subroutine to process the WECON command in ECLIPSE and convert it into monitor commands in IMEX
    '
    '-------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeyWECON(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' Set return values in case of unexpected returns (errors)
        qOK = False

        On Error GoTo ErrorHandler

        ' Define the procedure's variables
        Dim zLine As String = ""
        Dim n As Integer
        Dim i As Integer
        Dim nLast As Integer
        Dim zArg(13) As String
        Dim Rate As Double
        Dim nToken As Integer
        Dim k As Integer
        Dim zArgLimit(13) As String
        Dim zArgs(13) As String
        Dim zWell As String = ""
        Dim qOK1 As Boolean
        Dim nArgs As Integer
        Dim nLength As Integer
        Dim nWWell As Integer
        Dim nWWnb As Integer
        Dim zStatus As String = ""
        Dim zAction As String = ""
        Dim nMonitor As Integer
        Dim nMonitors As Integer
        Dim nInc As Integer
        Dim zMonitors(4) As String
        Dim zCheckGroup(0) As String
        Dim zRate As String = ""

        zArgLimit(0) = "*"
        zArgLimit(1) = "0.0"
        zArgLimit(2) = "0.0"
        zArgLimit(3) = "1.0E+20"
        zArgLimit(4) = "1.0E+20"
        zArgLimit(5) = "1.0E+20"
        zArgLimit(6) = "'NONE'"
        zArgLimit(7) = "'NO'"
        zArgLimit(8) = "14.7"
        zArgLimit(9) = "*"
        zArgLimit(10) = "0.0"
        zArgLimit(11) = "*"
        zArgLimit(12) = "1.0E+20"
        zArgLimit(13) = "0.0"

        '
        '   Find the keyword and convert it to monitor commands per well
        '
        ' Pass iPos by reference to get the limits of the keyword's lines.
        '
        Call getEclipseData.getEclipseKeywordLimits(iPos, n, i, nLast, k, qOK1)
        '
        '   Flag the token as translated
        '
        Call FlagKeywordAsTransLated(iPos, n, nTrans, nTransKey, qOK1)

        If k > 0 Then
            ' The keyword has k lines from i to nLast.  Loop through them.
            For nInc = i To nLast
                ' Get nInc-th line.
                zLine = zEclipse_AG(nInc - 1)
                '
                If checkIfCommentLine(zLine) Then
                    '   This comment line gets written to zImexRun_AG()
                    Call TransLateCommentsToImex(qComments, nInc + 1, nInc, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOK1)
                Else
                    '   Here, we found a non - comment line.Process it.
                    '
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgs, nArgs, qOK1)
                    '
                    If nArgs > 0 Then
                        ' Apply defaults to the current version of zArgs()
                        ' upDateArguments() sets zArg()
                        nToken = 14
                        Call upDateArguments(zArgs, nArgs, zArgLimit, nToken, zArg, qOK1)
                        Call checkWellList(zArgs(0), zCheckGroup, nWWnb, qOK)

                        For nWWell = 1 To nWWnb
                            zArg(0) = zCheckGroup(nWWell - 1)
                            zWell = zArg(0)
                            '
                            If String.IsNullOrEmpty(zArg(7)) Then
                                nLength = 0
                            Else
                                nLength = zArg(7).Length
                            End If
                            If nLength > 1 Then
                                ' Only the first two characters are kept so that a leading quote
                                ' still leaves the key letter. Example: 'YES' gives "'Y".
                                zStatus = zArg(7).Substring(0, 2).Trim()
                            Else
                                zStatus = zArg(7).Substring(0, nLength)
                            End If

                            ' A Y in field 8 sets *STOP and overrides any workover in field 7.
                            If InStr(1, zStatus, "Y") > 0 Then
                                zAction = "*STOP"
                            Else
                                If String.IsNullOrEmpty(zArg(6)) Then
                                    nLength = 0
                                Else
                                    nLength = zArg(6).Length
                                End If

                                If nLength > 1 Then
                                    zStatus = zArg(6).Substring(0, 2).Trim()
                                Else
                                    zStatus = zArg(6).Substring(0, nLength)
                                End If

                                ' The order of the tests matters, because the first two characters
                                ' are checked in turn. An unquoted "+CON" gives "+C" and matches
                                ' "+" before "C". The default 'NONE' gives "'N", which means no
                                ' action.
                                If InStr(1, zStatus, "N") > 0 Then
                                    zAction = ""
                                ElseIf InStr(1, zStatus, "+") > 0 Then
                                    zAction = " *RECOMPLETE *UP"
                                ElseIf InStr(1, zStatus, "C") > 0 Then
                                    zAction = " *SHUTLAYER"
                                ElseIf InStr(1, zStatus, "W") > 0 Then
                                    zAction = " *SHUTIN"
                                ElseIf InStr(1, zStatus, "P") > 0 Then
                                    zAction = " *RECOMPLETE *UP-OR-DOWN"
                                End If
                            End If
                            '
                            '   clear well monitors
                            '
                            ResetMonitorList(zWell, qOK1, -99999)
                            '
                            '   set new well monitor
                            '
                            nMonitors = 0
                            ' The comparison is on text, so only the exact default string "0.0"
                            ' means no minimum.
                            If zArg(1) <> "0.0" Then
                                nMonitors = nMonitors + 1
                                Rate = CDbl(zArg(1))
                                Rate = convertValue("STO", "", zUnits_G, Rate)
                                zRate = Rate.ToString
                                ' Minimum oil and gas rate monitors always shut the well in,
                                ' whatever workover was given.
                                zMonitors(nMonitors - 1) = "*MONITOR *MIN *STO " & zRate & " *SHUTIN"
                            End If
                            If zArg(2) <> "0.0" Then
                                nMonitors = nMonitors + 1
                                Rate = CDbl(zArg(2))
                                Rate = convertValue("GRAT", "", zUnits_G, Rate)
                                zRate = Rate.ToString
                                zMonitors(nMonitors - 1) = "*MONITOR *MIN *STG " & zRate & " *SHUTIN"
                            End If
                            '
                            If Not String.IsNullOrEmpty(zAction) Then
                                If zArg(3) <> "1.0E+20" Then
                                    nMonitors = nMonitors + 1
                                    ' Water cut is passed through without unit conversion.
                                    zMonitors(nMonitors - 1) = "*MONITOR *MAX *WCUT " & zArg(3) & " " & zAction
                                End If
                                If zArg(4) <> "1.0E+20" Then
                                    nMonitors = nMonitors + 1
                                    Rate = CDbl(zArg(4))
                                    Rate = convertValue("GOR", "", zUnits_G, Rate)
                                    zRate = Rate.ToString
                                    zMonitors(nMonitors - 1) = "*MONITOR *MAX *GOR " & zRate & " " & zAction
                                End If
                                If zArg(5) <> "1.0E+20" Then
                                    nMonitors = nMonitors + 1
                                    Rate = CDbl(zArg(5))
                                    Rate = convertValue("WGR", "", zUnits_G, Rate)
                                    zRate = Rate.ToString
                                    zMonitors(nMonitors - 1) = "*MONITOR *MAX *WGR " & zRate & " " & zAction
                                End If
                            End If

                            If (nMonitors > 0) Then
                                For nMonitor = 1 To nMonitors
                                    Call UpdateMonitorList(zWell, zMonitors(nMonitor - 1), True, qOK1)
                                Next nMonitor
                            End If
                        Next nWWell
                    End If
                    '
                    '   Flag this line as translated
                    '
                    Call FlagLineAsTransLated(nInc, nTrans, qOK1)
                End If
            Next nInc
        End If
        '
        qOK = True
Done:
        '
        '   Normal Return
        '
        Return
        '
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWECON", qOK1)
        Resume Done
    End Sub

    '--------------------------------------------------------------------------------------------
    '
    '   Subroutine to process the WELLSPEC command in ECLIPSE and convert it into operation 
    '   conditions card
    '--------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeyWELLSPEC(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' Set return values in case of unexpected returns (errors)
        qOK = False

        On Error GoTo ErrorHandler

        ' Define the procedure's variables
        Dim n As Integer
        Dim n_aa As Integer
        Dim nLast As Integer
        Dim nInc As Integer
        Dim qOKF As Boolean
        Dim nData As Integer
        Dim nArgs As Integer
        Dim zArg(6) As String
        Dim zArgs(6) As String
        Dim zArgLimit(6) As String
        Dim zLine As String = ""
        Dim zWell As String
        Dim zfield As String = ""
        Dim zCellI As String = ""
        Dim zCellJ As String = ""
        Dim zPhase As String = ""
        Dim zPVT As String = ""
        Dim nWellNameNum As Integer
        Dim nGroup As Integer
        Dim nI As Integer
        Dim nJ As Integer
        Dim nRefDepth As Integer
        Dim nControlPhase As Integer
        Dim nPVTNumber As Integer
        Dim zRefDepth As String = ""
        Dim zDrainage As String = ""
        Dim zKeyWord As String = ""
        Dim nKeyWord As Integer
        Dim qAllWells As Boolean = True
        Dim nToken As Integer
        Dim nIwc As Integer
        Dim nKwellControl As Integer
        Dim nActiveWellNum As Integer
        Dim zimex_WellName As String = ""
        Dim zWellNameRoot As String = ""
        Dim zWellNameLine As String = ""
        Dim zNewKEy As String
        Dim zWellHeading As String = ""
        Dim zWellHeadingLine As String = ""
        '
        zWell = ""
        nKeyWord = 0
        '
        '   Get argument limits.  The order of the arguments is
        '    	1- Well name
        '    	2- Group to which the well belongs
        '    	3- I location of the well head
        '    	4- J location of the well head
        '    	5- Well reference depth for BHP
        '    	6- Preferred phase of the well
        '    	7- Cross flow flag, > 0 fully mixed, otherwise zero flow
        '
        nWellNameNum = 1
        nGroup = 2
        nI = 3
        nJ = 4
        nRefDepth = 5
        nControlPhase = 6
        nPVTNumber = 7

        zArgLimit(0) = "*"
        zArgLimit(1) = "FIELD"
        zArgLimit(2) = "*"
        zArgLimit(3) = "*"
        zArgLimit(4) = "*"
        zArgLimit(5) = "*"
        ' The cross-flow flag defaults to zero, which gives the zero-flow model.
        zArgLimit(6) = "0"

        '
        '   Find the keyword and transLate each line to one corresponding line in Imex.
        '
        Call getEclipseData.getEclipseKeywordLimits(iPos, n, n_aa, nLast, nData, qOKF)
        '
        '   Flag the token as translated
        '
        Call FlagKeywordAsTransLated(iPos, n, nTrans, nTransKey, qOKF)

        If (nData > 0) Then
            For nInc = n_aa To nLast
                ' Process the nInc-th line.
                zLine = zEclipse_AG(nInc - 1)

                '   Calculate the number of arguments in the line
                '      Is this a commented line

                If checkIfCommentLine(zLine) Then
                    ' This line gets written to zImexRun_AG().
                    ' It sets qOKF, too.
                    Call TransLateCommentsToImex(qComments, nInc + 1, nInc, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOKF)
                Else
                    ' nInc-th line is not a comment.
                    ' Process the line.
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgs, nArgs, qOKF)

                    If (nArgs > 0) Then
                        ' Apply defaults to the current version of zArgs().
                        ' upDateArguments() sets zArg().
                        nToken = 7
                        Call upDateArguments(zArgs, nArgs, zArgLimit, nToken, zArg, qOKF)
                        zWell = zArg(nWellNameNum - 1)
                        zCellI = zArg(nI - 1)
                        zCellJ = zArg(nJ - 1)
                        zRefDepth = zArg(nRefDepth - 1)
                        zPhase = zArg(nControlPhase - 1)
                        zPVT = zArg(nPVTNumber - 1)
                        '
                        '   Shorten well names longer than eight characters
                        '
                        If zWell.Length > 8 Then
                            zimex_WellName = zWell.Substring(0, 8).Trim()
                            zNewKEy = "WARNING: The well name " & zWell & " uses more than 8 characters, only the first eight will be used."
                            If Not qSilent_G Then MsgBox(zNewKEy)
                            Call DataImporterDebug("DEBUG", zNewKEy, qOKF)
                            zWell = zimex_WellName
                        End If
                        ' A cross-flow flag above zero gives *FULLY-MIXED, and the default "0"
                        ' gives *ZERO-FLOW. CInt rounds, so "0.4" counts as zero. Non-numeric text
                        ' raises and exits through ErrorHandler.
                        If CInt(zPVT) > 0 Then
                            qAllWells = True
                        Else
                            qAllWells = False
                        End If
                        zfield = zArg(nGroup - 1)
                        ' FIELD or a blank group is renamed only for the group lists.
                        If zfield = "FIELD" Or zfield = "" Then zfield = "Default-Group"

                        '
                        '   Well names in  Eclipse may contain dashes, Imex does not like this, so I have built
                        '   into the call, that any dash(-) will be converted to an underscore(_)
                        '
                        Call UpdateWellNames(zWell, zWellNameRoot, zCellI, zCellJ, zfield, zRefDepth, zDrainage, zWellHeadingLine, qAllWells)
                        Call QueryWellNumber(zWell, nActiveWellNum)
                        '
                        '   one line per well/connection
                        '
                        zWellHeading = "*WELL " & setWellName(zWell)

                        ' The group lists are updated before the *WELL line that attaches the well
                        ' is written.
                        Call UpdateGroupList(zWell, zfield)
                        Call UpdateGroupNames(zfield)
                        Call checkGroups(qOKF)

                        ' *ATTACHTO uses the group text as given in zArg, not the Default-Group
                        ' substitute held in zfield.
                        zWellHeading = zWellHeading & " *ATTACHTO " & setWellName(zArg(nGroup - 1))
                        Call TransLateTokenToImex(0, 0, 0, zWellHeading, zWellNameLine, nKeyWord, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nIwc, nKwellControl, qOKF)
                        ' A defaulted "*" or negative depth writes no *BHPDEPTH, and the depth
                        ' stays unset.
                        If zRefDepth = "*" Or Val(zRefDepth) < 0.0 Then
                        Else
                            ' An integer depth gets a decimal point. Example: 2500 becomes 2500.0.
                            If InStr(1, zRefDepth, ".") = 0 Then zRefDepth = zRefDepth + ".0"
                            zWellHeading = "*BHPDEPTH " & setWellName(zWell) & " " & zRefDepth
                            Call TransLateTokenToImex(0, 0, 0, zWellHeading, zWellNameLine, nKeyWord, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nIwc, nKwellControl, qOKF)
                        End If
                        zWellHeading = "*XFLOW-MODEL " & setWellName(zWell)
                        If qAllWells Then
                            zWellHeading = zWellHeading & " *FULLY-MIXED"
                        Else
                            zWellHeading = zWellHeading & " *ZERO-FLOW"
                        End If
                        Call TransLateTokenToImex(0, 0, 0, zWellHeading, zWellNameLine, nKeyWord, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nIwc, nKwellControl, qOKF)
                    End If
                    '
                    '   Flag this line as translated
                    '
                    Call FlagLineAsTransLated(nInc, nTrans, qOKF)
                End If
            Next nInc
        End If

        qOK = True
        '
        '   Normal Return
        '
Done:
        Return
        '
        '----------Error Handling -------
        '
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELLSPEC", qOKF)
        Resume Done
    End Sub

End Module
