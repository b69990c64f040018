' Translates the ECLIPSE schedule keywords GECON and NEWGCONPROD into IMEX group-control lines,
' with one public sub per keyword. Both subs follow the same path: getEclipseKeywordLimits gives
' the keyword's data lines in the shared deck zEclipse_AG, FlagKeywordAsTransLated marks the
' keyword, and each line is either passed to TransLateCommentsToImex or parsed into a record
' padded from zDefault by upDateArguments. A parsed record is matched against the known groups
' through getNameRoot and getGroupNames, and the IMEX lines it yields are buffered in wOutArray
' through recordItem. After the loop, and only if something was buffered, checkGroups and then
' TransLateLines are called to write the buffer. qOK becomes True only when the sub ends without a
' runtime error.
Imports DataImporter.Ecl2ImexGlobals
Imports DataImporter.EclipseDictionaryGlobals
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Reads each GECON record and writes a *GCONM block for each matched group. The record holds a
    ''' group name, two rates written as minimums, three maximum limits, an option field and a
    ''' YES/NO flag. Minimum rates above zero become *MINOIL or *MINGAS lines with *SHUTALL. The
    ''' *WCUT, *GOR and *WGR limits are written only when an action could be derived from the last
    ''' two fields. The flagging helpers advance nTrans and nTransKey.
    ''' </summary>
    Public Sub TransLateEclipseKeyGECON(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim Value As Single, iVal2 As Single, iVal3 As Single, iVal4 As Single, iVal5 As Single, iVal6 As Single
        Dim iRef As Integer, iEnd As Integer, iStart As Integer, nLines As Integer, jMax As Integer
        Dim iLine As Integer, nFields As Integer, I As Integer, lLen As Integer
        Dim wOut As String
        Dim zActionExceed As String
        Dim zProcedure As String
        Dim zCondition3 As String, zCondition4 As String, zCondition5 As String
        Dim nFirst As Integer, nLast As Integer
        Dim qFound As Boolean
        Dim zString As String, zKeyword As String
        Dim zCommand As String, zCommand2 As String
        Dim zSecondLine As String
        Dim zName As String, zLabel As String
        Dim zStatus As String, zWellStatus As String
        Dim zWellName As String
        Dim zVariable As String, zVariable2 As String
        Dim wRecord() As String, zOldRecord() As String, zDefault() As String
        Dim zMaxOilRateOptions As String
        Dim iVal4_2 As Single, iVal4_3 As Single, iGOR As Single
        Dim zString2 As String, zString3 As String, zString4 As String
        Dim zCommand3 As String
        Dim wOutArray() As String
        Dim nRecordLine As Integer, nMax As Integer
        Dim nArgs As Integer
        Dim qSuccess As Boolean
        Dim Pos4 As Integer
        Dim zGroupNamei As String, zGroupType As String
        Dim zTestName As String, zGroupName As String
        Dim nGroupChars As Integer, qValidate As Boolean
        Dim zStatusi As String
        Dim qConstant As Boolean
        Dim zStatus5 As String, zStatus6 As String
        Dim zStatus3 As String, zStatus4 As String
        Dim iWell As Integer
        Dim VariableC As String
        Dim ZVariable7 As String
        Dim rValue3 As Single, rValue6 As Single
        Dim zMax4 As String
        Dim zStatus2 As String

        ' Cleared first so that any path through ErrorHandler leaves qOK False, because
        ' ErrorHandler resumes at Continue_, which exits before the final assignment.
        qOK = False
        ' From here on, any runtime error jumps to ErrorHandler, for example CSng on a non-numeric
        ' field. Lines already buffered in wOutArray are then never written, because writing
        ' happens only after the loop.
        On Error GoTo ErrorHandler
        'Example GCON in text file
        '  'GRP1 ' 200 0.0  0.0 1.0E+20  1.0E+20  100.0  1.0E+20  '  YES *' /

        '   0     1   2    3      4        5      6       7     8   9

        'Example KeywordLine
        'GEFAC
        ' 'FORC' 1.0 0.0 0.0 0.0 /
        '1   2    3  4   5   6

        'Example Commands
        '*GCONM + *GRUP + *STG + *MAXG + UNDERPROD + *CONT_REV
        'GCONM "GPR1"  "PROD"  NONE 900000 1.0E+20 1.0E+20
        'GECON 'GRP2' NONE YES ' 2 ' /


        zActionExceed = ""
        zProcedure = ""
        zKeyword = ""
        zCondition3 = ""
        zCondition4 = ""
        zCondition5 = ""
        zName = ""
        zLabel = ""
        zCommand = ""
        zWellStatus = ""
        zString = ""
        zString2 = ""
        zString3 = ""
        zString4 = ""
        zCommand2 = ""
        zCommand3 = ""
        zSecondLine = ""
        zStatus = ""
        zWellStatus = ""
        zVariable = ""
        zVariable2 = ""
        zWellName = ""
        zMaxOilRateOptions = ""
        zTestName = ""
        zGroupNamei = ""
        ' wRecord, zOldRecord and zDefault hold the nine GECON fields at indices 0 to 8. wOutArray
        ' is a 100-slot output buffer. nLines carries that size into every recordItem call,
        ' together with nRecordLine, the count of lines buffered so far.
        wRecord = New String(8) {}
        zOldRecord = New String(8) {}
        zDefault = New String(8) {}
        wOutArray = New String(99) {}
        nRecordLine = 0
        nLines = 100
        ' The defaults are chosen so that an omitted field produces no output. Zero minimum rates
        ' fail the greater-than-zero tests, 1.0E+20 limits fail the below-1.0E+20 tests, and NONE
        ' with NO gives an empty action. For example, a record with only a group name and a first
        ' rate of 50 yields just the *GCONM header and *MINOIL 50 *SHUTALL.
        zDefault(0) = "*"
        zDefault(1) = "0.0"
        zDefault(2) = "0.0"
        zDefault(3) = "1.0E+20"
        zDefault(4) = "1.0E+20"
        zDefault(5) = "1.0E+20"
        zDefault(6) = "NONE"
        zDefault(7) = "NO"
        zDefault(8) = "0.0"
        '------------------------------------------------------

        'Get extents of ECLIPSE keywords lines as iStart to iEnd
        Call getEclipseKeywordLimits(iPos, iRef, iStart, iEnd, nFields, qSuccess)

        'Flag GECON as Translated and Increment Total translated keywords
        Call FlagKeywordAsTransLated(iPos, iRef, nTrans, nTransKey, qSuccess)

        '---------------------------------------------------------------------
        ' Begin parsing all GECON data lines for keyword GECON
        '---------------------------------------------------------------------
        If nFields > 0 Then
            ' Walks every line of the keyword block. Comment lines and argument lines go to
            ' different helpers, and both helpers receive nTrans.
            For iLine = iStart To iEnd Step 1

                ' The deck array is read at iLine - 1, one below the numbering returned by
                ' getEclipseKeywordLimits.
                zString = zEclipse_AG(iLine - 1)

                'Check for Comment line
                If (checkIfCommentLine(zString)) Then
                    ' Comment lines skip argument parsing and are not passed to
                    ' FlagLineAsTransLated in this branch. TransLateCommentsToImex receives the
                    ' qComments switch and the IMEX run buffer zImexRun_AG with its counters.
                    Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qSuccess)

                Else
                    ' Splits the line into raw fields in zOldRecord and sets nArgs to the number
                    ' found. When nArgs is 0 nothing is generated, but the line is still flagged
                    ' at the end of this branch.
                    Call processEclipseArgumentLine(zString, zOldRecord, nArgs, qSuccess)

                    If nArgs > 0 Then

                        ' nMax equals the nine slots of wRecord and is passed to upDateArguments
                        ' along with the defaults.
                        nMax = 9

                        'update the array wRecord()
                        Call upDateArguments(zOldRecord, nArgs,
                        zDefault, nMax,
                        wRecord, qSuccess)


                        ' Numeric fields by position: field 1 feeds *MINOIL, field 2 *MINGAS,
                        ' field 3 *WCUT, field 4 *GOR and field 5 *WGR. CSng raises an error on
                        ' non-numeric text, which ends the whole keyword through ErrorHandler.
                        Value = CSng(wRecord(1))
                        iVal2 = CSng(wRecord(2))
                        iVal4 = CSng(wRecord(3))
                        iVal5 = CSng(wRecord(4))
                        iVal6 = CSng(wRecord(5))

                        ' Field 6 selects the action and field 7 is the YES/NO flag. Field 8 is
                        ' filled but not read afterwards.
                        zMaxOilRateOptions = wRecord(6)
                        zStatus = wRecord(7)

                        ' Action precedence: YES in field 7 gives *STOP whatever field 6 holds.
                        ' Otherwise field 6 maps CON to *SHUTMOL, +CON to SHUTMOLDOWN, WELL to
                        ' SHUTMOW and ALL to *SHUTALL. NONE or any other text leaves the action
                        ' empty, which suppresses the three maximum limits below.
                        If zStatus = "YES" Then
                            zWellStatus = "*STOP"
                        Else
                            If zMaxOilRateOptions = "NONE" Then
                                zWellStatus = ""
                            Else
                                If zMaxOilRateOptions = "CON" Then
                                    zWellStatus = "*SHUTMOL"
                                Else
                                    If zMaxOilRateOptions = "+CON" Then
                                        zWellStatus = "SHUTMOLDOWN"
                                    Else
                                        If zMaxOilRateOptions = "WELL" Then
                                            zWellStatus = "SHUTMOW"
                                        Else
                                            If zMaxOilRateOptions = "ALL" Then
                                                zWellStatus = "*SHUTALL"
                                            Else
                                                zWellStatus = ""
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' getNameRoot turns the record's group name into the root zName compared
                        ' against each known group. It also returns a character count and
                        ' qValidate, which decides later whether the group search stops at the
                        ' first match.
                        zGroupNamei = wRecord(0)
                        Call getNameRoot(zGroupNamei, zName, nGroupChars, qValidate)

                        'Find the group and set its minimum rates and limits
                        For I = 1 To nGroupNames_G Step 1
                            ' getGroupNames produces the test name for group index I, using the
                            ' character count and qValidate from getNameRoot. Every group whose
                            ' test name equals zName receives the lines below, so one record can
                            ' emit several *GCONM blocks when qValidate is True.
                            Call getGroupNames(I, qValidate, nGroupChars, zGroupNamei, zTestName, qSuccess)
                            If zTestName = zName Then
                                ' qConstant makes the *GCONM header appear once per matched group,
                                ' just before its first written limit, and not at all if no limit
                                ' applies. Every limit block below checks it and then clears it.
                                qConstant = True

                                If Value > 0 Then
                                    If qConstant = True Then
                                        zCommand = "*GCONM " & setWellName(zGroupNamei)
                                        Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                        qConstant = False
                                    End If
                                    ' Minimum rates always use *SHUTALL, independent of the action
                                    ' derived from fields 6 and 7. For example, a first rate of
                                    ' 200 gives *MINOIL   200  *SHUTALL.
                                    zCommand = "*MINOIL   " & Value.ToString & "  *SHUTALL"
                                    Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                End If
                                If iVal2 > 0 Then
                                    If qConstant = True Then
                                        zCommand = "*GCONM " & setWellName(zGroupNamei)
                                        Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                        qConstant = False
                                    End If
                                    zCommand = "*MINGAS   " & iVal2.ToString & "  *SHUTALL"
                                    Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                End If

                                'If the action is not defaulted set the appropriate limit
                                If Not String.IsNullOrEmpty(zWellStatus) Then


                                    'If the limit is not DEFAULTED (1.0E+20)
                                    If iVal4 < 1.0E+20 Then
                                        ' The default text 1.0E+20 converts to a Single that
                                        ' widens to a Double not below 1.0E+20. A defaulted limit
                                        ' therefore fails the test above, and only an entered
                                        ' smaller value reaches this block.
                                        If qConstant Then
                                            zCommand = "*GCONM " & setWellName(zGroupNamei)
                                            Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                            qConstant = False
                                        End If

                                        ' The water-cut limit is written without unit conversion,
                                        ' followed by the derived action.
                                        zCommand = "*WCUT   " & iVal4.ToString & "  " & zWellStatus
                                        Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                    End If

                                    'If the limit is not DEFAULTED (1.0E+20)
                                    If iVal5 < 1.0E+20 Then
                                        If qConstant Then
                                            zCommand = "*GCONM " & setWellName(zGroupNamei)
                                            Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                            qConstant = False
                                        End If
                                        ' In FIELD units the GOR field is scaled by 1000 before
                                        ' writing, so 1.5 becomes 1500. Any other unit system
                                        ' passes the value through unchanged.
                                        If zUnits_G = "FIELD" Then
                                            iGOR = iVal5 * 1000.0F
                                        Else
                                            iGOR = iVal5
                                        End If
                                        zCommand = "*GOR   " & iGOR.ToString & "  " & zWellStatus
                                        Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                    End If

                                    'If the limit is not DEFAULTED (1.0E+20)
                                    If iVal6 < 1.0E+20 Then
                                        If qConstant Then
                                            zCommand = "*GCONM " & setWellName(zGroupNamei)
                                            Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                            qConstant = False
                                        End If
                                        If zUnits_G = "FIELD" Then
                                            ' In FIELD units the field 5 ratio is scaled by 0.001,
                                            ' so 5000 becomes 5, and the Double product is
                                            ' narrowed back into the Single iGOR.
                                            iGOR = iVal6 * 0.001
                                        Else
                                            iGOR = iVal6
                                        End If
                                        zCommand = "*WGR   " & iGOR.ToString & "  " & zWellStatus
                                        Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                    End If
                                End If
                                ' With qValidate False the first matching group ends the search.
                                ' Otherwise the loop continues through all nGroupNames_G groups.
                                If qValidate = False Then
                                    Exit For
                                End If
                            End If
                        Next I
                    End If
                    ' Every non-comment line is flagged, whether or not it matched a group or
                    ' produced output.
                    Call FlagLineAsTransLated(iLine, nTrans, qSuccess)

                End If

            Next iLine
        End If

        'Write out the array wOutArray to the SYVOLIA file
        If nRecordLine > 0 Then

            ' checkGroups runs before the buffered lines are passed to TransLateLines, and only
            ' when at least one line was buffered. A GECON keyword that generates nothing writes
            ' nothing.
            Call checkGroups(qSuccess)

            jMax = 7

            Call TransLateLines(wOutArray, 1, nRecordLine, 7, qSuccess)

        End If

        qOK = True

Continue_:
        Exit Sub
ErrorHandler:
        ' Logs the error text with the keyword name through DataImporterDebug, then exits through
        ' Continue_. qOK stays False, the buffered lines are discarded, and a keyword already
        ' flagged by FlagKeywordAsTransLated stays flagged.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in " & "ECLipse2ImexSCHEDULE" & " - TransLateEclipseKeyGECON", qSuccess)
        Resume Continue_

    End Sub

    ''' <summary>
    ''' Reads each NEWGCONPROD record and can write three kinds of output for each matched group.
    ''' First, a *GCONP block of *MAX lines for every rate field left off its default. Second, a
    ''' *GCONP block with a *GTARGET line and a constraint line ending in *CONT, for the control
    ''' mode in field 1. Third, a *GUIDEP line when field 8 holds a positive guide rate. Rates pass
    ''' through convertValue with zUnits_G, and each written constraint is reported to
    ''' UpdateGroupConstraints.
    ''' </summary>
    Public Sub TransLateEclipseKeyNEWGCONPROD(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim Value As Double, iVal2 As Double, iVal3 As Double, iVal4 As Double, iVal5 As Double
        Dim iRef As Integer, iEnd As Integer, iStart As Integer, nLines As Integer, jMax As Integer
        Dim iLine As Integer, nFields As Integer, I As Integer, lLen As Integer
        Dim wOut As String
        Dim zProcedure As String
        Dim zCondition1 As String, zCondition2 As String, zCondition3 As String, zCondition4 As String, zCondition5 As String
        Dim zCondition6 As String
        Dim nFirst As Integer, nLast As Integer
        Dim qFound As Boolean
        Dim zString As String, zKeyword As String
        Dim zCommand As String, zCommand2 As String
        Dim zComment As String, zPressure As String, zWaterSense As String, zCorr As String
        Dim zSecondLine As String
        Dim zName As String, zLabel As String
        Dim zStatus As String, zWellStatus As String
        Dim zAction As String
        Dim zWellName As String, zWellName2 As String
        Dim zVariable As String, zVariable2 As String
        Dim zOldRecord() As String, zDefault() As String
        Dim wRecord() As String
        Dim wOutArray() As String
        Dim zMaxOilRateOptions As String
        Dim iVal4_2 As Single, iVal4_3 As Single, iGOR As Single
        Dim zString2 As String, zString3 As String, zString4 As String, zString5 As String
        Dim zUnitCase As String, zFieldUnits As String
        Dim nRecordLine As Integer, nMax As Integer
        Dim nArgs As Integer
        Dim qSuccess As Boolean
        Dim nWellRow As Integer, Pos4 As Integer
        Dim zGroupNamei As String, zGroupType As String, zGroupName As String
        Dim zTestName As String
        Dim nGroupChars As Integer
        Dim lineNumber As Integer, nWells As Integer, qValidate As Boolean
        Dim lci As Integer, lcf As Integer
        Dim zStatusi As String, zWellStatusi As String
        Dim zControl As String, zConstraint As String, zTarget As String
        Dim zWellType_ar As String
        Dim iWell As Integer
        Dim nValue1 As Double, sValue1 As String, nValue2 As Double, nValue3 As Double, nValue4 As Double, nValue5 As Double
        Dim sValue2 As String, sValue3 As String, sValue4 As String, sValue5 As String
        Dim sValue6 As String, qConstant As Boolean
        Dim zStatus5 As String, zStatus6 As String
        Dim zStatus3 As String, zStatus4 As String
        Dim zStatus2 As String, nStatusI As String

        ' Same contract as in the GECON sub: qOK stays False unless the end of the sub is reached
        ' without a runtime error.
        qOK = False
        On Error GoTo ErrorHandler
        'Example GCON in text file
        '  'GRP1 ' 200 0.0  0.0 1.0E+20  1.0E+20  100.0  1.0E+20  '  YES *' /

        '   0     1   2    3      4        5      6       7     8   9

        'Example KeywordLine
        'GEFAC
        ' 'FORC' 1.0 0.0 0.0 0.0 /
        '1   2    3  4   5   6

        'Example Commands
        '*GCONM + *GRUP + *STG + *MAXG + UNDERPROD + *CONT_REV
        'GCONM "GPR1"  "PROD"  NONE 900000 1.0E+20 1.0E+20
        'GECON 'GRP2' NONE YES ' 2 ' /


        zProcedure = ""
        zKeyword = ""
        zName = ""
        zLabel = ""
        zWellName2 = ""
        zCommand = ""
        zWellStatus = ""
        zString = ""
        zString3 = ""
        zString4 = ""
        zString5 = ""
        zCommand2 = ""
        zSecondLine = ""
        zStatus = ""
        zWellStatus = ""
        zVariable = ""
        zVariable2 = ""
        zWellName = ""
        zStatus2 = ""
        zStatus3 = ""
        zStatus4 = ""
        zStatus5 = ""
        zStatus6 = ""
        zComment = ""
        zCorr = ""
        zPressure = ""
        zWaterSense = ""
        zGroupNamei = ""
        zConstraint = ""
        zTarget = ""
        zControl = ""
        zTestName = ""
        zWellType_ar = ""
        zString2 = ""
        zAction = ""
        ' Fifteen slots per NEWGCONPROD record, indices 0 to 14; nMax below matches this count.
        ' wOutArray and nLines play the same buffer role as in GECON.
        wRecord = New String(14) {}
        zOldRecord = New String(14) {}
        zDefault = New String(14) {}
        wOutArray = New String(99) {}
        nRecordLine = 0
        nLines = 100
        ' Field 1 defaults to NONE, which selects the NONE control. Rate fields 2 to 5 default to
        ' the text 1.0E+20, and the *MAX stage compares that as text, so only this exact spelling
        ' counts as omitted.
        zDefault(0) = "*"
        zDefault(1) = "NONE"
        zDefault(2) = "1.0E+20"
        zDefault(3) = "1.0E+20"
        zDefault(4) = "1.0E+20"
        zDefault(5) = "1.0E+20"
        zDefault(6) = "NONE"
        zDefault(7) = "YES"
        ' Field 8 defaults to "*", which the guide-rate stage treats as no guide rate.
        zDefault(8) = "*"
        zDefault(9) = " "
        ' Fields 10 to 12 default to "*". The water and gas targets keep the field 6 value while
        ' their field is "*", whereas the liquid target always takes field 12.
        zDefault(10) = "*"
        zDefault(11) = "*"
        zDefault(12) = "*"
        ' Fields 13 and 14 default to 1.0E+20. Field 13 is read for the BHF target only when the
        ' line gave at least 14 fields.
        zDefault(13) = "1.0E+20"
        zDefault(14) = "1.0E+20"

        'Get extents of ECLIPSE keywords lines as iStart to iEnd
        Call getEclipseKeywordLimits(iPos, iRef, iStart, iEnd, nFields, qSuccess)

        'Flag NEWGCONPROD as Translated and Increment Total translated keywords
        Call FlagKeywordAsTransLated(iPos, iRef, nTrans, nTransKey, qSuccess)

        '---------------------------------------------------------------------
        ' Begin parsing all NEWGCONPROD data lines for keyword NEWGCONPROD
        '---------------------------------------------------------------------
        If nFields > 0 Then
            For iLine = iStart To iEnd Step 1

                zString = zEclipse_AG(iLine - 1)

                'Check for Comment line
                If (checkIfCommentLine(zString)) Then
                    Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qSuccess)
                Else
                    Call processEclipseArgumentLine(zString, zOldRecord, nArgs, qSuccess)

                    If nArgs > 0 Then

                        nMax = 15
                        'update the array wRecord()
                        Call upDateArguments(zOldRecord, nArgs,
                        zDefault, nMax,
                        wRecord, qSuccess)

                        'This is a new group so it always has a name, command and definition
                        zGroupNamei = wRecord(0)

                        ' Group matching works as in GECON: every known group whose test name
                        ' equals zName is processed, and the search stops after the first match
                        ' unless qValidate is True.
                        Call getNameRoot(zGroupNamei, zName, nGroupChars, qValidate)

                        'Find the group and set its production targets and limits
                        For I = 1 To nGroupNames_G Step 1
                            Call getGroupNames(I, qValidate, nGroupChars, zGroupNamei, zTestName, qSuccess)
                            If zTestName = zName Then

                                ' zStatus and zStatus3 are the trimmed first two and first three
                                ' characters of the control mode, and both control passes test
                                ' letters in them. Substring needs at least three characters, as
                                ' NONE and modes such as ORAT have. A shorter field throws and
                                ' sends control to ErrorHandler.
                                zStatus = wRecord(1).Substring(0, 2).Trim
                                zStatus3 = wRecord(1).Substring(0, 3).Trim
                                ' An action is read from field 6 only when the line supplied at
                                ' least seven fields. Otherwise zWellStatus is cleared, which
                                ' later keeps the constraint line on *GTARGET instead of *MAX.
                                If nArgs >= 7 Then


                                    zWellStatus = wRecord(6)
                                    If zWellStatus = "CON" Then
                                        zAction = " *SHUTMOL "
                                    Else
                                        If zWellStatus = "+CON" Then
                                            zAction = " *SHUTMOLDOWN "
                                        Else
                                            If zWellStatus = "WELL" Then
                                                zAction = " *SHUTMOW "
                                            Else
                                                zAction = " *CON "
                                            End If
                                        End If
                                    End If
                                Else
                                    zWellStatus = ""
                                End If

                                ' First control pass, whose zControl is only consulted by the *MAX
                                ' stage. Tests run in the order N, O, WR, G, L, RE and the first
                                ' hit wins, so GRAT gives *STG and RESV reaches BHF. A mode
                                ' matching none of these leaves zControl empty.
                                If InStr(1, zStatus, "N") > 0 Then
                                    zControl = "NONE "
                                    zSecondLine = ""
                                Else
                                    If InStr(1, zStatus, "O") > 0 Then
                                        zControl = "*STO "
                                    Else
                                        If InStr(1, zStatus3, "WR") > 0 Then
                                            zControl = "*STW "
                                        Else
                                            If InStr(1, zStatus, "G") > 0 Then
                                                zControl = "*STG "
                                            Else
                                                If InStr(1, zStatus, "L") > 0 Then
                                                    zControl = "*STL "
                                                Else
                                                    If InStr(1, zStatus3, "RE") > 0 Then
                                                        zControl = "BHF"
                                                    Else
                                                        If InStr(1, zStatus, "P") > 0 Then
                                                            zControl = ""
                                                            zSecondLine = ""
                                                            zWellStatus = ""
                                                        Else
                                                            If InStr(1, zStatus3, "WG") > 0 Then
                                                                zControl = ""
                                                                zSecondLine = ""
                                                                zWellStatus = ""
                                                            Else
                                                                If InStr(1, zStatus, "C") > 0 Then
                                                                    zControl = ""
                                                                    zSecondLine = ""
                                                                    zWellStatus = ""
                                                                Else
                                                                    If InStr(1, zStatus, "F") > 0 Then
                                                                        zControl = ""
                                                                        zSecondLine = ""
                                                                        zWellStatus = ""
                                                                    Else
                                                                        zControl = ""
                                                                        zSecondLine = ""
                                                                        zWellStatus = ""
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' The *MAX stage builds one multi-line command: the *GCONP header
                                ' plus a *MAX line for each of fields 2 to 5 whose text differs
                                ' from its default, joined with Environment.NewLine. The command
                                ' is buffered by the InStr test below only if at least one *MAX
                                ' line was added.
                                zCommand = "*GCONP " & setWellName(zGroupNamei)
                                If wRecord(2) = zDefault(2) Then
                                Else
                                    zString2 = wRecord(2)
                                    ' CDbl fails on non-numeric text and ends the keyword through
                                    ' ErrorHandler. zUnitCase and zFieldUnits are passed here in
                                    ' the opposite order to the later calls, but the pair of
                                    ' values passed is the same: STO first, then an empty string.
                                    nValue2 = CDbl(zString2)
                                    zUnitCase = "STO"
                                    zFieldUnits = ""
                                    nValue2 = convertValue(zUnitCase, zFieldUnits, zUnits_G, nValue2)
                                    zString2 = nValue2.ToString
                                    If Not zControl = "*STO" Then
                                        zCommand = zCommand & Environment.NewLine & "*MAX *STO  " & zString2
                                    End If
                                End If

                                If wRecord(3) = zDefault(3) Then
                                Else
                                    ' For example, field 3 = 800 appends *MAX *STW followed by 800
                                    ' after convertValue. Water and liquid rates reuse the STO
                                    ' tag, and gas uses GRAT.
                                    zString3 = wRecord(3)
                                    nValue3 = CDbl(zString3)
                                    zFieldUnits = "STO"
                                    zUnitCase = ""
                                    nValue3 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue3)
                                    zString3 = nValue3.ToString
                                    If Not zControl = "*STW" Then
                                        zCommand = zCommand & Environment.NewLine & "*MAX *STW  " & zString3
                                    End If
                                End If

                                If wRecord(4) = zDefault(4) Then
                                Else
                                    zString4 = wRecord(4)
                                    nValue4 = CDbl(zString4)
                                    zFieldUnits = "GRAT"
                                    zUnitCase = ""
                                    nValue4 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue4)
                                    zString4 = nValue4.ToString
                                    If Not zControl = "*STG" Then
                                        zCommand = zCommand & Environment.NewLine & "*MAX *STG  " & zString4
                                    End If
                                End If

                                If wRecord(5) = zDefault(5) Then
                                Else
                                    zString5 = wRecord(5)
                                    nValue5 = CDbl(zString5)
                                    zFieldUnits = "STO"
                                    zUnitCase = ""
                                    nValue5 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue5)
                                    zString5 = nValue5.ToString
                                    If Not zControl = "*STL" Then
                                        zCommand = zCommand & Environment.NewLine & "*MAX *STL  " & zString5
                                    End If
                                End If
                                If zControl = "*STO" Then

                                End If
                                If InStr(1, zCommand, "*MAX") > 0 Then
                                    Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                End If

                                ' Second control pass, which picks the target and its value. N
                                ' gives NONE with no value. O takes field 2, WR field 3, GR field
                                ' 4 and LR field 5, each converted like the *MAX values. RE gives
                                ' BHF, with field 13 only when at least 14 fields were given.
                                ' Unlike the first pass it looks for GR and LR, so a lone G or L
                                ' does not select a target.
                                If InStr(1, zStatus, "N") > 0 Then
                                    zControl = "NONE"
                                    zSecondLine = ""
                                Else
                                    If InStr(1, zStatus, "O") > 0 Then
                                        zControl = "*STO "
                                        ' The target value is converted even when field 2 still
                                        ' holds its 1.0E+20 default text.
                                        zSecondLine = wRecord(2)
                                        nValue2 = CDbl(zSecondLine)
                                        zFieldUnits = "STO"
                                        zUnitCase = ""
                                        nValue2 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue2)
                                        zSecondLine = nValue2.ToString
                                    Else
                                        If InStr(1, zStatus3, "WR") > 0 Then
                                            zControl = "*STW "
                                            zSecondLine = wRecord(3)
                                            nValue3 = CDbl(zSecondLine)
                                            zFieldUnits = "STO"
                                            zUnitCase = ""
                                            nValue3 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue3)
                                            zSecondLine = nValue3.ToString
                                            If Not wRecord(10) = "*" Then
                                                zWellStatus = wRecord(10)
                                            End If
                                        Else
                                            If InStr(1, zStatus, "GR") > 0 Then
                                                zControl = "*STG "
                                                zSecondLine = wRecord(4)
                                                nValue4 = CDbl(zSecondLine)
                                                zFieldUnits = "GRAT"
                                                zUnitCase = ""
                                                nValue4 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue4)
                                                zSecondLine = nValue4.ToString
                                                If Not wRecord(11) = "*" Then
                                                    zWellStatus = wRecord(11)
                                                End If
                                            Else
                                                If InStr(1, zStatus, "LR") > 0 Then
                                                    zControl = "*STL "
                                                    zSecondLine = wRecord(5)
                                                    nValue5 = CDbl(zSecondLine)
                                                    zFieldUnits = "STO"
                                                    zUnitCase = ""
                                                    nValue5 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue5)
                                                    zSecondLine = nValue5.ToString
                                                    zWellStatus = wRecord(12)
                                                Else
                                                    If InStr(1, zStatus3, "RE") > 0 Then
                                                        zControl = "BHF"
                                                        If nArgs >= 14 Then
                                                            zSecondLine = wRecord(13)
                                                        Else
                                                            zSecondLine = ""
                                                        End If
                                                        zWellStatus = ""
                                                    Else
                                                        If InStr(1, zStatus, "P") > 0 Then
                                                            zControl = ""
                                                            zSecondLine = ""
                                                            zWellStatus = ""
                                                        Else
                                                            If InStr(1, zStatus3, "WG") > 0 Then
                                                                zControl = ""
                                                                zSecondLine = ""
                                                                zWellStatus = ""
                                                            Else
                                                                If InStr(1, zStatus, "C") > 0 Then
                                                                    zControl = ""
                                                                    zSecondLine = ""
                                                                    zWellStatus = ""
                                                                Else
                                                                    If InStr(1, zStatus, "F") > 0 Then
                                                                        zControl = ""
                                                                        zSecondLine = ""
                                                                        zWellStatus = ""
                                                                    Else
                                                                        zControl = ""
                                                                        zSecondLine = ""
                                                                        zWellStatus = ""
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If


                                ' Control block: a NONE or rate target writes the *GCONP header
                                ' and a *GTARGET line with the control and value. It then reports
                                ' *GTARGET to UpdateGroupConstraints with an empty well type.
                                If Not String.IsNullOrEmpty(zControl) Then
                                    zCommand = "*GCONP " & setWellName(zGroupNamei)
                                    Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                    If Not zControl = "" Then
                                        zConstraint = "*GTARGET"
                                        zCommand = zConstraint & " " & zControl & " " & zSecondLine
                                        Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                        zWellType_ar = ""
                                        Call UpdateGroupConstraints(zGroupNamei, zConstraint, zWellType_ar)
                                    End If
                                    ' The next line reuses zConstraint: *MAX when an action
                                    ' survived, otherwise it stays *GTARGET. Example: ORAT with
                                    ' field 2 = 500 and no sixth field writes *GTARGET *STO with
                                    ' the converted 500 twice, the second time ending in *CONT.
                                    ' With field 6 = CON, the second line starts with *MAX
                                    ' instead.
                                    If Not zWellStatus = "" Then
                                        zConstraint = "*MAX "
                                    End If

                                    zTarget = " *CONT"

                                    zCommand = zConstraint & " " & zControl & " " & zSecondLine & zTarget
                                    Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)

                                    zWellType_ar = ""
                                    ' The constraint chosen for the *CONT line is reported as
                                    ' well, so this block makes two UpdateGroupConstraints calls
                                    ' per matched group.
                                    Call UpdateGroupConstraints(zGroupNamei, zConstraint, zWellType_ar)
                                End If

                                ' The guide-rate stage is independent of the control mode: field 8
                                ' holds the rate, and the default "*" skips it. Val returns 0 for
                                ' text that does not start with a number, so such a field is
                                ' skipped instead of raising an error.
                                zSecondLine = wRecord(8)
                                If zSecondLine = "*" Then
                                Else
                                    If Val(zSecondLine) > 0.0 Then

                                        ' A positive guide rate takes its phase from the first
                                        ' characters of column 9. The single-space default matches
                                        ' no phase, so no *GUIDEP line is written.
                                        zStatus = Left(wRecord(9), 2).Trim
                                        zStatus3 = Left(wRecord(9), 3).Trim

                                        ' Phase tests run in the order OI, WA, G, L, so OIL gives
                                        ' *STO, WAT *STW, GAS *STG and LIQ *STL. Any other phase
                                        ' leaves zControl empty. Water and liquid guide rates are
                                        ' converted with the STO tag, gas with GRAT.
                                        If InStr(1, zStatus3, "OI") > 0 Then
                                            zControl = "*STO "
                                            nValue2 = CDbl(zSecondLine)
                                            zFieldUnits = "STO"
                                            zUnitCase = ""
                                            nValue2 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue2)
                                            zSecondLine = nValue2.ToString
                                        Else
                                            If InStr(1, zStatus3, "WA") > 0 Then
                                                zControl = "*STW "
                                                nValue2 = CDbl(zSecondLine)
                                                zFieldUnits = "STO"
                                                zUnitCase = ""
                                                nValue2 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue2)
                                                zSecondLine = nValue2.ToString
                                            Else
                                                If InStr(1, zStatus, "G") > 0 Then
                                                    zControl = "*STG "
                                                    nValue3 = CDbl(zSecondLine)
                                                    zFieldUnits = "GRAT"
                                                    zUnitCase = ""
                                                    nValue3 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue3)
                                                    zSecondLine = nValue3.ToString
                                                Else
                                                    If InStr(1, zStatus, "L") > 0 Then
                                                        zControl = "*STL "
                                                        nValue4 = CDbl(zSecondLine)
                                                        zFieldUnits = "STO"
                                                        zUnitCase = ""
                                                        nValue4 = convertValue(zFieldUnits, zUnitCase, zUnits_G, nValue4)
                                                        zSecondLine = nValue4.ToString
                                                    Else
                                                        If InStr(1, zStatus, "R") > 0 Then
                                                            zControl = ""
                                                        Else
                                                            If InStr(1, zStatus3, "WG") > 0 Then
                                                                zControl = ""
                                                            Else
                                                                If InStr(1, zStatus, "C") > 0 Then
                                                                    zControl = ""
                                                                Else
                                                                    If InStr(1, zStatus, "I") > 0 Then
                                                                        zControl = ""
                                                                    Else
                                                                        If InStr(1, zStatus, "P") > 0 Then
                                                                            zControl = ""
                                                                        Else
                                                                            If InStr(1, zStatus, "F") > 0 Then
                                                                                zControl = ""
                                                                            Else
                                                                                zControl = ""
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        If Not String.IsNullOrEmpty(zControl) Then
                                            ' Writes *GUIDEP with the phase control placed before
                                            ' the group name, then reports *MAX to
                                            ' UpdateGroupConstraints with the raw field 9 text as
                                            ' the well type. Example: field 8 = 2 and field 9 =
                                            ' OIL give *GUIDEP *STO followed by the group and the
                                            ' converted 2.
                                            zCommand = "*GUIDEP " & zControl & " " & setWellName(zGroupNamei) & " " & zSecondLine
                                            Call recordItem(zCommand, wOutArray, nRecordLine, nLines, qSuccess)
                                            zConstraint = "*MAX"
                                            zWellType_ar = wRecord(9)
                                            Call UpdateGroupConstraints(zGroupNamei, zConstraint, zWellType_ar)

                                        End If

                                    End If
                                End If

                                ' As in GECON, a False qValidate ends the group search at the
                                ' first match.
                                If qValidate = False Then
                                    Exit For
                                End If

                            End If
                        Next I

                    End If

                    ' Every non-comment line is flagged, whether or not it matched a group or
                    ' produced output.
                    Call FlagLineAsTransLated(iLine, nTrans, qSuccess)

                End If

            Next iLine
        End If


        If nRecordLine > 0 Then


            ' As in GECON, checkGroups runs and the buffer is written only when the loop buffered
            ' at least one line.
            Call checkGroups(qSuccess)

            Call TransLateLines(wOutArray, 1, nRecordLine, 7, qSuccess)

        End If

        qOK = True

Continue_:
        Exit Sub
ErrorHandler:
        ' Logs with this keyword's name and exits through Continue_, leaving qOK False and
        ' discarding the buffered lines.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in " & "ECLipse2ImexSCHEDULE" & " - TransLateEclipseKeyNEWGCONPROD", qSuccess)
        Resume Continue_

    End Sub


End Module
