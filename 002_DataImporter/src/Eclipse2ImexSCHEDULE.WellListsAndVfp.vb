' Translates the Eclipse SCHEDULE keywords WLIST, VFPPROD/VFPINJ, GCONINJE and GLIFTOPT into Imex
' input. Each routine first asks getEclipseData for the keyword's line range and flags the keyword
' as translated. It then walks the source lines in zEclipse_AG, sending comment lines to
' TransLateCommentsToImex and splitting the others into arguments with processEclipseArgumentLine.
' WLIST only updates the shared WELIST array; VFP feeds a VFPPRODInfo or VFPINJInfo builder and
' appends to VFPINDEXMAP; GCONINJE buffers GCONI and GUIDEI lines and emits them after the loop;
' GLIFTOPT writes GLIFT tokens straight into the Imex run arrays. Every routine sets qOK to False
' on entry and sends runtime errors to DataImporterDebug.
Imports DataImporter.ECLipse2Imex
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.Ecl2ImexGlobals



Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' iPos locates the keyword in the Eclipse line arrays, and nTrans and nTransKey are passed by
    ''' reference to the flagging helpers. qOK turns True only when the whole line range has been
    ''' walked without a runtime error.
    ''' </summary>
    Public Sub TransLateEclipseKeyWLIST(ByRef qComments As Boolean,
                      ByRef iPos As Integer, ByRef nTrans As Integer,
                      ByRef nTransKey As Integer, ByRef qOK As Boolean)


        ' Translates the Eclipse WLIST keyword: maintains the named well lists
        ' (options NEW, ADD and DEL) that later keywords refer to.
        Dim ii As Integer
        Dim arg As Integer
        Dim nArg As Integer
        Dim ist As Integer
        Dim iend As Integer
        Dim mm As Integer
        Dim zError As String
        Dim qExcel As Boolean
        Dim ILOC As Integer
        Dim nCM As Integer
        Dim j2 As Integer
        Dim nset As Integer
        Dim iRead As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim nVal As Integer
        Dim RH As Double
        Dim iii As Integer
        Dim kk As Integer
        Dim k As Integer
        Dim z2 As String
        Dim m2 As Integer
        Dim m As Integer
        Dim n As Integer
        Dim zTarget As String
        Dim zType As String
        Dim WGROIL As String
        Dim WGRWAT As String
        Dim WGRGAS As String
        Dim zWGSTOCG As String
        Dim nIMexRecur As Integer
        Dim lqtr As Integer
        Dim qOpen As Boolean
        Dim ierror As Integer
        Dim ilen As Integer
        Dim iWell As Integer
        Dim nWell As Integer
        Dim zCycleType As String
        Dim VRVoidage As String
        Dim VRReinject As String
        Dim ReinjNum As String
        Dim qReinKeyWord As Boolean
        Dim qTargetSet As Boolean
        Dim GINJGTARG As Double
        Dim WINJGTARG As Double
        Dim GRECGTARG As Double
        Dim GINJGPHASE As String
        Dim WINJGPHASE As String
        Dim GRECGPHASE As String
        Dim VoidageReplacementGas As String
        Dim GroupName As String
        Dim nWGPRU As Integer
        Dim BackupCycleNum As String
        Dim GRECGNUM As String
        Dim nWGINJG As Integer
        Dim nGroups As Integer
        Dim qLastGroup As Boolean
        Dim iGroup As Integer
        Dim zTime As String

        Dim zWord As String
        Dim zArg As String
        Dim zWells As String
        Dim zWell As String
        Dim zWellList As String


        Dim nArgEcl As Integer
        Dim zArgEcl(0) As String
        Dim iDate As Integer
        Dim iLine As Integer
        Dim iLabel1 As Integer
        Dim iline1 As Integer
        Dim iLine2 As Integer
        Dim Nlines As Integer
        Dim LINE As Integer
        Dim zLine As String
        Dim j As Integer
        Dim i As Integer
        Dim nWList_0 As Integer
        Dim iargLine As Integer

        qOK = False

        On Error GoTo ErrorHandler

        Dim qDebug As Boolean

        ' zLine collects text across physical lines until a record terminator is seen, so it must
        ' start empty.
        zLine = ""


        'Return the line limits of the keyword
        Call getEclipseData.getEclipseKeywordLimits(iPos, iLabel1, iline1, iLine2, Nlines, qDebug)
        ' Flagging happens before any line is parsed, so the whole keyword counts as translated
        ' even when a record is later rejected with a warning.
        Call FlagKeywordAsTransLated(iPos, iLabel1, nTrans, nTransKey, qDebug)


        ' LINE is 1-based while zEclipse_AG is 0-based, which is why each access uses LINE - 1.
        For LINE = iline1 To iLine2


            ' Comment lines are translated on their own and never added to zLine, so a comment
            ' between two parts of a record does not split the record.
            If (checkIfCommentLine(zEclipse_AG(LINE - 1))) Then
                Call TransLateCommentsToImex(qComments, LINE + 1, LINE, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)

            Else
                ' The leading space stops the last token of one line from merging with the first
                ' token of the next. For example, 'LIST1 NEW W1' followed by 'W2 /' gives ' LIST1
                ' NEW W1 W2 /'.
                zLine = zLine + " " + zEclipse_AG(LINE - 1)

                ' Only text containing '/' closes a WLIST record; until then the buffer keeps
                ' growing.
                If (InStr(1, zLine, "/") > 0) Then


                    ' The code below reads argument 0 as the list name, argument 1 as the option
                    ' and arguments 2 onward as well names.
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgEcl, nArgEcl, qDebug)

                    ' if there is no / then a WLIST command line cannot be complete and this part of the
                    ' line will be handled with the next line of E100 data
                    If (nArgEcl > 0) Then

                        ' The option is compared as an exact word; any other word goes to the
                        ' unsupported-option warning.
                        If (zArgEcl(1) = "NEW") Then
                            ' NEW always appends another list, even when a list with that name
                            ' already exists. Later ADD and DEL records then act on every list
                            ' that carries the name.
                            nWLIST = nWLIST + 1
                            ReDim Preserve WELIST(nWLIST - 1)

                            WELIST(nWLIST - 1).Listname = zArgEcl(0)
                            ' The well count is the argument count minus the name and the option.
                            ' With nArgEcl = 4 (LIST1, NEW, W1, W2), two wells are stored.
                            WELIST(nWLIST - 1).nWLISTwells = nArgEcl - 2

                            ' An upper bound of nArgEcl - 3 gives exactly nWLISTwells slots. When
                            ' only the name and NEW are given the bound is -1, which makes an
                            ' empty array, and the fill loop runs zero times.
                            ReDim WELIST(nWLIST - 1).sWell(nArgEcl - 3)
                            For iWell = 1 To WELIST(nWLIST - 1).nWLISTwells

                                ' Index iwell + 1 skips the name and the option, so the first well
                                ' (argument 2) lands in slot 0.
                                WELIST(nWLIST - 1).sWell(iwell - 1) = zArgEcl(iwell + 1)
                            Next

                        ElseIf (zArgEcl(1) = "ADD") Then

                            ' Every list whose name matches receives the wells. A name that
                            ' matches no list is ignored, with no warning.
                            For j = 1 To nWLIST
                                If (zArgEcl(0) = WELIST(j - 1).Listname) Then

                                    ' The old count marks where the new wells start, and ReDim
                                    ' Preserve keeps the names already stored. Example: a 2-well
                                    ' list given 'ADD W3 W4 W5' (nArgEcl 5) grows to 5, and the
                                    ' new names go to slots 2, 3 and 4.
                                    nWList_0 = WELIST(j - 1).nWLISTwells
                                    WELIST(j - 1).nWLISTwells = nWList_0 + nArgEcl - 2
                                    ReDim Preserve WELIST(j - 1).sWell(WELIST(j - 1).nWLISTwells - 1)

                                    ' Duplicates are not checked, so a well already in the list is
                                    ' stored a second time.
                                    For i = 1 To nArgEcl - 2

                                        WELIST(j - 1).sWell(nWList_0 + i - 1) = zArgEcl(i + 1)


                                    Next

                                End If

                            Next

                        ElseIf (zArgEcl(1) = "DEL") Then

                            ' As with ADD, every list with a matching name is processed, and an
                            ' unknown name is ignored.
                            For j = 1 To nWLIST

                                If (zArgEcl(0) = WELIST(j - 1).Listname) Then

                                    ' Only the slots that existed before this record are searched.
                                    nWList_0 = WELIST(j - 1).nWLISTwells

                                    For i = 1 To nArgEcl - 2
                                        For k = 1 To nWList_0

                                            ' A match blanks the slot rather than removing it.
                                            ' nWLISTwells and the array size stay the same, and
                                            ' the list keeps empty names where deleted wells were.
                                            ' A name that is absent, or repeated in the same
                                            ' record, has no further effect.
                                            If (zArgEcl(i + 1) = WELIST(j - 1).sWell(k - 1)) Then

                                                WELIST(j - 1).sWell(k - 1) = ""

                                            End If
                                        Next

                                    Next

                                End If

                            Next

                        Else

                            ' The unsupported option is shown to the user unless silent mode is
                            ' on, and it is always written to the debug log. The list arrays are
                            ' left unchanged.
                            zError = "WARNING: Option " + zArgEcl(1) + " is not supported in the keyword WLIST"

                            If (Not qSilent_G) Then
                                MsgBox(zError)
                            End If
                            zWord = "DEBUG"

                            Call DataImporterDebug(zWord, zError, qDebug)

                        End If

                    End If

                    ' This check runs for every completed record, whatever its option, and warns
                    ' once per '?' argument. NEW and ADD still store the '?' as a well name.
                    For iargLine = 1 To nArgEcl - 2
                        If (zArgEcl(iargLine + 1) = "?") Then
                            zError = "WARNING: '?' is not supported in the WLIST keyword"

                            If (Not qSilent_G) Then
                                MsgBox(zError)
                            End If
                            zWord = "DEBUG"

                            Call DataImporterDebug(zWord, zError, qDebug)
                        End If
                    Next

                    ' Clearing the buffer after a completed record makes the next record start
                    ' fresh. Whatever followed the '/' on that line is dropped with it.
                    zLine = ""

                End If
            End If

        Next

        ' Reached only when the loop finished without a runtime error.
        qOK = True

Exit_and_Debug:
        Exit Sub


' Any runtime error above jumps here. The message names the routine and is logged, and Resume
' leaves through Exit_and_Debug, so qOK stays False while WELIST changes already made are kept.
ErrorHandler:

        zWord = "DEBUG"
        zError = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWLIST"
        Call DataImporterDebug(zWord, zError, qDebug)
        Resume Exit_and_Debug


    End Sub
    ''' <summary>
    ''' zKey selects which builder receives the records; only the exact strings VFPPROD and VFPINJ
    ''' are acted on.
    ''' </summary>
    Public Sub TransLateEclipseKeyVFP(ByRef zKey As String, ByRef qComments As Boolean,
                      ByRef iPos As Integer, ByRef nTrans As Integer,
                      ByRef nTransKey As Integer, ByRef qOK As Boolean)


        ' Translates the Eclipse VFPPROD or VFPINJ keyword (named by zKey) into
        ' Imex lift table lines and records the table in the VFP index map.
        Dim ii As Integer
        Dim arg As Integer
        Dim nArg As Integer
        Dim ist As Integer
        Dim iend As Integer
        Dim mm As Integer
        Dim zError As String
        Dim qExcel As Boolean
        Dim ILOC As Integer
        Dim nCM As Integer
        Dim j2 As Integer
        Dim nset As Integer
        Dim iRead As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim nVal As Integer
        Dim RH As Double
        Dim iii As Integer
        Dim kk As Integer
        Dim k As Integer
        Dim z2 As String
        Dim m2 As Integer
        Dim m As Integer
        Dim n As Integer
        Dim zTarget As String
        Dim zType As String
        Dim WGROIL As String
        Dim WGRWAT As String
        Dim WGRGAS As String
        Dim zWGSTOCG As String
        Dim nIMexRecur As Integer
        Dim lqtr As Integer
        Dim qOpen As Boolean
        Dim ierror As Integer
        Dim ilen As Integer
        Dim iTable As Integer
        Dim nTable As Integer
        Dim zCycleType As String
        Dim VRVoidage As String
        Dim VRReinject As String
        Dim ReinjNum As String
        Dim qReinKeyWord As Boolean
        Dim qTargetSet As Boolean
        Dim GINJGTARG As Double
        Dim WINJGTARG As Double
        Dim GRECGTARG As Double
        Dim GINJGPHASE As String
        Dim WINJGPHASE As String
        Dim GRECGPHASE As String
        Dim VoidageReplacementGas As String
        Dim GroupName As String
        Dim nWGPRU As Integer
        Dim BackupCycleNum As String
        Dim GRECGNUM As String
        Dim nWGINJG As Integer
        Dim nGroups As Integer
        Dim qLastGroup As Boolean
        Dim iGroup As Integer
        Dim zTime As String
        Dim zWord As String
        Dim zArg As String
        Dim zName As String
        Dim zValue As String
        Dim qRefDefinedbyTDVD As Boolean

        Dim zPlatformName As String

        Dim zTableNum As String
        Dim zTableName As String
        Dim qBHP As Boolean
        Dim qTHPISVW As Boolean
        Dim VFPPROD As VFPPRODInfo
        Dim VFPINJ As VFPINJInfo

        Dim zIMEX() As String
        Dim nOutput As Integer

        Dim qWanted As Boolean
        Dim nArgEcl As Integer
        Dim zArgEcl(8) As String
        Const nECLMAX As Integer = 8
        Dim iDate As Integer
        Dim iLine As Integer
        Dim zWants As String
        Dim zUnits As String



        Dim iTABLENUM As Integer
        Dim nTABLENUM As Integer
        Dim zWantsKeyword As String
        Dim zWant As String
        Dim zUnitKeys As String
        Dim zOutput() As String
        Dim zOutputIMEX() As String
        Dim jOutput As Integer
        Dim iLabel1 As Integer
        Dim iline1 As Integer
        Dim iline2 As Integer
        Dim Nlines As Integer
        Dim LINE As Integer
        Dim zLine As String


        qOK = False

        On Error GoTo ErrorHandler


        Dim qDebug As Boolean

        zLine = ""

        ' A new builder of each kind is created on every call, so records of one table never mix
        ' with an earlier table; only the one matching zKey is fed.
        VFPPROD = New VFPPRODInfo
        VFPINJ = New VFPINJInfo


        'Return the line limits of the keyword
        Call getEclipseData.getEclipseKeywordLimits(iPos, iLabel1, iline1, iline2, Nlines, qDebug)
        Call FlagKeywordAsTransLated(iPos, iLabel1, nTrans, nTransKey, qDebug)


        ' qBHPDEPTH_G works as a one-shot flag. The first VFP keyword after it is set emits the
        ' warning and the *PTUBE-BHPDEPTH *ON line, then clears the flag so later tables do not
        ' repeat them.
        If (qBHPDEPTH_G) Then

            zError = "**WARNING: This keyword is to match ECL WHP because ECL uses the depth-corrected BHP for the lookup"
            ' The warning and the keyword go out as a single two-line token, with the warning
            ' first.
            zLine = zError + vbNewLine

            zLine = zLine + "*PTUBE-BHPDEPTH *ON"
            Call TransLateToken(0, 0, 0, zLine, "", 0, "", 7, i1, i2, qDebug)
            qBHPDEPTH_G = False

        End If

        ' One VFPTABLE entry is added and initialised per call, before any record is read, so this
        ' count grows even for a keyword with no data lines.
        nVFPTABLE_G = nVFPTABLE_G + 1
        ReDim Preserve VFPTABLE(nVFPTABLE_G - 1)
        VFPTABLE(nVFPTABLE_G - 1).Initialize()

        ' With no data lines, no record is parsed and no index map entry is made; only the
        ' VFPTABLE entry above remains.
        If (Nlines > 0) Then

            ' iTable numbers this table's completed records from 1, and record 1 also supplies the
            ' index map fields.
            iTable = 0
            For LINE = iline1 To iline2


                ' Each physical line is examined on its own here; zLine is replaced on every pass
                ' rather than appended to.
                zLine = zEclipse_AG(LINE - 1)

                If (checkIfCommentLine(zLine)) Then

                    Call TransLateCommentsToImex(qComments, LINE + 1, LINE, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)

                Else

                    If (InStr(1, zLine, "/") > 0) Then


                        Call getEclipseData.processEclipseArgumentLine(zLine, zArgEcl, nArgEcl, qDebug)


                        ' if there is no / then a record cannot be complete and this part of the
                        ' line will be handled with the next line of E100 data
                        If (nArgEcl > 0) Then
                            iTable = iTable + 1

                            If (iTable = 1) Then ' build table info for the vfp tables
                                ' nVFPTABLE is a counter separate from nVFPTABLE_G, and it
                                ' advances only once per table, on the first record.
                                nVFPTABLE = nVFPTABLE + 1
                                ' ReDim Preserve can only change the last dimension of a
                                ' two-dimensional array. That is why the table index is the second
                                ' subscript and the five fields (0 to 4) are the first.
                                ReDim Preserve VFPINDEXMAP(4, nVFPTABLE - 1)
                                ' Field 0 holds the keyword, field 1 the first item of the first
                                ' record, field 2 the running table index as text (for example '3'
                                ' for the third table), field 3 the second item and field 4
                                ' zCurrentDate.
                                VFPINDEXMAP(0, nVFPTABLE - 1) = zKey
                                VFPINDEXMAP(1, nVFPTABLE - 1) = zArgEcl(0)
                                VFPINDEXMAP(2, nVFPTABLE - 1) = nVFPTABLE.ToString
                                VFPINDEXMAP(3, nVFPTABLE - 1) = zArgEcl(1)
                                VFPINDEXMAP(4, nVFPTABLE - 1) = zCurrentDate

                            End If
                            If (zKey = "VFPPROD") Then
                                ' Records reach the builder in file order, each with its number
                                ' iTable, the raw line and the parsed arguments.
                                Call VFPPROD.SetEclRec(iTable, zLine, zArgEcl, nArgEcl, qDebug)
                            ElseIf (zKey = "VFPINJ") Then
                                Call VFPINJ.SetEclRec(iTable, zLine, zArgEcl, nArgEcl, qDebug)
                            End If

                            If (Not qDebug) Then

                                Return

                            End If

                        End If

                    End If
                End If

                ' This call sits outside both branches, so comment lines and lines without '/' are
                ' flagged as well.
                Call FlagLineAsTransLated(LINE, nTrans, qDebug)

            Next

            ' After every line has been handed over, the builder named by zKey produces the Imex
            ' lines for the whole table at once.
            If (zKey = "VFPPROD") Then

                zIMEX = VFPPROD.GetImexOutput(qDebug)

            ElseIf (zKey = "VFPINJ") Then

                zIMEX = VFPINJ.GetImexOutput(qDebug)

            End If

            If (Not qDebug) Then

                Return

            End If

        End If


        If (nVFPTABLE = 0) Then

            If (zKey = "VFPPROD") Then

                Call InsertLines(zIMEX, zIMEX.Length, 7, qDebug)


            ElseIf (zKey = "VFPPROD") Then

                Call InsertLines(zIMEX, zIMEX.Length, 7, qDebug)


            End If

        End If

        qOK = True

Exit_and_Debug:
        Exit Sub


' Errors that reach this routine, including those propagating from the builders, end here with qOK
' still False.
ErrorHandler:

        zWord = "DEBUG"
        zError = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyVFP"
        Call DataImporterDebug(zWord, zError, qDebug)
        Resume Exit_and_Debug

    End Sub
    ''' <summary>
    ''' Rates are passed through convertValue into the units held in zUnits_G before they are
    ''' written.
    ''' </summary>
    Public Sub TransLateEclipseKeyGCONINJE(ByRef qComments As Boolean,
                      ByRef iPos As Integer, ByRef nTrans As Integer,
                      ByRef nTransKey As Integer, ByRef qOK As Boolean)


        ' Translates the Eclipse GCONINJE keyword (the basic ECL keyword name and its arguments)
        ' to the Imex GCONI and GUIDEI keyword lines.
        Dim value1 As Double
        Dim zI As Integer
        Dim value2 As String



        Dim i As Integer
        Dim jj As Integer
        Dim nArg As Integer
        Dim ist As Integer
        Dim iend As Integer
        Dim k As Integer
        Dim zError As String
        Dim qExcel As Boolean
        Dim ILOC As Integer
        Dim nCM As Integer
        Dim j2 As Integer
        Dim nset As Integer
        Dim iRead As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim nVal As Integer
        Dim RH As Double
        Dim iii As Integer
        Dim kk As Integer
        Dim n As Integer
        Dim z2 As String
        Dim m2 As Integer
        Dim m As Integer

        Dim under As Integer

        Dim j As Integer
        Dim zClass As String
        Dim zFlagType As String
        Dim zSurfaceFlowType As String
        Dim BHP As Double
        Dim zStatus As String
        Dim zDatum As Double

        Dim zTarget As String
        Dim ntemp As Integer
        Dim iGroup As Integer
        Dim nGroups As Integer
        Dim qLastGroup As Boolean
        Dim zTime As String
        Dim zWord As String


        Dim zTok As String
        Dim zName As String
        Dim zValue As String
        Dim zWell As String
        Dim zLabel As String
        Dim zTarget_dbl As Double
        Dim zTargetFile As String
        Dim zTarget1 As String
        Dim zGroup As String

        Dim zWGTHROIL As String
        Dim Wgtrat As String
        Dim zGTHROIL As String
        Dim zWBHP As String
        Dim zGroupIn As String
        Dim zWGTRAT As String
        Dim zWGTHRWAT As String
        Dim value_dbl As Double

        Dim pw As Double
        Dim nProd0 As Integer
        Dim iws As Integer
        Dim zSurfaceType1 As String
        Dim zSurfaceFlowType1 As String
        Dim iOpt As Integer
        Dim zValue1 As String
        Dim zValue2 As String
        Dim zValueNull As String
        Dim zToken0 As String
        Dim zKey As String
        Dim ilength As Integer
        Dim nName As String
        Dim LINE As Integer
        Dim zWellType As String
        Dim zWants As String
        Dim zWant As String
        Dim zUnits As String
        Dim zGrArg As String
        Dim i0 As Integer
        Dim n2 As Integer
        Dim nwant As Integer
        Dim i3 As Integer
        Dim iEcl As Integer
        Dim iMa As Integer
        Dim qFx As Boolean
        Dim zError2 As String
        Dim zWellname As String
        Dim iDate As Integer
        Dim iLine As Integer
        Dim zWell1 As String
        Dim iLine2 As Integer
        Dim zWellList As String


        Dim ncnt As Integer
        Dim azIMEX As Integer
        Dim zWGSTOCG As String
        Const nVMAX As Integer = 10
        Dim zArgEcl(nVMAX - 1) As String
        Dim zIMEX(99) As String
        Dim nOutput As Integer
        Dim iKeyword As Integer
        Dim zIMEXWell As String
        Dim n1 As Integer
        Dim n3 As Integer
        Dim zIMEXData As String
        Dim zWellType_2 As String
        Dim zControlMode As String
        Dim znumber As String
        Dim zGroupNum As String
        Dim zBHPARG As String
        Dim zDEF1 As String
        Dim zValue_1 As String
        Dim zValue_2 As String
        Dim zDEF2 As String
        Dim string1 As String
        Dim start As Integer
        Dim zType As String
        Dim zGiven As String
        Dim nArgEcl As Integer
        Dim zArgEcl_0(nVMAX - 1) As String
        Dim zEclDef(nVMAX - 1) As String
        Dim isize As Integer
        Dim iWell As Integer
        Dim qDefault As Boolean
        Dim iwant As Integer
        Dim qFirst As Boolean
        Dim zWantsKeyword As String
        Dim zGrWant As String
        Dim zGrUnits As String
        Dim nwantGr As Integer
        Dim nGrOut As Integer
        Dim zGroupWant As String
        Dim zCheckLine As String
        Dim iRec As Integer
        Dim iRec1 As Integer
        Dim zMult As String
        Dim zMultPhase As String
        Dim VREP_or_REIN As String
        Dim zVMULT As String
        Dim VREP_gor_WAT As String
        Dim zVMULTPhase As String
        Dim iphase As Integer
        Dim zVREPPhase As String
        Dim zVMULT_Gr As String
        Dim VREP_gor_wat_Gr As String
        Dim zVMULTType As String
        Dim zVMULTPhase_Gr As String
        Dim zMultPhase_Gr As String
        Dim zGuideRates As String
        Dim zGuideRatePhase As String
        Dim gout_all As String
        Dim ngrpall As Integer
        Dim zGrpall As String
        Dim iMult As String
        Dim zWGSTOP As String
        Dim zgdate As String
        Dim zGIDate As String
        Dim NoDate As Boolean
        Dim iNoDate As Integer
        Dim VREP_or_rein_gr As String
        Dim VREP_gor_gas As String
        Dim qGroupError As Boolean
        Dim iLabel1 As Integer
        Dim iline1 As Integer
        Dim Nlines As Integer
        Dim zLine As String
        Dim zGroupName As String
        Dim ZrootName As String
        Dim NroRoot As Integer
        Dim qWildcard As Boolean
        Dim zWantswithdev As String
        Dim ztargwith As String
        Dim zMult_Gr As String
        Dim zUnits1 As String
        Dim zMultGr1 As String


        qOK = False

        On Error GoTo ErrorHandler

        Dim qDebug As Boolean

        zLine = ""

        ' nOutput counts the lines buffered in zIMEX during this call; isize = 100 is the capacity
        ' handed to recordItem, matching zIMEX(99).
        nOutput = 0

        isize = 100

        ' These are the per-position defaults given to upDateArguments: group name and phase '*',
        ' control mode NONE, four rate and fraction items of 1.0E+20, YES, guide rate '*' and a
        ' blank last item. The 1.0E+20 text is numeric, so CDbl below can read a defaulted rate.
        zEclDef(0) = "*"

        zEclDef(1) = "*"

        zEclDef(2) = "NONE"

        zEclDef(3) = "1.0E+20"

        zEclDef(4) = "1.0E+20"

        zEclDef(5) = "1.0E+20"

        zEclDef(6) = "1.0E+20"

        zEclDef(7) = "YES"

        zEclDef(8) = "*"

        zEclDef(9) = " "


        'getEclipseKeywordLimits returns the line limits associated with the keyword's start on iPos of a called lineset
        'and returns the number of lines "nLines" associated with the given keyword

        Call getEclipseData.getEclipseKeywordLimits(iPos, iLabel1, iline1, iLine2, Nlines, qDebug)
        'Flag all lines within this keyword as trans-lated
        Call FlagKeywordAsTransLated(iPos, iLabel1, nTrans, nTransKey, qDebug)

        ' A keyword with no data lines produces no output, and qOK is still set True.
        If (nlines > 0) Then

            For LINE = iline1 To iLine2


                zLine = zEclipse_AG(LINE - 1)


                If (checkIfCommentLine(zLine)) Then
                    Call TransLateCommentsToImex(qComments, LINE + 1, LINE, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)
                Else

                    ' Each line is treated as one whole record; this routine has no '/' check and
                    ' no buffer across lines.
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgEcl, nArgEcl, qDebug)

                    If (nargecl > 0) Then
                        ' iend = 10 asks for all ten items, matching the sizes of zEclDef and
                        ' zArgEcl_0.
                        iend = 10

                        Call upDateArguments(zArgEcl, nargecl, zEclDef, iend, zArgEcl_0, qDebug)

                        ' Item 0 is a group name or a name pattern; getNameRoot splits it into a
                        ' root and a wildcard flag.
                        zGroupName = zArgEcl_0(0)

                        ' possible wildcard
                        Call getNameRoot(zGroupName, ZrootName, NroRoot, qWildcard)

                        ' Every known group is tried. Each group for which getGroupNames returns a
                        ' name equal to the root is handled; without a wildcard, the Exit For
                        ' below ends the loop at the first such group.
                        For iGroup = 1 To nGroupNames_G

                            Call getGroupNames(iGroup, qWildcard, NroRoot, zGroupName, zGroup, qDebug)

                            If (zGroup = zrootname) Then

                                ' Item 2 is the control mode. Two prefixes are taken from it so
                                ' that short and long spellings classify the same way, and an
                                ' empty item gives empty prefixes.
                                If String.IsNullOrEmpty(zArgEcl_0(2)) Then
                                    ilength = 0
                                Else
                                    ilength = zArgEcl_0(2).Length
                                End If

                                ' Four or more characters give the first 2 and the first 4
                                ' characters; three characters give the first 2 and all 3; two or
                                ' fewer give the whole text for both.
                                If (ilength > 3) Then


                                    zWantswithdev = zArgEcl_0(2).Substring(0, 2).Trim()
                                    ztargwith = zArgEcl_0(2).Substring(0, 4).Trim()

                                ElseIf (ilength > 2) Then
                                    zWantswithdev = zArgEcl_0(2).Substring(0, 2).Trim()
                                    ztargwith = zArgEcl_0(2).Substring(0, ilength).Trim()
                                Else
                                    zWantswithdev = zArgEcl_0(2).Substring(0, ilength).Trim()
                                    ztargwith = zArgEcl_0(2).Substring(0, ilength).Trim()
                                End If

                                zVMULTType = zArgEcl_0(3)
                                VREP_gor_wat_Gr = zArgEcl_0(4)
                                VREP_or_rein_gr = zArgEcl_0(5)
                                VREP_gor_gas = zArgEcl_0(6)

                                ' The tests run in order and the first hit wins. RATE gives RA and
                                ' RATE, so *GTARGET with Surf; RESV gives *GTARGET with Resv; REIN
                                ' gives *RECYCLE; VREP fails the three four-letter tests, then VR
                                ' matches V, giving *VREP; NONE is caught by the first test; FLD
                                ' matches F and sets no group control.
                                If InStr(1, zWantswithdev, "N") > 0 Then

                                    zMult_Gr = ""
                                    zMultphase_gr = ""

                                ElseIf InStr(1, ztargwith, "RAT") > 0 Then

                                    zmult_gr = "*GTARGET "
                                    zMultPhase_Gr = "Surf"

                                ElseIf (InStr(1, ztargwith, "RES") > 0) Then


                                    zmult_gr = "*GTARGET "
                                    zMultphase_Gr = "Resv"

                                ElseIf (InStr(1, ztargwith, "REI") > 0) Then

                                    zmult_gr = "*RECYCLE "
                                    zMultphase_Gr = ""

                                ElseIf (InStr(1, zWantswithdev, "V") > 0) Then

                                    zmult_gr = "*VREP "
                                    zMultphase_Gr = ""

                                ElseIf (InStr(1, zWantswithdev, "F") > 0) Then

                                    zmult_gr = ""
                                    zMultphase_Gr = ""

                                Else
                                    zmult_gr = ""
                                    zMultPhase_Gr = ""
                                End If


                                'Get the phase once
                                ' N- none
                                'W- water
                                'O- oil
                                ' G- gas

                                If String.IsNullOrEmpty(zArgEcl_0(1)) Then
                                    ilength = 0
                                Else
                                    ilength = zArgEcl_0(1).Length
                                End If
                                ' Item 1 is the phase, and only its first two characters are
                                ' inspected. WATER, WAT and W select *WATER, GAS selects *GAS, and
                                ' OIL or a defaulted '*' select nothing, because O is tested
                                ' first.
                                If (ilength > 1) Then
                                    zWantswithdev = zArgEcl_0(1).Substring(0, 2).Trim()
                                Else
                                    zWantswithdev = zArgEcl_0(1).Substring(0, ilength).Trim()
                                End If

                                'Get the phase type for oil, water, or gas
                                If (InStr(1, zWantswithdev, "O") > 0) Then

                                    zMultphase = ""

                                ElseIf (InStr(1, zWantswithdev, "W") > 0) Then
                                    zMultphase = "*WATER "

                                ElseIf (InStr(1, zWantswithdev, "G") > 0) Then

                                    zMultphase = "*GAS "
                                Else
                                    zMultphase = ""
                                End If

                                ' A GCONI block is written only when both a control keyword and an
                                ' injected phase were found. Oil injection and the NONE and FLD
                                ' modes therefore produce no GCONI lines for the group.
                                If (Not String.IsNullOrEmpty(zmult_gr) And Not String.IsNullOrEmpty(zMultphase)) Then

                                    zline = "*GCONI " + setWellName(zGroupName)

                                    Call recordItem(zline, zIMEX, nOutput, isize, qDebug)


                                    If (zmult_gr = "*GTARGET ") Then

                                        ' Surface targets take item 3 and convert it. Reservoir
                                        ' targets take item 4 unconverted and use the bottom-hole
                                        ' phase codes *BHW or *BHG.
                                        If (zMultPhase_Gr = "Surf") Then

                                            zTarget1 = zVMULTType

                                            ' This branch is reached only with *WATER or *GAS, so
                                            ' the Else case is gas. Water rates use the STO unit
                                            ' key with *STW, and gas rates the GRAT key with *STG.
                                            ' A non-numeric item makes CDbl raise an error, which
                                            ' ends the routine through the handler before anything
                                            ' buffered is written.
                                            If (zMultphase = "*WATER ") Then

                                                value_dbl = CDbl(zTarget1)

                                                zUnits1 = "STO"
                                                znumber = ""
                                                value_dbl = convertValue(zUnits1, znumber, zUnits_G, value_dbl)
                                                zTarget1 = value_dbl.ToString

                                                zMultGr1 = "*STW "

                                            Else

                                                value_dbl = CDbl(zTarget1)
                                                zUnits1 = "GRAT"
                                                znumber = ""
                                                value_dbl = convertValue(zUnits1, znumber, zUnits_G, value_dbl)
                                                zTarget1 = value_dbl.ToString

                                                zMultGr1 = "*STG "

                                            End If

                                        Else

                                            zTarget1 = VREP_gor_wat_Gr

                                            If (zMultphase = "*WATER ") Then
                                                zMultGr1 = "*BHW "


                                            Else
                                                zMultGr1 = "*BHG "


                                            End If
                                        End If

                                        ' Example: a water group with control mode RATE and a
                                        ' surface rate of 5000 gives '*GTARGET *STW ' followed by
                                        ' 5000 after conversion.
                                        zLine = zmult_gr + zMultGr1 + zTarget1
                                    ElseIf (zmult_gr = "*VREP ") Then


                                        ' Voidage replacement writes item 6 and recycling writes
                                        ' item 5, each after the phase keyword. A defaulted item
                                        ' is written as the text 1.0E+20.
                                        zLine = zmult_gr + zMultphase + VREP_gor_gas

                                    ElseIf (zmult_gr = "*RECYCLE ") Then

                                        zLine = zmult_gr + zMultphase + VREP_or_rein_gr


                                    End If


                                    ' The control line is only buffered here; nothing reaches the
                                    ' Imex output until the loop ends.
                                    Call recordItem(zLine, zIMEX, nOutput, isize, qDebug)

                                End If

                                ' Handle the group guide rate (GUIDEI)
                                zTarget1 = zArgEcl_0(8)


                                ' Item 8 is the guide rate. The default '*' and any value that Val
                                ' reads as zero or less skip GUIDEI. This test does not depend on
                                ' the GCONI decision, so a group can get a guide rate without a
                                ' GCONI block, and the reverse.
                                If (zTarget1 <> "*") Then

                                    If (Val(zTarget1) > 0.0) Then

                                        ' Water and gas guide rates are converted with the same
                                        ' unit keys and phase codes as the surface targets above.
                                        If (zMultPhase = "*WATER ") Then

                                            value_dbl = CDbl(zTarget1)

                                            zUnits1 = "STO"
                                            znumber = ""
                                            value_dbl = convertValue(zUnits1, znumber, zUnits_G, value_dbl)
                                            zTarget1 = value_dbl.ToString

                                            zMultGr1 = "*STW "

                                        ElseIf (zMultPhase = "*GAS ") Then

                                            value_dbl = CDbl(zTarget1)
                                            zUnits1 = "GRAT"
                                            znumber = ""
                                            value_dbl = convertValue(zUnits1, znumber, zUnits_G, value_dbl)
                                            zTarget1 = value_dbl.ToString

                                            zMultGr1 = "*STG "


                                        End If

                                        ' The line carries the phase code, the group name and the
                                        ' value, for example '*GUIDEI *STG ' then the name and the
                                        ' converted rate.
                                        zLine = "*GUIDEI " + zMultGr1 + setWellName(zGroupName) + " " + zTarget1

                                        Call recordItem(zLine, zIMEX, nOutput, isize, qDebug)

                                    End If


                                End If

                                If (Not qWildcard) Then Exit For

                            End If

                        Next


                    End If

                    ' Only non-comment lines are flagged here; comment lines go through
                    ' TransLateCommentsToImex instead.
                    Call FlagLineAsTransLated(LINE, nTrans, qDebug)

                End If

            Next


        End If

        ' Output is written only when at least one line was buffered. checkGroups runs first, and
        ' then all buffered lines go out together, so a keyword whose records yield no control
        ' lines leaves the Imex output untouched.
        If (nOutput > 0) Then


            Call checkGroups(qDebug)
            ' zIMEX holds the GCONI and GUIDEI keyword lines
            Call TransLateLines(zIMEX, 1, nOutput, 7, qDebug)
        End If

        qOK = True

Exit_and_Debug:
        Exit Sub


' An error anywhere in the loop skips the write step, so the lines buffered so far are discarded
' and qOK stays False.
ErrorHandler:

        zWord = "DEBUG"
        zError = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGCONINJE"
        Call DataImporterDebug(zWord, zError, qDebug)
        Resume Exit_and_Debug

    End Sub
    ''' <summary>
    ''' Only the first two record items are read: the group name and the maximum lift gas rate.
    ''' </summary>
    Public Sub TransLateEclipseKeyGLIFTOPT(ByRef qComments As Boolean,
                      ByRef iPos As Integer, ByRef nTrans As Integer,
                      ByRef nTransKey As Integer, ByRef qOK As Boolean)


        ' Translates the Eclipse GLIFTOPT keyword (the basic ECL keyword name and its arguments)
        ' to the Imex GLIFT keyword for the wells of the named groups.
        Dim value1 As Double
        Dim zI As Integer
        Dim value2 As String

        Dim i As Integer
        Dim jj As Integer
        Dim nArg As Integer
        Dim ist As Integer
        Dim iend As Integer
        Dim k As Integer
        Dim zError As String
        Dim qExcel As Boolean
        Dim ILOC As Integer
        Dim nCM As Integer
        Dim j2 As Integer
        Dim nset As Integer
        Dim iRead As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim nVal As Integer
        Dim RH As Double
        Dim iii As Integer
        Dim kk As Integer
        Dim n As Integer
        Dim z2 As String
        Dim m2 As Integer
        Dim m As Integer

        Dim under As Integer

        Dim j As Integer
        Dim zClass As String
        Dim zFlagType As String
        Dim zSurfaceFlowType As String
        Dim BHP As Double
        Dim zStatus As String
        Dim zDatum As Double

        Dim zTarget As String
        Dim ntemp As Integer
        Dim iGroup As Integer
        Dim nGroups As Integer
        Dim qLastGroup As Boolean
        Dim zTime As String
        Dim zWord As String
        Dim zGiven As String
        Dim zDEF2 As String
        Dim znumber As String
        Dim zWants As String
        Dim zUnits As String

        Dim zTok As String
        Dim zName As String
        Dim zValue As String
        Dim zWell As String
        Dim zLabel As String
        Dim zTarget_dbl As Double
        Dim zTargetFile As String
        Dim zTarget1 As String


        Dim zWGTHROIL As String
        Dim Wgtrat As String
        Dim zGTHROIL As String
        Dim zWBHP As String
        Dim zGroupIn As String
        Dim zWGTRAT As String
        Dim zWGTHRWAT As String
        Dim value_dbl As Double

        Dim pw As Double
        Dim nProd0 As Integer
        Dim iws As Integer
        Dim zSurfaceType1 As String
        Dim zSurfaceFlowType1 As String
        Dim iOpt As Integer
        Dim zValue1 As String
        Dim zValue2 As String
        Dim zValueNull As String
        Dim zToken0 As String
        Dim zKey As String
        Dim ilength As Integer
        Dim nName As String
        Dim LINE As Integer
        Dim zWellType As String
        Dim i0 As Integer
        Dim n2 As Integer
        Dim qFx As Boolean
        Dim zMult As String
        Dim zWellLine As String
        Dim zWellLine1 As String
        Dim zWellList As String
        Dim zIMEXData As String
        Dim zGroup As String
        Dim nWells As Integer
        Dim nlen As Integer
        Dim iWell_1 As Integer
        Dim rloc As String
        Dim zWellname As String
        Dim zGroupName As String
        Dim iWell As Integer
        Dim iDate As Integer
        Dim iLine As Integer
        Dim zGuide As String
        Dim zwantsKeyword As String
        Dim zGrWant As String
        Dim zGrUnits As String
        Dim nWell1 As Integer
        Dim zWells() As String
        Dim iLine2 As Integer
        Dim Nwells1 As Integer
        Dim qPresent As Boolean
        Dim NroRoot As Integer
        Dim ZrootName As String
        Dim qWildcard As Boolean


        Dim iWell1 As Integer
        Dim iWell2 As Integer

        Dim Zguides() As String

        Dim Nguides As Integer
        Dim zToken1 As String
        Dim ipos1 As Integer


        Dim nArgEcl As Integer
        Dim zArgEcl0(1) As String
        Dim zArgEcl(1) As String
        Dim zEclDef(1) As String
        Dim nD As Integer
        Dim qGroupError As Boolean
        Dim zCheckLine As String
        Dim nCheck As Integer


        Dim zTarg As String
        Dim i3 As Integer
        Dim zWantswithdev As String
        Dim zWantswithdev1 As String
        Dim zTargWith As String
        Dim nOutput As Integer
        Dim ncnt As Integer
        Dim azIMEX As Integer
        Dim zWGSTOCG As String
        Dim ptype As String
        Dim ztemp As String
        Dim iPhase As Integer
        Dim zFilename As String
        Dim NameToWell As WLISTINFOR
        Dim zLine1 As String
        Dim VREP_gor_wat_Gr As String
        Dim zMult_Gr As String
        Dim zMultPhase_Gr As String
        Dim VREP_or_rein_gr As String
        Dim VREP_gor_gas As String
        Dim zWant_gr As String
        Dim zGrup_ID As String
        Dim zVMULTType As String
        Dim zVMULTPhase_gr As String
        Dim zMultPhase As String
        Dim VREP_or_REIN As String
        Dim VREP_gor_WAT As String
        Dim iD1 As Integer
        Dim iD2 As Integer
        Dim zRecDataFile As String
        Dim ngrpall As Integer
        Dim zGrpall As String
        Dim iMult As String
        Dim zWGSTOP As String
        Dim zzdate As String
        Dim ZZDATE1 As String
        Dim iNoDate As Integer
        Dim qNoDate As Boolean
        Dim Zgi_date As String
        Dim iundate As Integer
        Dim qUndate As Boolean
        Dim zTarg1 As String
        Dim qLine As Boolean
        Dim zMtarg As String
        Dim zVARG As String
        Dim ZMltARGP As String
        Dim iWell2_2 As Integer
        Dim iMission As Integer
        Dim iWellm As Integer
        Dim nE As Integer
        Dim zFactors() As String
        Dim iTemp As Integer
        Dim nGTemp As Integer
        Dim iToken As Integer
        Dim zMiss As String
        Dim iLable As Integer
        Dim zTarget2 As String
        Dim nLimit As Integer
        Dim qTempWorst As Boolean
        Dim qProdOut As Boolean
        Dim zVREPPhase As String
        Dim zVMULT_Gr As String
        Dim VREP_gor_wat_GI As String
        Dim zVMULTTYPE_gi As String
        Dim zipha As String
        Dim zVMULTPhase_Gi As String
        Dim VREP_or_rein_GI As String
        Dim zMultphase_Gi As String
        Dim zMult_Gi As String
        Dim zWGSTOP_Gi As String
        Dim zGIDate As String
        Dim qgDATE As Boolean
        Dim iwell_ngr As Integer
        Dim itempoil As Integer
        Dim iLabel1 As Integer
        Dim iline1 As Integer
        Dim Nlines As Integer
        Dim zLine As String
        Dim zUnits1 As String


        qOK = False

        On Error GoTo ErrorHandler


        Dim qDebug As Boolean
        zLine = ""


        ' Both items default to '*', so a record that gives only the group name leaves the rate
        ' non-numeric.
        zEclDef(0) = "*"
        zEclDef(1) = "*"

        nOutput = 0


        getEclipseData.getEclipseKeywordLimits(iPos, iLabel1, iline1, iline2, Nlines, qDebug)
        'Flag all lines within this keyword as trans-lated
        Call FlagKeywordAsTransLated(iPos, iLabel1, nTrans, nTransKey, qDebug)

        zGuide = ""

        ' qOK is set only inside this block, so a keyword with no data lines returns with qOK
        ' False.
        If (nlines > 0) Then

            For LINE = iline1 To iline2


                zLine = zEclipse_AG(LINE - 1)


                If (checkIfCommentLine(zLine)) Then
                    Call TransLateCommentsToImex(qComments, LINE + 1, LINE, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)
                Else

                    ' As in GCONINJE, each line is parsed as one whole record, but the lines here
                    ' are not flagged one by one.
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgEcl, nArgEcl, qDebug)

                    If (nargecl > 0) Then
                        ' iend = 2 matches the two-element zEclDef and zArgEcl0 arrays.
                        iend = 2

                        Call upDateArguments(zArgEcl, nargecl, zEclDef, iend, zArgEcl0, qDebug)

                        zGroupName = zArgEcl0(0)

                        ' possible wildcard
                        Call getNameRoot(zGroupname, ZrootName, NroRoot, qWildcard)

                        ' Group matching works as in GCONINJE: with a wildcard every group equal
                        ' to the root is handled, and without one the loop ends at the first
                        ' match.
                        For iGroup = 1 To nGroupNames_G

                            Call getGroupNames(iGroup, qWildcard, NroRoot, zGroupname, zGroup, qDebug)

                            If (zGroup = zrootname) Then

                                zGuide = ""
                                ' The list is appended to, so each group starts it empty.
                                nWells1 = 0
                                Call getWellNamesInGroup(zrootname, zWells, nWells1, qPresent, qDebug)

                                ' A member name is kept only when QueryWellNumber returns a
                                ' positive number for it, so names with no matching well are
                                ' dropped. Each kept name is followed by a space.
                                For iWell1 = 1 To nWells1
                                    Call QueryWellNumber(zWells(iWell1 - 1), iWell2)
                                    If (iWell2 > 0) Then
                                        zGuide = zGuide + setWellName(zWells(iWell1 - 1)) + " "
                                    End If


                                Next

                                ' A defaulted lift gas rate sets no limit, so nothing is written.
                                If (zGuide <> "" And IsNumeric(zArgEcl0(1))) Then

                                    ' Example: group G1 holding wells P1 and P2, with a rate of
                                    ' 50000, writes '*GLIFT *RATE ' with both formatted well
                                    ' names, then the converted 50000 as a separate token.
                                    zLine = "*GLIFT *RATE " + zGuide

                                    ' Tokens go straight into the Imex run arrays instead of a
                                    ' buffer. GLIFT lines for earlier groups therefore stay
                                    ' written if a later record raises an error.
                                    Call TransLateTokenToImex(0, 0, 0, zLine, "", nOutput, "", zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iD1, iD2, qDebug)


                                    ' Convert the ECL lift gas rate to the output units
                                    value_dbl = CDbl(zArgEcl0(1))
                                    zUnits1 = "GRAT"
                                    znumber = ""
                                    ' GRAT is the same unit key used for gas rates in GCONINJE.
                                    value_dbl = convertValue(zUnits1, znumber, zUnits_G, value_dbl)
                                    zTarget1 = value_dbl.ToString
                                    zLine = zTarget1
                                    Call TransLateTokenToImex(0, 0, 0, zLine, "", nOutput, "", zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iD1, iD2, qDebug)


                                End If


                                If (Not qWildcard) Then Exit For


                            End If

                        Next


                    End If

                End If

            Next

            qOK = True

        End If
Exit_and_Debug:
        Exit Sub


' Errors end here through the same logging path as the other routines, leaving qOK False.
ErrorHandler:

        zWord = "DEBUG"
        zError = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGLIFTOPT"
        Call DataImporterDebug(zWord, zError, qDebug)
        Resume Exit_and_Debug


    End Sub

 End Module
