' Translates the Eclipse GCONPRI and PRIORITY schedule keywords into IMEX group production lines.
' TransLateEclipseKeyPRIORITY writes no output itself: it sets the shared flag qPriority and
' stores nine coefficient strings in zPriority_AG. TransLateEclipseKeyGCONPRI reads each keyword
' line and merges it with defaults. It uses the five control-mode fields to choose which IMEX form
' to write, buffers the lines for every matching group, and passes them to TransLateLines at the
' end. The priority formula lines appear under GCONPRI only if PRIORITY was translated first, so
' keyword order in the deck matters.
Option Strict Off
Imports DataImporter.Ecl2ImexGlobals
Imports DataImporter.ReportGlobals
Imports DataImporter.EclipseDictionaryGlobals

Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Converts one GCONPRI keyword block found at iPos. qOK is cleared first and set True only
    ''' after the whole block completes. Any runtime error jumps to Err_Renamed, which logs it and
    ''' returns with qOK False; buffered lines are then never written. Such an error includes a
    ''' non-numeric rate assigned to the Double n.
    ''' </summary>
    Sub TransLateEclipseKeyGCONPRI(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed

        Dim dproducerGroup As String = ""
        Dim sLine As String = ""
        Dim sLine1 As String = ""
        Dim s As String = ""
        ' Both arrays have 17 slots, matching the count of 17 passed to upDateArguments for one
        ' GCONPRI record.
        Dim zGroupArguments(16) As String
        Dim sNames(16) As String
        Dim sName As String = ""
        Dim n As Double
        Dim i As Integer
        Dim iGrp As Integer
        Dim nKey As Integer
        Dim nArgs As Integer
        Dim sValue As String = ""
        Dim iStart As Integer
        Dim iBeg As Integer
        Dim iEnd As Integer
        Dim nCount As Integer
        Dim nMax As Integer
        Dim nLineArgs As Integer
        Dim sGroupNameRoot As String = ""
        Dim newProducerGroup As String = ""
        Dim zGroupPattern(4) As String
        Dim qPRI As Boolean = False
        Dim qNotNone As Boolean = False
        Dim qVariableFound As Boolean
        Dim qStat As Boolean
        Dim sMember As String = ""
        Dim sMember1 As String = ""
        Dim zGContext(4) As String
        Dim sVar As String = ""
        Dim sType As String = ""
        Dim sShut As String = ""
        Dim sUnits As String = ""
        Dim zGenArgs(16) As String
        ' Output lines for all records of the keyword collect here, up to mLines (100). nLines
        ' counts the used slots, and nothing is written until the loop over deck lines ends.
        Dim zLines(99) As String
        Dim nLines As Integer = 0
        Dim mLines As Integer = 100

        ' Defaults for omitted fields: position 0 and the odd value positions default to "*", and
        ' positions 2 to 12 and 16 default to "NONE". The mode tests below read only positions 2,
        ' 4, 6, 8 and 10.
        sNames(0) = "*"
        sNames(1) = "*"
        sNames(2) = "NONE"
        sNames(3) = "*"
        sNames(4) = "NONE"
        sNames(5) = "*"
        sNames(6) = "NONE"
        sNames(7) = "*"
        sNames(8) = "NONE"
        sNames(9) = "*"
        sNames(10) = "NONE"
        sNames(11) = "*"
        sNames(12) = "NONE"
        sNames(13) = "*"
        sNames(14) = "*"
        sNames(15) = "*"
        sNames(16) = "NONE"

        ' Entry ii-1 is the IMEX response keyword for limit pair ii: 1 oil, 2 water, 3 gas, 4
        ' liquid, 5 BHF. The trailing space is carried into the output text.
        zGroupPattern(0) = "*STO "
        zGroupPattern(1) = "*STW "
        zGroupPattern(2) = "*STG "
        zGroupPattern(3) = "*STL "
        zGroupPattern(4) = "*BHF "
        Dim ii As Integer

        ' The call returns the first and last deck line of the block in iStart and nArgs, and nMax
        ' > 0 when data lines exist. The keyword is flagged before any line is processed, so it
        ' counts as translated even if a later line fails.
        Call getEclipseKeywordLimits(iPos, nKey, iStart, nArgs, nMax, qStat)
        Call FlagKeywordAsTransLated(iPos, nKey, nTrans, nTransKey, qStat)

        If nMax > 0 Then
            iBeg = iStart
            iEnd = nArgs
            For nCount = iBeg To iEnd
                ' zEclipse_AG is indexed from zero while nCount is a one-based line number, hence
                ' the -1.
                s = zEclipse_AG(nCount - 1)
                ' Write comment.
                If checkIfCommentLine(s) Then
                    ' Comment lines are passed straight to the IMEX run text. Continue For also
                    ' skips FlagLineAsTransLated for them.
                    Call TransLateCommentsToImex(qComments, nCount + 1, nCount, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStat)
                    Continue For
                End If
                ' Process Eclipse argument line.
                Call processEclipseArgumentLine(s, zGroupArguments, nLineArgs, qStat)
                If nLineArgs > 0 Then
                    ' Values beyond the eleventh produce a warning, shown as a message box unless
                    ' qSilent_G is set. Processing still goes on with the merged values.
                    If nLineArgs > 11 Then
                        sLine1 = "WARNING: The options from 12 - 17 are not be supported in the ECL GCONPRI keyword conversion."
                        If Not qSilent_G Then
                            MsgBox(sLine1)
                        End If
                        Call DataImporterDebug("DEBUG", sLine1, qStat)
                    End If
                    ' Merges the parsed values over the sNames defaults into zGenArgs. An omitted
                    ' field therefore reads as "*" or "NONE" rather than empty.
                    Call upDateArguments(zGroupArguments, nLineArgs, sNames, 17, zGenArgs, qStat)

                    ' If PRI then set priority is turned on.
                    qPRI = False
                    qNotNone = False
                    ' The mode for pair ii sits at 2*ii. For example, the record 'G1' 1000 PRI 500
                    ' CON gives zGenArgs(2)="PRI" and zGenArgs(4)="CON", with the rest "NONE".
                    ' That makes both qPRI and qNotNone True. If all five modes are NONE, both
                    ' stay False.
                    For ii = 1 To 5
                        If zGenArgs(2 * ii) = "PRI" Then
                            qPRI = True
                        End If
                        If Not zGenArgs(2 * ii) = "PRI" And Not zGenArgs(2 * ii) = "NONE" Then
                            qNotNone = True
                        End If
                    Next ii


                    sGroupNameRoot = zGenArgs(0)
                    ' getNameRoot yields sMember, which is compared with each group name. It also
                    ' sets qVariableFound, which decides below whether more than one group may
                    ' match.
                    Call getNameRoot(sGroupNameRoot, sMember, i, qVariableFound)

                    ' Every group index up to nGroupNames_G is tried. When qVariableFound is False
                    ' the loop stops after the first match; otherwise each matching group gets its
                    ' own set of lines.
                    For iGrp = 1 To nGroupNames_G
                        Call getGroupNames(iGrp, qVariableFound, i, sGroupNameRoot, sName, qStat)

                        If sName = sMember Then
                            If Not String.IsNullOrEmpty(sGroupNameRoot) Then
                                ' Setup priority if given.
                                If qPRI Then
                                    ' Priority branch: writes *GCONP for the group, then one *MAX
                                    ' line for each limit whose mode is PRI and whose value is not
                                    ' "*".
                                    sLine = "*GCONP " & setWellName(sGroupNameRoot)
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    '"*STO        Values of primary production response (STO, STW, STG,
                                    '   "STL, BHF, LGR) considered in priority formula
                                    '"               Primary production response must be set the targets desired:
                                    '   "               *MAXSTO, *MINSTO, *MAXSTW, *MINSTW, *MAXSTG, *MINSTG,
                                    '   "               *MAXSTL, *MINSTL, *MAXBHF, *MINBHF, *MAXLOAD, *MINLOAD
                                    '   "*PRIOR-CTRL | ? (*PRIOR-CTRL OPTIONAL subkeyword)
                                    '   "c      Primary production response or well group divider variable (NTESTS=1)
                                    '   "values considered in urgency/priority (*PRIOR-NUMER and
                                    '   "*PRIOR-DENOM) calculations:
                                    '   " *STO    | *STW    | *STG   | *STL     | *BHF
                                    '   " *MAXSTO | *MAXSTW | *MAXSTG | *MAXSTL | *MAXBHF
                                    '   " *MINSTO | *MINSTW | *MINSTG | *MINSTL | *MINBHF
                                    ' c Define primary production response
                                    For ii = 1 To 5  ' GCONPRI
                                        ' The value for pair ii is at 2*ii-1. For example, ii=3
                                        ' tests the mode zGenArgs(6) and reads the gas value
                                        ' zGenArgs(5).
                                        If zGenArgs(2 * ii) = "PRI" And Not zGenArgs(2 * ii - 1) = "*" Then
                                            sVar = zGroupPattern(ii - 1)
                                            If sVar = "*STO " Then
                                                sValue = zGenArgs(1)
                                                If Not sValue = "" Then
                                                    ' With Option Strict Off the string converts
                                                    ' implicitly to Double. A non-numeric value raises
                                                    ' an error that ends the whole keyword through
                                                    ' Err_Renamed.
                                                    n = sValue
                                                    ' convertValue applies the unit system in zUnits_G
                                                    ' for the given quantity code. Liquid below also
                                                    ' uses "STO", gas uses "GRAT" and BHF uses "PRES".
                                                    n = convertValue("STO", "", zUnits_G, n)
                                                    sValue = n.ToString
                                                    ' MAX
                                                    sType = "*MAX "
                                                End If
                                            ElseIf sVar = "*STW " Then  ' GCONPRI
                                                sValue = zGenArgs(3)
                                                If Not sValue = "" Then
                                                    n = sValue
                                                    n = convertValue("STW", "", zUnits_G, n)
                                                    sValue = n.ToString
                                                    ' MAX
                                                    sType = "*MAX "
                                                End If
                                            ElseIf sVar = "*STG " Then 'GCONPRI
                                                sValue = zGenArgs(5)
                                                If Not sValue = "" Then
                                                    n = sValue
                                                    n = convertValue("GRAT", "", zUnits_G, n)
                                                    sValue = n.ToString
                                                    ' MAX
                                                    sType = "*MAX "
                                                End If
                                            ElseIf sVar = "*STL " Then  'GCONPRI
                                                sValue = zGenArgs(7)
                                                If Not sValue = "" Then
                                                    n = sValue
                                                    n = convertValue("STO", "", zUnits_G, n)
                                                    sValue = n.ToString
                                                    ' MAX
                                                    sType = "*MAX "
                                                End If
                                            ElseIf sVar = "*BHF " Then 'GCONPRI
                                                sValue = zGenArgs(9)
                                                If Not sValue = "" Then
                                                    n = sValue
                                                    n = convertValue("PRES", "", zUnits_G, n)
                                                    sValue = n.ToString
                                                    sType = "*MAX "
                                                End If
                                            End If
                                            ' For example, an oil value of 1000 that conversion
                                            ' leaves unchanged gives "*MAX *STO  1000". The double
                                            ' space comes from the trailing space in sVar plus the
                                            ' separator.
                                            sLine = sType & sVar & " " & sValue
                                            Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                        End If
                                    Next
                                End If
                                ' If priority is set.
                                If qPriority And qPRI Then
                                    ' qPriority is set only by TransLateEclipseKeyPRIORITY. Its
                                    ' zPriority_AG entries map as follows: index 0 feeds
                                    ' *PRIOR-CTRL (with fixed 0.0 and 1.0), indices 1-4 feed
                                    ' *PRIOR-NUMER, and indices 5-8 feed *PRIOR-DENOM.
                                    sLine = "*APPOR-METHOD *PROD " & setWellName(sGroupNameRoot) & " *PRIOR"
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    sLine = "*PRIOR-FORM *PROD " & setWellName(sGroupNameRoot)
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    sLine = "*PRIOR-CTRL " & zPriority_AG(0) & " 0.0" & " 1.0"
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    sLine = "*PRIOR-NUMER " & zPriority_AG(1) & " " & zPriority_AG(2) & " " & zPriority_AG(3) & " " & zPriority_AG(4)
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    sLine = "*PRIOR-DENOM " & zPriority_AG(5) & " " & zPriority_AG(6) & " " & zPriority_AG(7) & " " & zPriority_AG(8)
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                End If
                                'Now Work on Rate Constraint
                                'First handle GCONPRI
                                ' setup group control data for priority use.
                                If Not qPRI And Not qNotNone Then
                                    'Then we set up without priority need for GCONPRI.
                                    sLine = "*GCONP " & setWellName(sGroupNameRoot)
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    ' define Oil rate constraint.
                                    sValue = zGenArgs(1)
                                    ' All-NONE branch: after *GCONP, each of the five values that
                                    ' is not the "*" default becomes a *MAX line. This test
                                    ' compares against "*" because upDateArguments fills omitted
                                    ' values with it.
                                    If Not sValue = "*" Then
                                        n = sValue
                                        n = convertValue("STO", "", zUnits_G, n)
                                        sValue = n.ToString
                                        ' MAX
                                        sVar = "*STO "
                                        sType = "*MAX "
                                        sLine = sType & sVar & " " & sValue
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If
                                    'Rate constraint
                                    sValue = zGenArgs(3)
                                    If Not sValue = "*" Then
                                        n = sValue
                                        n = convertValue("STW", "", zUnits_G, n)
                                        sValue = n.ToString
                                        sVar = "*STW "
                                        sType = "*MAX "
                                        sLine = sType & sVar & " " & sValue
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If
                                    'Rate constraint
                                    sValue = zGenArgs(5)
                                    If Not sValue = "*" Then
                                        n = sValue
                                        n = convertValue("GRAT", "", zUnits_G, n)
                                        sValue = n.ToString
                                        sVar = "*STG "
                                        sType = "*MAX "
                                        sLine = sType & sVar & " " & sValue
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If
                                    ' define Liquid rate constraint
                                    sValue = zGenArgs(7)
                                    If Not sValue = "*" Then
                                        n = sValue
                                        ' Liquid rate is converted with the same "STO" quantity
                                        ' code as oil.
                                        n = convertValue("STO", "", zUnits_G, n)
                                        sValue = n.ToString
                                        sVar = "*STL "
                                        sType = "*MAX "
                                        sLine = sType & sVar & " " & sValue
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If
                                    ' Set oil bhf.
                                    sValue = zGenArgs(9)
                                    If Not sValue = "*" Then
                                        n = sValue
                                        ' The fifth value pair is treated as a pressure and
                                        ' written as a *MAX *BHF limit.
                                        n = convertValue("PRES", "", zUnits_G, n) 'pres convert.
                                        sValue = n.ToString
                                        sVar = "*BHF "
                                        sType = "*MAX "
                                        sLine = sType & sVar & " " & sValue
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If
                                End If


                                ' If both keywords are found.. then do extraction of the common info.
                                If qPRI And qNotNone Then
                                    ' Only records having both PRI and another mode reach this
                                    ' *GCONM branch. A record with modes such as CON but no PRI
                                    ' matches neither this nor the all-NONE branch. It writes no
                                    ' lines, though it is still flagged as translated.
                                    sLine = "*GCONM " & setWellName(sGroupNameRoot)
                                    Call recordItem(sLine, zLines, nLines, mLines, qStat)

                                    'Handle The WaterMaxRate
                                    sType = ""
                                    ' Mode mapping: CON becomes *SHUTMOL, +CON becomes
                                    ' *SHUTMOLDOWN and WELL becomes *SHUTMOW. Only the water and
                                    ' gas limits are handled here. For example, water value 500
                                    ' with mode +CON gives "*MAXSTW 500 *SHUTMOLDOWN" if
                                    ' conversion leaves 500.
                                    If zGenArgs(4) = "CON" And Not zGenArgs(3) = "*" Then
                                        sType = "*MAXSTW "
                                        sShut = " *SHUTMOL"
                                        sValue = zGenArgs(3)
                                        n = sValue
                                        n = convertValue("STW", "", zUnits_G, n)
                                        sValue = n.ToString
                                    ElseIf zGenArgs(4) = "+CON" And Not zGenArgs(3) = "*" Then
                                        sType = "*MAXSTW "
                                        sShut = " *SHUTMOLDOWN"
                                        sValue = zGenArgs(3)
                                        n = sValue
                                        n = convertValue("STW", "", zUnits_G, n)
                                        sValue = n.ToString
                                    ElseIf zGenArgs(4) = "WELL" And Not zGenArgs(3) = "*" Then
                                        sType = "*MAXSTW "
                                        sShut = " *SHUTMOW"
                                        sValue = zGenArgs(3)
                                        n = sValue
                                        n = convertValue("STW", "", zUnits_G, n)
                                        sValue = n.ToString
                                    End If
                                    ' sType is cleared before each block, so an empty value means
                                    ' no mode matched and no line is written. sShut is not
                                    ' cleared, but it is used only when sType is set.
                                    If Not sType = "" Then
                                        sLine = sType & sValue & sShut
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If
                                    ' Handel GasMaxRate
                                    sType = ""
                                    ' Same mapping as for water, applied to the gas mode at
                                    ' position 6 and gas value at position 5 with "GRAT"
                                    ' conversion.
                                    If zGenArgs(6) = "CON" And Not zGenArgs(5) = "*" Then
                                        sType = "*MAXSTG "
                                        sShut = " *SHUTMOL"
                                        sValue = zGenArgs(5)
                                        n = sValue
                                        n = convertValue("GRAT", "", zUnits_G, n)
                                        sValue = n.ToString
                                    ElseIf zGenArgs(6) = "+CON" And Not zGenArgs(5) = "*" Then
                                        sType = "*MAXSTG "
                                        sShut = " *SHUTMOLDOWN"
                                        sValue = zGenArgs(5)  'OPERATE ON GAS RATE.
                                        n = sValue
                                        n = convertValue("GRAT", "", zUnits_G, n)
                                        sValue = n.ToString
                                    ElseIf zGenArgs(6) = "WELL" And Not zGenArgs(5) = "*" Then
                                        sType = "*MAXSTG "
                                        sShut = " *SHUTMOW"
                                        sValue = zGenArgs(5)
                                        n = sValue
                                        n = convertValue("GRAT", "", zUnits_G, n)
                                        sValue = n.ToString
                                    End If
                                    If Not sType = "" Then
                                        sLine = sType & sValue & sShut
                                        Call recordItem(sLine, zLines, nLines, mLines, qStat)
                                    End If

                                End If
                            End If
                            ' Ends the group search after the first match when getNameRoot
                            ' reported no variable part.
                            If Not qVariableFound Then Exit For
                        End If
                    Next iGrp
                End If
                ' Flags every non-comment line, including lines that parsed to no arguments or
                ' matched no group.
                Call FlagLineAsTransLated(nCount, nTrans, qStat)
            Next nCount
        End If
        If nLines > 0 Then
            'Check the groups
            Call checkGroups(qStat)
            Call TransLateLines(zLines, 1, nLines, 7, qStat)
        End If

        ' Reached only when every line of the block was processed without a runtime error.
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        ' ErrorToString describes the current error; the log entry names this routine so failures
        ' can be traced to GCONPRI.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGCONPRI", qStat)
        Resume Exit_Renamed
    End Sub

    ''' <summary>
    ''' Reads a PRIORITY block and stores its coefficients for later use by
    ''' TransLateEclipseKeyGCONPRI. It writes no IMEX lines. qOK follows the same rule as above:
    ''' True only when no runtime error occurred.
    ''' </summary>
    Sub TransLateEclipseKeyPRIORITY(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed


        Dim n As Integer
        Dim nArgs As Integer
        Dim sValue As String = ""
        Dim iStart As Integer
        Dim iBeg As Integer
        Dim iEnd As Integer
        Dim nCount As Integer
        Dim nMax As Integer
        Dim nLineArgs As Integer
        Dim qStat As Boolean
        Dim zGroupArguments(8) As String
        Dim zGenArgs(8) As String
        Dim sLine As String
        Dim sType As String = ""
        Dim s As String = ""
        Dim zGArgs(8) As String

        ' Defaults for the nine coefficients; any field omitted from the record becomes "0.0"
        ' after upDateArguments.
        zGArgs(0) = "0.0"
        zGArgs(1) = "0.0"
        zGArgs(2) = "0.0"
        zGArgs(3) = "0.0"
        zGArgs(4) = "0.0"
        zGArgs(5) = "0.0"
        zGArgs(6) = "0.0"
        zGArgs(7) = "0.0"
        zGArgs(8) = "0.0"

        ' Same call as in GCONPRI, with the names reversed: here nArgs gets the second output and
        ' n receives the last deck line of the block.
        Call getEclipseKeywordLimits(iPos, nArgs, iStart, n, nMax, qStat)
        Call FlagKeywordAsTransLated(iPos, nArgs, nTrans, nTransKey, qStat)

        If nMax > 0 Then
            iBeg = iStart
            iEnd = n
            For nCount = iBeg To iEnd
                s = zEclipse_AG(nCount - 1)
                ' Empty deck lines are skipped and left unflagged.
                If String.IsNullOrEmpty(s) Then Continue For
                ' Write comment.
                If checkIfCommentLine(s) Then
                    Call TransLateCommentsToImex(qComments, nCount + 1, nCount, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStat)
                    Continue For
                End If

                ' Process Eclipse argument line.
                Call processEclipseArgumentLine(s, zGroupArguments, nLineArgs, qStat)
                If nLineArgs > 0 Then
                    ' Set as soon as any data line parses and never cleared here. A GCONPRI
                    ' translated later in the same run therefore writes the priority formula
                    ' lines.
                    qPriority = True
                    Call upDateArguments(zGroupArguments, nLineArgs, zGArgs, 9, zGenArgs, qStat)
                    ' Each data line overwrites all nine entries, so with several lines the last
                    ' one wins.
                    zPriority_AG(0) = zGenArgs(0)
                    zPriority_AG(1) = zGenArgs(1)
                    zPriority_AG(2) = zGenArgs(2)
                    zPriority_AG(3) = zGenArgs(3)
                    zPriority_AG(4) = zGenArgs(4)
                    zPriority_AG(5) = zGenArgs(5)
                    zPriority_AG(6) = zGenArgs(6)
                    zPriority_AG(7) = zGenArgs(7)
                    zPriority_AG(8) = zGenArgs(8)
                    ' Values past the ninth only trigger a warning, shown unless qSilent_G is set;
                    ' they are not stored.
                    If nLineArgs > 9 Then
                        sLine = "WARNING: The options from 10 - 17 are not be supported in the ECL PRIORITY keyword conversion."
                        If Not qSilent_G Then
                            MsgBox(sLine)
                        End If
                        Call DataImporterDebug("DEBUG", sLine, qStat)
                    End If
                    ' Unlike GCONPRI, a line is flagged only when it produced arguments, so lines
                    ' that parse to nothing stay unflagged.
                    Call FlagLineAsTransLated(nCount, nTrans, qStat)
                End If
            Next nCount
        End If
        ' Success is reported only after the whole block is read without a runtime error.
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        ' The log entry names this routine so a failed PRIORITY conversion can be told apart from
        ' GCONPRI.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyPRIORITY", qStat)
        Resume Exit_Renamed
    End Sub

End Module
