''' <summary>
''' Records grid-section keywords read from an Eclipse deck into module-level state and, for local
''' grid refinements, writes the matching IMEX sub-block text straight away. recordEclipseKeysGRID
''' is the dispatcher. It routes each keyword to a BOX translator, to corner-point bookkeeping, to
''' modify-style or fault-multiplier handling, or to the generic array recorder, and it sets the
''' transmissibility-mode flags itself. The modify table vModify_AG is the state they share: LGR
''' EQUALS lines append rows to it, MULTFLT writes multipliers into it, and
''' RecordEclipseLGRproperties replays its rows to build refined-grid property arrays.
''' InitEclipseGRIDKeywords resets this state to defaults, and each routine reports through qOK,
''' which stays False if a runtime error is caught and logged.
''' </summary>
Module gridRecording

    ''' <summary>
    ''' Translates one MULTFLT keyword block. Each data line names a fault and an optional
    ''' multiplier. Every segment in zFault_AG with that name switches on the MULTFLT flag and
    ''' pushes the multiplier into the matching modify rows. Lines are read from the keyword's first
    ''' data line up to a lone "/".
    ''' </summary>
    Public Sub recordEclipseKeyMULTFLT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim j, jstart, jend, nKeyEnd As Integer
        Dim nLoop, nlines As Integer
        Dim nFaultLoop As Integer
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim jStart0 As Integer
        Dim jEnd0 As Integer
        Dim kStart0 As Integer
        Dim kEnd0 As Integer
        Dim qGet As Boolean
        Dim scalefactor As Double
        Dim zline As String
        Dim zFaultName As String
        Dim zFaultMult As String
        Dim zImexKeyword As String
        Dim zArr(0) As String
        Dim nLineArgs As Integer
        Dim qError As Boolean

        ' qOK is cleared first so that a jump to Err_Renamed, which resumes at ExitPoint, leaves
        ' it False; only a full pass reaches qOK = True.
        qOK = False

        On Error GoTo Err_Renamed
        zline = ""
        zFaultMult = ""
        zFaultName = ""
        zImexKeyword = ""

        ' Finds the keyword's data line range jstart..jend and its line count, then flags the
        ' keyword line itself as translated.
        Call getEclipseData.getEclipseKeywordLimits(iPos, nKeyEnd, jstart, jend, nLines, qError)
        Call ECLipse2Imex.FlagKeywordAsTransLated(iPos, nKeyEnd, nTrans, nTransKey, qError)


        ' A count of zero means the keyword carries no data lines, so nothing is recorded but qOK
        ' still becomes True.
        If nLines > 0 Then
            For j = jstart To jend

                ' zEclipse_AG is zero-based while j counts deck lines from 1, hence j - 1.
                zline = zEclipse_AG(j - 1)

                ' A lone slash ends the record list; lines after it are not flagged by this
                ' routine.
                If zline = "/" Then
                    Exit For
                End If

                'store any comments in full
                If ECLipse2Imex.checkIfCommentLine(zline) Then
                    ' Comment lines are copied to the IMEX grid output, then jump to NextLine so
                    ' they are still marked as translated.
                    Call ECLipse2Imex.TransLateCommentsToImex(qComments, j + 1, j, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qError)
                    GoTo NextLine
                End If



                ' Splits the line into arguments; for a line such as "F1 0.5" the first argument
                ' is the fault name and the second is the multiplier.
                Call getEclipseData.processEclipseArgumentLine(zline, zArr, nLineArgs, qError)


                ' Reset on each line so that a line giving only the fault name sets the multiplier
                ' to 1, and a line giving no name sets none.
                scalefactor = 1
                zFaultName = ""
                zFaultMult = ""

                If nLineArgs > 0 Then
                    zFaultMult = zArr(0)
                    If nLineArgs > 1 Then
                        ' Implicit String-to-Double conversion; a non-numeric second argument
                        ' raises an error, which ends the whole keyword through Err_Renamed.
                        scalefactor = zArr(1)
                    End If


                End If

                zImexKeyword = ""

                'are there any IMEX *MULTFLT keyword equivalents
                'MULTFLT encoded AS zFault_AG(0,n)=FLT-NAME,zFault_AG7(1,n)=I1,zFault_AG(2,n)=I2,zFault(3,n)=J1,zFault(4,n)=J2,zFault_AG(5,n)=K1,zFault_AG(6,n)=K2
                For nFaultLoop = 1 To NFSEGS_G

                    ' Every segment sharing the name is visited, so a fault made of several
                    ' segments is processed once per segment; an empty line, with an empty
                    ' zFaultMult, can only match a segment whose name is empty.
                    If zFaultMult = zFault_AG(0, nFaultLoop - 1) Then

                        'multfault assignment
                        If Not (qMULTFLT_G) Then qMULTFLT_G = True

                        iStart = Val(zFault_AG(1, nFaultLoop - 1))
                        iEnd = Val(zFault_AG(2, nFaultLoop - 1))
                        jStart0 = Val(zFault_AG(3, nFaultLoop - 1))
                        jEnd0 = Val(zFault_AG(4, nFaultLoop - 1))
                        kStart0 = Val(zFault_AG(5, nFaultLoop - 1))
                        kEnd0 = Val(zFault_AG(6, nFaultLoop - 1))

                        zFaultName = zFault_AG(7, nFaultLoop - 1)
                        zImexKeyword = "MULTFLT" + zFaultName

                        'add the keyword to the modify array if unique
                        For nLoop = 1 To nModify_G
                            ' Column 13 of a modify row holds the fault name it belongs to; every
                            ' matching row takes the current multiplier, so a later line for the
                            ' same fault overwrites an earlier one.
                            If zFaultMult = vModify_AG(13, nLoop - 1) Then
                                vModify_AG(1, nLoop - 1) = scalefactor
                            End If
                        Next
                        ' The keyword of the newest modify row is added to zKWords_AG only when it
                        ' is not already listed, which keeps that list free of duplicates.
                        If CheckZKwords(vModify_AG(0, nModify_G - 1)) = False Then
                            Call RedimzKword(vModify_AG(0, nModify_G - 1), zKWords_AG, nKWords_G, qError)
                            Call SetArrayKeywordFlags(vModify_AG(0, nModify_G - 1), j * -1, zGrid_G, qGet, qError)
                        End If


                    End If
                Next nFaultLoop



' Reached both after a processed line and after a comment line, so every line before the
' terminator is flagged as translated.
NextLine:
                Call ECLipse2Imex.FlagLineAsTransLated(j, nTrans, qError)

            Next j
        End If


        qOK = True
ExitPoint:
        Exit Sub

Err_Renamed:
        ' Logs the runtime error with the routine's name; Resume ExitPoint then leaves with qOK
        ' still False.
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in gridrecording - recordEclipseKeyMULTFLT", qError)
        Resume ExitPoint
    End Sub
    ''' <summary>
    ''' Handles ADDZCORN and EQLZCORN. The keyword line is flagged, and its data lines are walked up
    ''' to a lone "/", with comment lines copied to the IMEX grid output; zAssign becomes "ADD" for
    ''' ADDZCORN and "EQUALS" for any other key.
    ''' </summary>
    Public Sub recordEclipseKeysMODIFYZCORN(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim nLine, jstart, jend, nLines, j As Integer
        Dim qError As Boolean
        Dim zImexKeyWordType, zline As String
        Dim zAssign As String
        qOK = False

        On Error GoTo Err_Renamed
        zline = ""
        zImexKeyWordType = ""
        zAssign = ""

        Call getEclipseData.getEclipseKeywordLimits(iPos, nLine, jstart, jend, nLines, qError)
        Call ECLipse2Imex.FlagKeywordAsTransLated(iPos, nLine, nTrans, nTransKey, qError)

        If zKey = "ADDZCORN" Then
            zAssign = "ADD"
        Else
            zAssign = "EQUALS"
        End If
        For j = jstart To jend

            zline = zEclipse_AG(j - 1)

            If zline = "/" Then
                Exit For
            End If

            'store any comments in full
            If ECLipse2Imex.checkIfCommentLine(zline) Then
                Call ECLipse2Imex.TransLateCommentsToImex(qComments, j + 1, j, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qError)
            End If

        Next

        qOK = True
ExitPoint:
        Exit Sub

Err_Renamed:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeysMODIFYZCORN", qError)
        Resume ExitPoint
    End Sub
    ''' <summary>
    ''' Tracks which grid holds COORD and ZCORN data and at which deck position, keeping the rule
    ''' that ZCORN is attached only to a grid that already has COORD.
    ''' </summary>
    Public Sub recordEclipseKeysCORNER(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)

        Dim i, j As Integer
        Dim qError As Boolean

        qOK = False
        On Error GoTo Err_Renamed

        ' Default for j, kept only when zKey is neither COORD nor ZCORN.
        j = UBound(qCOORD_AG) + 1


        If zKey = "COORD" Then
            ' Finds the first grid (1-based) whose flag is still False; if every flag is set, the
            ' loop ends with j = nGrids_G + 1 and no reset follows.
            For j = 1 To nGrids_G
                If qCOORD_AG(j - 1) = False Then

                    Exit For

                End If

            Next
        ElseIf zKey = "ZCORN" Then
            For j = 1 To nGrids_G
                If qZCORN_AG(j - 1) = False Then

                    Exit For

                End If

            Next
        End If

        'if any later grid has been set then reset this
        If j < nGrids_G Then

            ' Example: nGrids_G = 3 with COORD flags True, False, True stops the search at j = 2.
            ' The arrays are sized to three entries and grid 3 has its flags cleared, so no grid
            ' after the first unset one stays marked.
            If nGrids_G > 0 Then
                ReDim Preserve qCOORD_AG(nGrids_G - 1)
                ReDim Preserve iCOORDKey_AG(nGrids_G - 1)
                ReDim Preserve qZCORN_AG(nGrids_G - 1)
                ReDim Preserve iZCORNKey_AG(nGrids_G - 1)
                ' Clears both the COORD and ZCORN flags, whichever key triggered the search; the
                ' stored key positions are left as they are.
                For i = j + 1 To nGrids_G
                    qCOORD_AG(i - 1) = False
                    qZCORN_AG(i - 1) = False
                Next i
            End If

        End If


        If zKey = "COORD" Then
            ' COORD always belongs to the GLOBAL grid; getGridIndex is used as a 1-based index,
            ' hence i - 1.
            i = getGridIndex("GLOBAL")
            qCOORD_AG(i - 1) = True

            iCOORDKey_AG(i - 1) = iPos
        ElseIf zKey = "ZCORN" Then
            ' ZCORN goes to the first grid whose COORD flag is set; if no grid has COORD, the
            ' ZCORN position is not recorded.
            For i = 1 To nGrids_G
                'only accept ZCORN if COORD assigned
                If qCOORD_AG(i - 1) = True Then
                    qZCORN_AG(i - 1) = True
                    iZCORNKey_AG(i - 1) = iPos
                    Exit For
                End If

            Next
        End If


        qOK = True
ExitPoint:
        Exit Sub

Err_Renamed:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in gridRecording - recordEclipseKeysCORNER", qError)
        Resume ExitPoint

    End Sub
    ''' <summary>
    ''' Entry point for a GRID-section keyword. It chooses a handler by exact, case-sensitive
    ''' comparison of zKey and passes qError in place of qOK to the sub-handlers, so their failures
    ''' do not change this routine's qOK.
    ''' </summary>
    Public Sub recordEclipseKeysGRID(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim qError As Boolean
        Dim qGet As Boolean

        qOK = False

        On Error GoTo Err_Renamed


        If zKey = "BOX" Then
            Call ECLipse2Imex.TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, qError)
        ElseIf zKey = "COORD" Or zKey = "ZCORN" Then
            Call recordEclipseKeysCORNER(zKey, iPos, qError)
        ElseIf zKey = "ADDZCORN" Or zKey = "EQLZCORN" Then
            Call recordEclipseKeysMODIFYZCORN(qComments, zKey, iPos, zGrid, nTrans, nTransKey, qError)
        ElseIf zKey = "DPGRID" Then

            QDPGRD_G = True

        ElseIf zKey = "NEWTRAN" Then

            ' NEWTRAN, OLDTRAN and OLDTRANR are mutually exclusive: each sets its own flag and
            ' clears the other two, so the last one seen in the deck wins.
            QNEWTR_G = True
            QOLDTR_G = False
            QOLDTB_G = False

        ElseIf zKey = "OLDTRAN" Then

            QNEWTR_G = False
            QOLDTR_G = True
            QOLDTB_G = False

        ElseIf zKey = "OLDTRANR" Then

            QNEWTR_G = False
            QOLDTR_G = False
            QOLDTB_G = True

        ElseIf zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "COPY" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Or zKey = "COPYBOX" Then

            ' Box-based and region-based modify keywords share recordEclipseModify, and the key
            ' itself tells them apart.
            Call recordEclipseModify(zKey, iPos, zGrid, 2, qError)

        ElseIf zKey = "EQUALREG" Or zKey = "MULTIREG" Or zKey = "ADDREG" Or zKey = "COPYREG" Then

            Call recordEclipseModify(zKey, iPos, zGrid, 2, qError)

        ElseIf zKey = "MULTFLT" Then

            Call recordEclipseKeyMULTFLT(qComments, iPos, zGrid, nTrans, nTransKey, qError)

        Else

            ' Any other keyword is treated as a plain property array: it is listed once in
            ' zKWords_AG, its flags are set from its position and grid, and its values are
            ' recorded.
            If CheckZKwords(zKey) = False Then
                Call RedimzKword(zKey, zKWords_AG, nKWords_G, qError)
            End If

            Call SetArrayKeywordFlags(zKey, iPos, zGrid, qGet, qError)

            Call recordEclipseByArray(zKey, iPos, zGrid, 2, qError)


        End If


        qOK = True
ExitPoint:
        Exit Sub

Err_Renamed:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in gridRecording - recordEclipseKeysGRID", qError)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Writes IMEX sub-block output for one keyword of a local refinement, which covers global
    ''' cells iL..iU, jL..jU, kL..kU split into Nx by Ny by Nz cells. A *SBLOCKGROUP header goes out
    ''' first. After it, BOX is translated, EQUALS lines become *CON or *ALL assignments, and any
    ''' other keyword is read as a full Nx*Ny*Nz array.
    ''' </summary>
    Public Sub recordEclipseLGRKeysGRID(ByRef qComments As Boolean, ByRef zKey As String, ByRef zName As String, ByRef iPos As Integer, _
                                        ByRef iLine_G As Integer, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, _
                                        ByRef kL As Integer, ByRef kU As Integer, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, _
                                          ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)


        Dim locsbmodel As Integer, rratio As Integer, jrratio As Integer, krratio As Integer
        Dim jloc(2), marr(2), axisloc(2), arrdim(2), narr As Integer
        Dim q, zgridLGR As String
        Dim zArr(), zkeyword As String
        Dim sarr3d(,,), fArr() As Single
        Dim rArr() As Single
        Dim zImexKeyword, zImexGrid, zImexSET As String
        Dim nLineSpan, nFirstLine, nLineArgs, nLine, nLines As Integer
        Dim qError As Boolean
        Dim loopline As Integer

        '********************
        qOK = False
        On Error GoTo Err_Renamed
        zArr = New String(0) {}
        sarr3d = New Single(0, 0, 0) {}
        fArr = New Single(0) {}
        rArr = New Single(0) {}
        jloc = New Integer(2) {}
        axisloc = New Integer(2) {}
        arrdim = New Integer(2) {}
        marr = New Integer(2) {}
        q = ""
        zImexKeyword = ""
        zImexSET = ""

        zImexGrid = ""

        ' Refinement ratio per axis, rounded by CInt: Nx = 9 over iL = 3, iU = 5 gives 9 / 3 = 3,
        ' and an uneven 10 / 3 also gives 3. An empty range makes the division infinite, and CInt
        ' then raises an error handled by Err_Renamed.
        rratio = CInt(Nx / (iU - iL + 1))
        jrratio = CInt(Ny / (jU - jL + 1))
        krratio = CInt(Nz / (kU - kL + 1))
        'define the global refeneces array
        zgridLGR = "'" & zName & "_" & zKey & "'"

        ' The group name joins zName and zKey in quotes, so "LGR1" and "PERMX" give 'LGR1_PERMX'.
        ' The header's second line lists the parent cell ranges followed by "1:ratio" for each
        ' axis.
        Dim sbg As String = "*SBLOCKGROUP " & zgridLGR & " " & Nx.ToString & " " & Ny.ToString & " " & Nz.ToString & Environment.NewLine & _
            "     " & iL.ToString & ":" & iU.ToString & " " & jL.ToString & ":" & jU.ToString & " " & kL.ToString & ":" & kU.ToString & " / " _
            & "1:" & rratio.ToString & " 1:" & jrratio.ToString & " 1:" & krratio.ToString & Environment.NewLine & "*END_SBLOCKGROUP"

        ' Sends the whole header text as one token to the IMEX output.
        Call ECLipse2Imex.TransLateToken(0, 0, 0, sbg, "", 0, "", 2, locsbmodel, narr, qError)


        If zKey = "BOX" Then
            Call ECLipse2Imex.TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, qError)
        ElseIf zKey = "EQUALS" Then
            'not sure if all grid properties can be assigned or only certain ones within LGR model
            Call getEclipseData.getEclipseKeywordLimits(iPos, nFirstLine, nLineSpan, nLine, nLines, qError)
            ' Walks every data line of the EQUALS keyword; lines starting with "/" produce no
            ' output but are still flagged as translated.
            For loopline = nLineSpan To nLine
                zkeyword = zEclipse_AG(loopline - 1).Trim
                If Not (zkeyword.Substring(0, 1) = "/") Then
                    If ECLipse2Imex.checkIfCommentLine(zkeyword) Then
                        Call ECLipse2Imex.TransLateCommentsToImex(qComments, loopline + 1, loopline, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qError)
                        GoTo NextLine
                    End If

                    Call getEclipseData.processEclipseArgumentLine(zkeyword, zArr, nLineArgs, qError)


                    ' Box bounds are taken only in pairs and only when both are numeric; otherwise
                    ' the iboxXL_G..iboxZU_G values from earlier lines carry over. For example,
                    ' "PORO 0.2 1 4" sets only the X range 1..4.
                    If nLineArgs >= 4 Then
                        If IsNumeric(zArr(2)) And IsNumeric(zArr(3)) Then
                            iboxXL_G = zArr(2)
                            iboxXU_G = zArr(3)
                        End If

                    End If
                    If nLineArgs >= 6 Then
                        If IsNumeric(zArr(4)) And IsNumeric(zArr(5)) Then
                            iboxYL_G = zArr(4)
                            iboxYU_G = zArr(5)
                        End If

                    End If
                    If nLineArgs >= 8 Then
                        If IsNumeric(zArr(6)) And IsNumeric(zArr(7)) Then
                            iboxZL_G = zArr(6)
                            iboxZU_G = zArr(7)
                        End If

                    End If
                    ' Each EQUALS line appends a modify row. Column 0 holds the keyword, 1 the
                    ' value and 2 the operation, while columns 3 to 8 hold the box bounds. Column
                    ' 9 has the deck line, 11 the keyword position, 12 the local grid name and 14
                    ' the constant 2. RecordEclipseLGRproperties later matches rows on columns 0
                    ' and 12.
                    nModify_G = nModify_G + 1
                    RedimzModify(nModify_G, qError)
                    vModify_AG(0, nModify_G - 1) = zArr(0)
                    vModify_AG(1, nModify_G - 1) = zArr(1)
                    vModify_AG(2, nModify_G - 1) = "EQUALS"
                    vModify_AG(9, nModify_G - 1) = loopline
                    vModify_AG(11, nModify_G - 1) = iPos
                    vModify_AG(12, nModify_G - 1) = zName
                    vModify_AG(14, nModify_G - 1) = 2
                    vModify_AG(3, nModify_G - 1) = iboxXL_G.ToString
                    vModify_AG(4, nModify_G - 1) = iboxXU_G.ToString
                    vModify_AG(5, nModify_G - 1) = iboxYL_G.ToString
                    vModify_AG(6, nModify_G - 1) = iboxYU_G.ToString
                    vModify_AG(7, nModify_G - 1) = iboxZL_G.ToString
                    vModify_AG(8, nModify_G - 1) = iboxZU_G.ToString

                    zImexKeyword = getImexKwordEquiv(zArr(0))


                    ' With fewer than three arguments there is no box, so "PORO 0.2" is written as
                    ' the IMEX keyword, *SBG, the group name and *CON 0.2. Otherwise the whole
                    ' refined array is rebuilt from the modify rows and written with *ALL.
                    If nLineArgs < 3 Then

                        sbg = zImexKeyword & " *SBG " & zgridLGR & "    *CON"
                        sbg &= " " & zArr(1)
                        Call ECLipse2Imex.TransLateToken(0, 0, 0, sbg, "", 0, "", 2, locsbmodel, narr, qError)

                    Else
                        'do whole array
                        Call RecordEclipseLGRproperties(zArr(0), zName, Nx, Ny, Nz, sarr3d, qOK)

                        sbg = zImexKeyword & " *SBG " & zgridLGR & "    *ALL"
                        Call ECLipse2Imex.TransLateToken(0, 0, 0, sbg, "", 0, "", 2, locsbmodel, narr, qError)

                        ' The 3-D array is flattened into fArr, and UBound + 1 values follow the
                        ' *ALL token.
                        Call put3DSingleArray(sarr3d, fArr, qError)

                        Call ECLipse2Imex.TransLateArray(fArr, UBound(fArr) + 1, 2, qError)
                    End If


                End If
NextLine:
                Call ECLipse2Imex.FlagLineAsTransLated(loopline, nTrans, qError)

            Next

        Else
            'assume standard array

            Call getEclipseData.getEclipseArray(iLine_G, Nx * Ny * Nz, fArr, nLines, qError)

            ' Only the keyword's starting line iLine_G is flagged here; the read asks for Nx*Ny*Nz
            ' values, one per refined cell.
            Call ECLipse2Imex.FlagLineAsTransLated(iLine_G, nTrans, qError)

            zImexKeyword = getImexKwordEquiv(zKey)

            sbg = zImexKeyword & " *SBG " & zgridLGR & "    *ALL"
            Call ECLipse2Imex.TransLateToken(0, 0, 0, sbg, "", 0, "", 2, locsbmodel, narr, qError)
            Call ECLipse2Imex.TransLateArray(fArr, UBound(fArr) + 1, 2, qError)

        End If


        qOK = True
ExitPoint:
        Exit Sub

Err_Renamed:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in gridRecording - recordEclipseLGRKeysGRID", qError)
        Resume ExitPoint

    End Sub


    ''' <summary>
    ''' Builds the full Nx by Ny by Nz array for one property on one local grid. Cells start at the
    ''' marker -99999, and modify rows for this keyword and grid are then replayed in table order. A
    ''' global-grid array is built the same way from the GLOBAL rows, and each cell still at the
    ''' marker takes the value of the global cell it lies in.
    ''' </summary>
    Public Sub RecordEclipseLGRproperties(ByRef zKey As String, ByRef zGrid As String, ByRef Nx As Integer, ByRef Ny As Integer,
        ByRef Nz As Integer, ByRef sarr3d(,,) As Single, ByRef qOK As Boolean)

        Dim jloc(2), marr(2), axisloc(2), arrdim(2), i, j, k, narr As Integer
        Dim gloc As String
        Dim iCalCellsCnt, ccnt, vmark1, vmark2 As Integer
        Dim sval As Single
        Dim sarr3dGl(,,) As Single
        Dim fArr1(0) As Single
        Dim cellarr(2) As Integer
        Dim nLineArgs As Integer
        Dim qError As Boolean


        '********************
        qOK = False
        On Error GoTo Err_Renamed
        sarr3dGl = New Single(0, 0, 0) {}

        jloc = New Integer(2) {}
        axisloc = New Integer(2) {}
        arrdim = New Integer(2) {}
        marr = New Integer(2) {}
        gloc = ""
        ' ReDim discards the caller's contents, so sarr3d comes back with exactly these
        ' dimensions.
        ReDim sarr3d(Nx - 1, Ny - 1, Nz - 1)

        For k = 1 To Nz
            For j = 1 To Ny
                For i = 1 To Nx
                    sarr3d(i - 1, j - 1, k - 1) = -99999
                Next i
            Next j
        Next k
        ' marr(2) is the modify-row counter here, while marr(0) and marr(1) later hold the J
        ' range; only the stored strings are uppercased, so zKey and zGrid match only when passed
        ' in upper case.
        For marr(2) = 1 To nModify_G
            'we are only interested in grid-wide effects whose keyword
            If Not String.IsNullOrEmpty(CStr(vModify_AG(0, marr(2) - 1))) And Not String.IsNullOrEmpty(CStr(vModify_AG(12, marr(2) - 1))) Then
                If vModify_AG(0, marr(2) - 1).ToUpper = zKey And vModify_AG(12, marr(2) - 1).ToUpper = zGrid Then

                    vmark1 = vModify_AG(3, marr(2) - 1)
                    vmark2 = vModify_AG(4, marr(2) - 1)
                    marr(0) = vModify_AG(5, marr(2) - 1)
                    marr(1) = vModify_AG(6, marr(2) - 1)
                    cellarr(2) = vModify_AG(7, marr(2) - 1)
                    cellarr(1) = vModify_AG(8, marr(2) - 1)

                    ' Overwrite SBModel Array

                    If Not String.IsNullOrEmpty(CStr(vModify_AG(2, marr(2) - 1))) Then

                        If vModify_AG(2, marr(2) - 1) = "GET" Then

                            ' Number of values to read for a GET row, taken from the deck starting
                            ' at the row's stored line in column 9. For example, I 1..2, J 1..3
                            ' and K 1..1 give 2 * 3 * 1 = 6.
                            iCalCellsCnt = (vmark2 - vmark1 + 1) * (marr(1) - marr(0) + 1) * (cellarr(1) - cellarr(2) + 1)


                            narr = vModify_AG(9, marr(2) - 1)
                            ReDim fArr1(iCalCellsCnt - 1)

                            Call getEclipseData.getEclipseArray(narr, iCalCellsCnt, fArr1, nLineArgs, qError)

                            ccnt = 0


                            For k = cellarr(2) To cellarr(1)
                                For j = marr(0) To marr(1)

                                    For i = vmark1 To vmark2

                                        ccnt = ccnt + 1
                                        If ccnt > iCalCellsCnt Then
                                            sarr3d(i - 1, j - 1, k - 1) = 0
                                        Else
                                            sarr3d(i - 1, j - 1, k - 1) = fArr1(ccnt - 1)
                                        End If
                                    Next i
                                Next j
                            Next k

                        ElseIf vModify_AG(2, marr(2) - 1) = "EQUALS" Or vModify_AG(2, marr(2) - 1) = "ADD" Or vModify_AG(2, marr(2) - 1) = "MULTIPLY" Then
                            ' EQUALS overwrites the cells, while ADD and MULTIPLY combine with the
                            ' current value, so rows replayed later build on earlier ones.
                            If vModify_AG(2, marr(2) - 1) = "EQUALS" Then
                                For k = cellarr(2) To cellarr(1)
                                    For j = marr(0) To marr(1)
                                        For i = vmark1 To vmark2
                                            sarr3d(i - 1, j - 1, k - 1) = vModify_AG(1, marr(2) - 1)
                                        Next i
                                    Next j
                                Next k
                            ElseIf vModify_AG(2, marr(2) - 1) = "ADD" Then
                                For k = cellarr(2) To cellarr(1)
                                    For j = marr(0) To marr(1)
                                        For i = vmark1 To vmark2
                                            sarr3d(i - 1, j - 1, k - 1) = sarr3d(i - 1, j - 1, k - 1) + vModify_AG(1, marr(2) - 1)
                                        Next i
                                    Next j
                                Next k
                            ElseIf vModify_AG(2, marr(2) - 1) = "MULTIPLY" Then
                                For k = cellarr(2) To cellarr(1)
                                    For j = marr(0) To marr(1)
                                        For i = vmark1 To vmark2
                                            sarr3d(i - 1, j - 1, k - 1) = sarr3d(i - 1, j - 1, k - 1) * vModify_AG(1, marr(2) - 1)
                                        Next i
                                    Next j
                                Next k
                            End If

                        End If
                    End If
                End If

            End If
        Next marr(2)
        ' The global array is sized from the GLOBAL grid dimensions and prefilled with the
        ' keyword's default, so global cells without a modify row keep that default.
        Call getGridDimensions("GLOBAL", gloc, jloc(0), jloc(1), jloc(2), qError)
        sval = DefaultArrayValue(zKey, 2)
        Call allocate3DSingleArray(jloc(0), jloc(1), jloc(2), True, sval, sarr3dGl, qError)
        For marr(2) = 1 To nModify_G
            'we are only interested in grid-wide effects whose keyword
            If Not String.IsNullOrEmpty(CStr(vModify_AG(0, marr(2) - 1))) And Not String.IsNullOrEmpty(CStr(vModify_AG(12, marr(2) - 1))) Then
                If vModify_AG(0, marr(2) - 1).ToUpper = zKey And vModify_AG(12, marr(2) - 1).ToUpper = "GLOBAL" Then

                    ' Overwrite SBModel Array
                    If Not String.IsNullOrEmpty(CStr(vModify_AG(2, marr(2) - 1))) Then
                        If vModify_AG(2, marr(2) - 1) = "GET" Then
                            'As this might use any modify arrame do in two stages
                            Call setUpArrayFromZMODIFYGET(marr(2), sarr3dGl, qError)

                        ElseIf vModify_AG(2, marr(2) - 1) = "EQUALS" Or vModify_AG(2, marr(2) - 1) = "ADD" Or vModify_AG(2, marr(2) - 1) = "MULTIPLY" Then
                            Call SetUpArrayFromZMODIFY(marr(2), sREGNUM_AG, sarr3dGl, qError)

                        End If
                    End If
                End If
            End If
        Next marr(2)

        For i = 1 To Nx
            For j = 1 To Ny
                For k = 1 To Nz


                    ' Exact comparison with the marker works because -99999 is held unchanged as a
                    ' Single. Such cells inherit from the global cell given by
                    ' TransLateEclipseLGRLocation, which is 1-based, hence the - 1.
                    If sarr3d(i - 1, j - 1, k - 1) = -99999 Then

                        jloc(0) = Val(i)
                        jloc(1) = Val(j)
                        jloc(2) = Val(k)

                        Call Eclipse2ImexSCHEDULE.TransLateEclipseLGRLocation(zGrid, jloc, axisloc, arrdim)
                        sarr3d(i - 1, j - 1, k - 1) = sarr3dGl(axisloc(0) - 1, axisloc(1) - 1, axisloc(2) - 1)

                    End If


                Next k
            Next j
        Next i


        qOK = qError
ExitPoint:
        Exit Sub

Err_Renamed:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in gridRecording - RecordEclipseLGRproperties", qError)
        Resume ExitPoint


    End Sub
    ''' <summary>
    ''' Resets every GRID-section flag and key position to its not-seen state: flags False,
    ''' positions 0 and per-property grid names "GLOBAL". The per-grid arrays shrink to one unset
    ''' element, so grid index 1 stays valid.
    ''' </summary>
    Public Sub InitEclipseGRIDKeywords(ByRef qOK As Boolean)

        Dim qError As Boolean

        qOK = False

        On Error GoTo Err_Renamed

        ReDim qCOORD_AG(0)
        ReDim iCOORDKey_AG(0)
        qCOORD_AG(0) = False
        iCOORDKey_AG(0) = 0
        ' mCOORD_G is the capacity and nCOORD_G the count in use; tCOORD_AG is sized from the
        ' capacity, leaving one empty slot.
        mCOORD_G = 1
        nCOORD_G = 0

        ReDim tCOORD_AG(mCOORD_G - 1)

        ReDim tCORNERDATA_AG(0)
        tCORNERDATA_AG(0).qCorner = False
        nCorner_G = 0
        mCorner_G = 1
        mvar_iRes = 1

        ' The coordinate-system table keeps six values per entry in its first dimension and starts
        ' with one entry.
        ReDim tCOORDSYS.ICSYS(5, 0)
        ReDim tCOORDSYS.ZCSYS(0)
        ReDim tCOORDSYS.ZCTRC(0)


        ReDim qDXV_AG(0)
        ReDim iDXVKey_AG(0)
        qDXV_AG(0) = False
        iDXVKey_AG(0) = 0

        ReDim qDYV_AG(0)
        ReDim iDYVKey_AG(0)
        qDYV_AG(0) = False
        iDYVKey_AG(0) = 0

        ReDim qDZV_AG(0)
        ReDim iDZVKey_AG(0)
        qDZV_AG(0) = False
        iDZVKey_AG(0) = 0

        qDX_G = False
        iDXKey_G = 0
        qDY_G = False
        iDYKey_G = 0
        qDZ_G = False
        iDZKey_G = 0
        qPERMX_G = False
        iPERMXKey_G = 0
        zPERMXGrid_G = "GLOBAL"
        qPERMY_G = False
        iPERMYKey_G = 0
        zPERMYGrid_G = "GLOBAL"
        qPERMZ_G = False
        iPERMZKey_G = 0
        zPERMZGrid_G = "GLOBAL"
        qPORO_G = False
        iPOROKey_G = 0
        zPOROGrid_G = "GLOBAL"
        qDZNET_G = False
        iDZNETKey_G = 0
        zDZNETGrid_G = "GLOBAL"
        qMAPAXES_G = False
        ReDim sMAPAXES_AG(1, 2)
        ' Offsets of 0 and a scale factor of 1 leave coordinates unchanged unless later set
        ' otherwise.
        OffsetX_G = 0
        OffSetY_G = 0
        OffSetZ_G = 0
        GridScaleFactor_G = 1
        qMAPUNITS_G = False
        zMAPUNITS_G = ""
        qGRIDUNIT_G = False
        zGRIDUNIT_G = ""
        ReDim qZCORN_AG(0)
        ReDim iZCORNKey_AG(0)
        qZCORN_AG(0) = False
        iZCORNKey_AG(0) = 0

        qNTG_G = False
        iNTGKey_G = 0
        zNTGGrid_G = "GLOBAL"
        qLX_G = False
        iLXKey_G = 0
        qLY_G = False
        iLYKey_G = 0
        qLZ_G = False
        iLZKey_G = 0
        qMULTX_G = False
        iMULTXKey_G = 0
        zMULTXGrid_G = "GLOBAL"
        qMULTY_G = False
        iMULTYKey_G = 0
        zMULTYGrid_G = "GLOBAL"
        qMULTZ_G = False
        iMULTZKey_G = 0
        zMULTZGrid_G = "GLOBAL"
        qMULTXm_G = False
        iMULTXmKey_G = 0
        zMULTXmGrid_G = "GLOBAL"
        qMULTYm_G = False
        iMULTYmKey_G = 0
        zMULTYmGrid_G = "GLOBAL"
        qMULTZm_G = False
        iMULTZmKey_G = 0
        zMULTZmGrid_G = "GLOBAL"
        qHMMULTX_G = False
        iHMMULTXKey_G = 0
        zHMMULTXGrid_G = "GLOBAL"
        qHMMULTY_G = False
        iHMMULTYKey_G = 0
        zHMMULTYGrid_G = "GLOBAL"
        qHMMULTZ_G = False
        iHMMULTZKey_G = 0
        zHMMULTZGrid_G = "GLOBAL"
        qTOPS_G = False
        iTOPSKey_G = 0
        zTOPSGrid_G = "GLOBAL"
        qACTNUM_G = False
        iACTNUMKey_G = 0
        zACTNUMGrid_G = "GLOBAL"
        qMULTPV_G = False
        iMULTPVKey_G = 0
        qFLUXNUM_G = False
        iFLUXNUMKey_G = 0
        qOPERNUM_G = False
        iOPERNUMKey_G = 0
        qDZMTRX_G = False
        dDZMTRX_G = 0
        qDZMTRXV_G = False
        iDZMTRXVKey_G = 0
        qSIGMA_G = False
        dSIGMA_G = 0
        qSIGMAV_G = False
        iSIGMAVKey_G = 0
        qSIGMAGD_G = False
        dSIGMAGD_G = 0
        qSIGMAGDV_G = False
        iSIGMAGDVKey_G = 0
        qDIFFMMF_G = False
        iDIFFMMFKey_G = 0
        qMULTFLT_G = False
        iMULTFLTKey_G = 0
        qMULTNUM_G = False
        iMULTNUMKey_G = 0
        zMULTNUMGrid_G = "GLOBAL"
        qDPNUM_G = False
        iDPNUMKey_G = 0
        qDUMPFLUX_G = False
        qUSEFLUX_G = False
        qFLUXREG_G = False
        ReDim iFLUXREG_AG(0)
        iREGNUMPos_G = 0
        qJFUNC_G = False
        owstens_G = 0
        ogstens_G = 0


        qOK = True
ExitPoint:
        Exit Sub

Err_Renamed:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in gridRecording - InitEclipseGRIDKeywords", qError)
        Resume ExitPoint

    End Sub

End Module
