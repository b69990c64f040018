' Translates rock-related Eclipse input (ROCK, ROCKTAB with optional OVERBURD, ROCKTABH, RSCONST,
' RSCONSTT, SALINITY, SCALECRS) into IMEX keyword text. Each routine finds its keyword's lines or
' tables through shared helpers and converts units with convertValue. It writes output through
' InsertLines, TransLateToken, TransLateTable or TransLateArray, and marks consumed source lines
' with FlagLineAsTransLated. Branching depends on module-level globals such as the dual porosity
' flag, the region counts and zUnits_G. Every routine sets ByRef qOK to False on entry and to True
' only at its normal end; the error handler logs through DataImporterDebug and leaves it False.
' Option Strict Off is relied on for the implicit string-to-number conversions throughout.
Option Strict Off
Option Explicit On

Partial Module ECLipse2Imex

    ''' <summary>
    ''' Translates ROCK data lines. Each line that is neither a comment nor "/" is one rock type,
    ''' numbered by its place among those lines (nVector). The region count chosen below decides
    ''' whether one global set of porosity keywords is written or a *CROCKTYPE block for each line.
    ''' </summary>
    Public Sub TransLateEclipseKeyROCK(ByRef qComments As Boolean,
                                       ByRef nTrans As Integer,
                                       ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo labelError
        Dim i, iPos, nI, nItems, nVector As Integer
        Dim nLength As Long
        Dim dPrpor1 As Double
        Dim dCpor1 As Double
        Dim dDcpor1 As Double
        Dim zKeyword As String = ""
        Dim zCard As String = ""
        Dim zText As String = ""
        Dim zEchoArray(2) As String
        Dim zArguments(0) As String
        Dim jText, jStart, jEnd, jComments As Integer
        Dim qVector As Boolean

        ' The ROCK position comes from the global key index rather than a parameter, and both the
        ' limit lookup and the keyword flagging use it.
        iPos = Ecl2ImexGlobals.iROCKKey_G
        ' getEclipseKeywordLimits fills jStart, jEnd and jText. If jText is not positive, no lines
        ' are read and qOK still ends True.
        getEclipseKeywordLimits(iPos, jComments, jStart, jEnd, jText, qVector)
        FlagKeywordAsTransLated(iPos, jComments, nTrans, nTransKey, qVector)
        If (jText > 0) Then
            nVector = 0
            For i = jStart To jEnd
                ' zEclipse_AG is read at i - 1, so jStart and jEnd count lines from 1.
                zText = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                If (checkIfCommentLine(zText)) Then
                    TransLateCommentsToImex(qComments, i + 1, i, Ecl2ImexGlobals.zImexIO_AG,
                                            Ecl2ImexGlobals.nImexIO_G, Ecl2ImexGlobals.mImexIO_G, nTrans, qVector)
                ElseIf (zText = "/") Then
                    ' A terminator line is skipped without being flagged and without advancing
                    ' nVector.
                    Continue For
                Else
                    processEclipseArgumentLine(zText, zArguments, nItems, qVector)
                    zCard = ""
                    nVector += 1
                    'First argument is reference pressure
                    If Not (nItems < 1) Then
                        ' Under Option Strict Off the string argument converts implicitly to
                        ' Double. A non-numeric token raises an error that sends control to
                        ' labelError with qOK still False.
                        dPrpor1 = zArguments(0)
                    Else
                        ' Missing arguments default to zero through the same implicit string
                        ' conversion.
                        dPrpor1 = "0"
                    End If
                    'Second argument is rock compressibility
                    If Not (nItems < 2) Then
                        dCpor1 = zArguments(1)
                    Else
                        dCpor1 = "0"
                    End If

                    FlagLineAsTransLated(i, nTrans, qVector)
                    ' The region count depends on which numbering ZROPTT_G names. Any other value
                    ' falls back to the PVT count, the same as PVTNUM.
                    If (ZROPTT_G = "PVTNUM") Then
                        nLength = NTPVT_G
                    ElseIf (ZROPTT_G = "SATNUM") Then
                        nLength = NTSFUN_G
                    ElseIf (ZROPTT_G = "ROCKNUM") Then
                        nLength = NTROCC_G
                    Else
                        nLength = NTPVT_G
                    End If
                    ' With one region, keywords are written without a *CROCKTYPE header. DCPOR is
                    ' derived from the converted compressibility as CPOR squared over two; for
                    ' example, CPOR 4E-6 gives DCPOR 8E-12.
                    If (nLength = 1) Then
                        nI = 1
                        zEchoArray(nI) = ""
                        dPrpor1 = convertValue("PRES", "", zUnits_G, dPrpor1)
                        dCpor1 = convertValue("COMPRESSIBILITY", "", zUnits_G, dCpor1)
                        dDcpor1 = dCpor1 ^ 2 / 2
                        TransLateKeywordForDUALPORO("*CPOR", Format(dCpor1, ""), 2, QDPORO_G, qVector)
                        TransLateKeywordForDUALPORO("*PRPOR", Format(dPrpor1, ""), 2, QDPORO_G, qVector)
                        TransLateKeywordForDUALPORO("*DCPOR", Format(dDcpor1, ""), 2, QDPORO_G, qVector)
                    Else
                        ' zEchoArray ends holding blank, *CROCKTYPE n and blank, with nI = 3
                        ' passed as the count. Each ROCK data line therefore opens its own rock
                        ' type, numbered 1, 2, 3 in line order.
                        nI = 1
                        zEchoArray(nI - 1) = ""
                        nI = nI + 1
                        zEchoArray(nI - 1) = "*CROCKTYPE " & nVector.ToString
                        nI = nI + 1
                        zEchoArray(nI - 1) = ""
                        InsertLines(zEchoArray, nI, 2, qVector)
                        dPrpor1 = convertValue("PRES", "", zUnits_G, dPrpor1)
                        dCpor1 = convertValue("COMPRESSIBILITY", "", zUnits_G, dCpor1)
                        TransLateKeywordForDUALPORO("*CCPOR", dCpor1.ToString, 2, QDPORO_G, qVector)
                        TransLateKeywordForDUALPORO("*CPRPOR", dPrpor1.ToString, 2, QDPORO_G, qVector)

                    End If
                End If
            Next
        End If

        ' Reached only when no runtime error occurred.
        qOK = True

labelExit:
        Exit Sub
' A runtime error anywhere above lands here. The message is logged with the routine name and
' execution resumes at the exit, so qOK stays False and output already written is not undone.
labelError:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyROCK", qVector)
        Resume labelExit
    End Sub
    ''' <summary>
    ''' Translates ROCKTAB, with OVERBURD when present, and ROCKTABH. Both branches loop over
    ''' NTROCC_G rock regions, and both run in one call when both flags are set. The counters
    ''' initialised below accumulate row maxima, table counts and row totals across every table
    ''' written.
    ''' </summary>
    Public Sub TransLateEclipseKeysROCK(ByRef qComments As Boolean,
                                        ByRef nTrans As Integer,
                                        ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo labelError

        Dim iCounter, iCounter1, iCounti, iCounti1, iPos, nI, nL1, nLength As Integer
        Dim nTable, jText, jStart, jEnd, jComments As Integer
        Dim nRockTab, nOverburd, nRockTabColumns, nRockTabRows, nRockTabRowsH As Integer
        Dim nMinRows, nMaxRows, nMinBoundaryH, iCount5, i5, lMinBoundaryH, lMinRowsH As Integer
        Dim iRockTab(,), iOverburd(,) As Integer
        Dim zKeyword As String = ""
        Dim zCard As String = ""
        Dim zEchoArray(9) As String
        Dim zArguments(), zArguments1() As String
        Dim pt0 As Single
        Dim pt1 As Single
        Dim qVector, qEND, qTable3 As Boolean
        Dim zTable1(,), zTable2(,), zTable3(,), zTable4(,) As String

        nMaxRows = 0
        nMinBoundaryH = 0
        iCount5 = 0
        lMinBoundaryH = 0
        i5 = 0
        lMinRowsH = 0

        If (qROCKTAB_G = True) Then

            iPos = iROCKTABKey_G
            ReDim zArguments(0)
            ' extractTableData fills the table index iRockTab and zArguments for the keyword at
            ' iPos. getEclipseTable reads these for each region, so the extraction must precede
            ' the loop.
            getEclipseData.extractTableData(iPos, jText, True, iROCKTAB_AG, nRockTab, iRockTab, zArguments, qVector)
            If (QOVERBURD_G = True) Then
                iPos = iOVERBURDKey_G
                ReDim zArguments1(0)
                ' OVERBURD gets its own index and argument arrays, so ROCKTAB's stay intact for
                ' later regions.
                getEclipseData.extractTableData(iPos, jText, True, iOVERBURD_AG,
                                                nOverburd, iOverburd, zArguments1, qVector)
            End If

            nLength = NTROCC_G
            For iCounter = 1 To nLength
                nMinRows = 0
                nRockTabColumns = 0
                getEclipseData.getEclipseTable(nTable, iCounter, jText, True, iRockTab,
                                               zArguments, nMinRows, nRockTabColumns, zTable3, jComments,
                                               jStart, jEnd, qEND, qVector)

                ' Each region's output starts with a blank line and *CROCKTYPE n, with n running
                ' from 1 to NTROCC_G.
                InsertLines(New String() {"", "*CROCKTYPE " & iCounter.ToString}, 2, 2, qVector)

                ' Two extra columns are appended before validation, so both the CROCKTAB check and
                ' the written table include them.
                For iCounti1 = 1 To 2
                    AddRockTabColumn(zTable3, qVector)
                Next
                ' nRockTabRows is the length of the table's first dimension, measured after the
                ' columns are added. It goes to TransLateTable together with nMinRows from
                ' getEclipseTable.
                nRockTabRows = UBound(zTable3, 1) + 1

                validateTable("CROCKTAB", zTable3, qVector)
                TransLateTableName("ROCKTAB", 2, qVector)

                If (QOVERBURD_G = True) Then
                    ' *COVB-STRESS and a blank line are written only when OVERBURD is present and
                    ' ZROPTM_G equals STRESS, ignoring case.
                    If (String.Compare(ZROPTM_G.ToUpper, "STRESS") = 0) Then
                        nI = 1
                        zEchoArray(nI - 1) = "*COVB-STRESS"
                        nI = nI + 1
                        zEchoArray(nI - 1) = ""
                        InsertLines(zEchoArray, nI, 2, qVector)
                    End If
                End If

                ' When QRCREV_G is False, *CIRREVERS is written for every region ahead of its
                ' table.
                If (QRCREV_G = False) Then
                    zEchoArray(0) = "*CIRREVERS"
                    InsertLines(zEchoArray, 1, 2, qVector)
                End If

                TransLateTable(zTable3, nMinRows, nRockTabRows, 2, qVector)

                'OVERBURD table
                If (QOVERBURD_G = True) Then
                    ' The OVERBURD table of the same region follows its ROCKTAB table and reuses
                    ' nMinRows, so the maximum below reflects OVERBURD whenever it is present.
                    nMinRows = 0
                    nRockTabColumns = 0
                    getEclipseData.getEclipseTable(nTable, iCounter, jText, True, iOverburd,
                                                   zArguments1, nMinRows, nRockTabColumns, zTable4, jComments,
                                                   jStart, jEnd, qEND, qVector)
                    nRockTabRows = UBound(zTable4, 1) + 1

                    validateTable("OVERBURD", zTable4, qVector)
                    TransLateTableName("OVERBURD", 2, qVector)
                    TransLateTable(zTable4, nMinRows, nRockTabRows, 2, qVector)
                End If

                ' nMaxRows keeps the largest row count seen, iCount5 counts tables and i5 sums
                ' their rows, across all regions and both branches.
                If (nMinRows > nMaxRows) Then
                    nMaxRows = nMinRows
                End If
                iCount5 = iCount5 + 1
                i5 = i5 + nMinRows

            Next

        End If

        If (qROCKTABH_G = True) Then 'H DEPENDENT ROCKTAB TABLE
            iPos = iROCKTABHKey_G
            ReDim zArguments(0)
            getEclipseData.extractTableData(iPos, jText, True, iROCKTABH_AG,
                                            nRockTab, iRockTab, zArguments, qVector)

            nLength = NTROCC_G
            For iCounter = 1 To nLength
                nRockTabRowsH = 0
                nRockTabColumns = 0
                getEclipseData.getEclipseTable(nTable, iCounter, jText, True, iRockTab,
                                               zArguments, nRockTabRowsH, nRockTabColumns, zTable3, jComments,
                                               jStart, jEnd, qEND, qVector)
                ' zTable1 is laid out columns by rows because ReDim Preserve can only resize the
                ' last dimension, which lets rows be appended one at a time below.
                ReDim zTable1(nRockTabColumns - 1, 0)

                nI = 1
                zEchoArray(nI - 1) = "*CROCKTYPE " & iCounter.ToString
                nI = nI + 1
                zEchoArray(nI - 1) = ""
                InsertLines(zEchoArray, nI, 2, qVector)

                'ROCKTAB as function of Pressure
                nMinRows = 0
                ' pt0 starts huge, so the first numeric row always counts as a drop. After that, a
                ' row is kept only when its first-column value is not above the previous numeric
                ' row, which keeps the first row of each rising run; values 100, 200, 300, 100,
                ' 200 keep rows 1 and 4.
                pt0 = 1.0E+20
                For iCounti = 1 To nRockTabRowsH
                    zKeyword = zTable3(0, iCounti - 1)

                    ' Rows whose first cell is not numeric are skipped and do not update pt0.
                    If IsNumeric(zKeyword) Then
                        pt1 = CSng(Val(zKeyword))
                        If (pt1 <= pt0) Then
                            nMinRows = nMinRows + 1
                            ReDim Preserve zTable1(nRockTabColumns - 1, nMinRows - 1)
                            For iCounter1 = 1 To nRockTabColumns
                                zTable1(iCounter1 - 1, nMinRows - 1) = zTable3(iCounter1 - 1, iCounti - 1)
                            Next
                        End If
                        pt0 = pt1
                    End If

                Next

                zCard = "ROCKTAB"
                For iCounti1 = 1 To 2
                    AddRockTabColumn(zTable1, qVector)
                Next
                nRockTabRows = UBound(zTable1, 1) + 1

                ' The kept rows are written as a ROCKTAB table before any ROCKTABH blocks of the
                ' same region.
                validateTable("C" & zCard, zTable1, qVector)
                TransLateTableName(zCard, 2, qVector)
                TransLateTable(zTable1, nMinRows, nRockTabRows, 2, qVector)

                If (nMinRows > nMaxRows) Then
                    nMaxRows = nMinRows
                End If

                iCount5 = iCount5 + 1
                i5 = i5 + nMinRows

                'TABLES AS FUNCTIONS OF BOTH PRESSURE AND DEPTH
                qTable3 = False : nMinRows = 0 : pt0 = 1.0E+20
                For iCounti = 1 To nRockTabRowsH

                    zKeyword = zTable3(0, iCounti - 1)
                    If IsNumeric(zKeyword) Then
                        pt1 = CSng(Val(zKeyword))
                        ' A drop closes the open block, if any. zTable2 is trimmed to its filled
                        ' rows before the columns are added and it is written, then the block
                        ' counters reset.
                        If (pt1 <= pt0) Then
                            If (qTable3 = True) Then
                                ReDim Preserve zTable2(nRockTabColumns - 1, nMinRows - 1)
                                zCard = "ROCKTABH"
                                For iCounti1 = 1 To 2
                                    AddRockTabColumn(zTable2, qVector)
                                Next
                                nRockTabRows = UBound(zTable2, 1) + 1

                                validateTable("C" & zCard, zTable2, qVector)
                                TransLateTableName(zCard, 2, qVector)
                                TransLateTable(zTable2, nMinRows, nRockTabRows, 2, qVector)
                                ' nMinBoundaryH keeps the largest block, lMinBoundaryH counts
                                ' blocks and lMinRowsH sums their rows.
                                If (nMinRows > nMinBoundaryH) Then
                                    nMinBoundaryH = nMinRows
                                End If
                                lMinBoundaryH = lMinBoundaryH + 1
                                lMinRowsH = lMinRowsH + nMinRows
                                nMinRows = 0
                                qTable3 = False
                            End If
                            ' A new block is sized for all remaining rows, the most it can hold;
                            ' with 6 rows and a drop at row 4, nL1 is 3. The block is trimmed when
                            ' it closes.
                            nL1 = nRockTabRowsH - iCounti + 1
                            ReDim zTable2(nRockTabColumns - 1, nL1 - 1)
                            qTable3 = True
                            nMinRows = nMinRows + 1
                            For iCounter1 = 1 To nRockTabColumns
                                zTable2(iCounter1 - 1, nMinRows - 1) = zTable3(iCounter1 - 1, iCounti - 1)
                            Next
                        Else
                            ' A rising value continues the current block. zTable2 already exists
                            ' here because the first numeric row always takes the drop path.
                            nMinRows = nMinRows + 1
                            For iCounter1 = 1 To nRockTabColumns
                                zTable2(iCounter1 - 1, nMinRows - 1) = zTable3(iCounter1 - 1, iCounti - 1)
                            Next
                        End If
                        pt0 = pt1
                    End If
                Next

                ' Writes the final block, which no later drop closed, then a blank line that ends
                ' the region.
                If (qTable3 = True) Then
                    ReDim Preserve zTable2(nRockTabColumns - 1, nMinRows - 1)
                    zCard = "ROCKTABH"
                    For iCounti1 = 1 To 2
                        AddRockTabColumn(zTable2, qVector)
                    Next
                    nRockTabRows = UBound(zTable2, 1) + 1

                    validateTable("C" & zCard, zTable2, qVector)
                    TransLateTableName(zCard, 2, qVector)
                    TransLateTable(zTable2, nMinRows, nRockTabRows, 2, qVector)
                    If (nMinRows > nMinBoundaryH) Then
                        nMinBoundaryH = nMinRows
                    End If
                    lMinBoundaryH = lMinBoundaryH + 1
                    lMinRowsH = lMinRowsH + nMinRows
                    nMinRows = 0
                    qTable3 = False

                    nI = 1
                    ' Only the first entry is reset and nI is 1, so just this blank line is
                    ' inserted.
                    zEchoArray(0) = ""
                    InsertLines(zEchoArray, nI, 2, qVector)
                End If

            Next

        End If

        qOK = True

labelExit:
        Exit Sub
labelError:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysROCK", qVector)
        Resume labelExit
    End Sub

    ''' <summary>
    ''' Writes one constant bubble point pressure taken from the first RSCONSTT table (iPos 1). The
    ''' entry at index (1, 0) of the extracted table is converted as a pressure.
    ''' </summary>
    Public Sub TranslateEclipseKeyRSCONST(ByRef qOK As Boolean)
        Dim i1, i2 As Long
        Dim nI1, nI2 As Long
        Dim zKeyword As String
        Dim pt As Single
        Dim zCard As String
        Dim iPos As Integer
        Dim zEchoArray(,) As String
        Dim qTest As Boolean

        qOK = False

        On Error GoTo labelError

        iPos = 1
        i1 = 0
        getEclipseData.extractSingleTable(iPos, iRSCONSTT_AG, False,
                                          i1, i2, zEchoArray, qTest)
        zKeyword = "PRES"
        zCard = ""
        pt = convertValue(zKeyword, zCard, zUnits_G, zEchoArray(1, 0))
        ' Nothing is written when QE300_G is set, yet qOK still becomes True.
        If Not (QE300_G) Then
            ' Dual porosity writes the same value twice, once for the matrix and once for the
            ' fracture.
            If (QDPORO_G) Then
                zCard = "*PB *MATRIX *CON " & pt
                TransLateToken(0, 0, 0, zCard, "", 0, " ", 5, nI1, nI2, qTest)
                'Write the data to LabIMEXDeck element zImex_G
                'data are contained in zImex_G and nImex_G
                zCard = "*PB *FRACTURE *CON " & pt
                TransLateToken(0, 0, 0, zCard, "", 0, " ", 5, nI1, nI2, qTest)
            Else
                zCard = "*PB *CON " & pt
                'Write the data to LabIMEXDeck element zImex_G
                'data are contained in zImex_G and nImex_G
                TransLateToken(0, 0, 0, zCard, "", 0, " ", 5, nI1, nI2, qTest)
            End If
        End If

        qOK = True

labelExit:
        Exit Sub

labelError:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysRSCONST", qTest)
        Resume labelExit

    End Sub
    ''' <summary>
    ''' Writes bubble point pressure for each cell under *PB *ALL. Each cell's PVTNUM region selects
    ''' its RSCONSTT table, and that table's entry at (1, 0) is converted as a pressure.
    ''' </summary>
    Public Sub TranslateEclipseKeyRSCONSTT(ByRef qOK As Boolean)
        qOK = False

        On Error GoTo labelError

        Dim i As Long
        Dim zKeyWord As String
        Dim is1, i1, i2 As Long
        Dim nX, nY, nZ, nI1, nI2 As Long
        Dim zCard As String
        Dim nSECTIONS As Integer
        Dim pPB(,,) As Single = New Single(0, 0, 0) {}
        Dim PBArray() As Single
        Dim a(), b() As Single
        Dim pCritical() As Single
        Dim zEchoArray(,) As String
        Dim zGridName As String
        Dim qTest, qFound As Boolean

        Dim zCard1 As String = "*PB *ALL" & vbCrLf

        nSECTIONS = EclipseDictionaryGlobals.iSections_AG(1, 4)

        ' allocate3DSingleArray receives 1.0F, region 1, before the PVTNUM data are read into pPB
        ' and flattened into PBArray.
        allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0F, pPB, qTest)
        ArrayProcessor.getKeywordArray("PVTNUM", "GLOBAL", 5, nSECTIONS, True, pPB, qFound, qTest)
        put3DSingleArray(pPB, PBArray, qTest)
        ' If flattening yields nothing, every cell of the global grid is assigned region 1, so a
        ' below still has one entry per cell.
        If (PBArray Is Nothing) Then
            recordEclipseKeys.getGridDimensions("GLOBAL", zGridName, nX, nY, nZ, qTest)
            ReDim PBArray(nX * nY * nZ - 1)
            For i = 0 To nX * nY * nZ - 1
                PBArray(i) = 1.0F
            Next i
        End If
        ReDim a(PBArray.Length - 1)

        For i = 0 To PBArray.Length - 1

            'Find the pvt region index
            is1 = PBArray(i)
            ' The Single region number converts implicitly to Long. A failed lookup returns at
            ' once, which skips the handler and leaves qOK False.
            getEclipseData.extractSingleTable(is1, iRSCONSTT_AG, False,
                                              i2, i1, zEchoArray, qTest)
            If (qTest = False) Then
                Return
            End If
            zKeyWord = "PRES"
            zCard = ""
            a(i) = convertValue(zKeyWord, zCard, zUnits_G, zEchoArray(1, 0))
        Next i

        ' With dual porosity, the cell list is treated as matrix cells followed by fracture cells
        ' and split at half its length. With 2000 cells, b takes a(0..999) and pCritical takes
        ' a(1000..1999).
        If (QDPORO_G) Then

            ' zCard holds the half count as text and is used as a number through implicit
            ' conversion.
            zCard = CStr(PBArray.Length / 2)
            ReDim b(zCard - 1)
            ReDim pCritical(zCard - 1)

            For i = 0 To zCard - 1
                b(i) = a(i)
                pCritical(i) = a(i + zCard)
            Next i

            zCard1 = "*PB *MATRIX *ALL" & vbCrLf
            'Write the data to LabIMEXDeck element zImex_G
            'data are contained in zImex_G and nImex_G
            TransLateToken(0, 0, 0, zCard1, "", 0, " ", 5, nI1, nI2, qTest)
            TransLateArray(b, UBound(b) + 1, 5, qTest)

            zCard1 = "*PB *FRACTURE *ALL" & vbCrLf
            'Write the data to LabIMEXDeck element zImex_G
            'data are contained in zImex_G and nImex_G
            TransLateToken(0, 0, 0, zCard1, "", 0, " ", 5, nI1, nI2, qTest)
            TransLateArray(pCritical, UBound(pCritical) + 1, 5, qTest)


        Else
            ' Single porosity writes the *PB *ALL header with its line break, then every cell
            ' value, five per line.
            TransLateToken(0, 0, 0, zCard1, "", 0, " ", 5, nI1, nI2, qTest)
            TransLateArray(a, UBound(a) + 1, 5, qTest)
            ' qTest here reflects the array write; on failure the routine returns and qOK stays
            ' False.
            If (qTest = False) Then
                Return
            End If
        End If

        qOK = True

labelExit:
        Exit Sub

labelError:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysRSCONSTT", qTest)
        Resume labelExit

    End Sub


    ''' <summary>
    ''' Writes one *SALINITY *MOLAL line for each data line of the keyword at the caller's iPos. The
    ''' first argument is copied as text, with no unit conversion.
    ''' </summary>
    Public Sub TransLateEclipseKeySALINITY(ByRef qComments As Boolean,
                                         ByRef iPos As Long,
                                         ByRef nTrans As Integer,
                                         ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim i, jComments, jStart, jEnd, jText As Integer
        Dim j As Long
        Dim qVector As Boolean
        Dim zKeyword, zCard, zText As String
        Dim zArguments(0) As String
        Dim nI1, nI2 As Integer

        qOK = False

        On Error GoTo labelError
        getEclipseKeywordLimits(iPos, jComments, jStart, jEnd, jText, qVector)

        If (jText > 0) Then
            For i = jStart To jEnd
                zText = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                If (checkIfCommentLine(zText)) Then

                    'A comment line aways starts in column 1. Additional arguements in columns> 1
                    'are considered part of the comment
                    TransLateComments(qComments, i, i + 1, 4, nTrans, qVector)

                Else

                    'READ ONE EVENT PER LINE
                    'NO CONTINUATION LINES
                    processEclipseArgumentLine(zText, zArguments, j, qVector)
                    ' Lines without arguments are skipped and left unflagged; only lines that
                    ' produced output are flagged.
                    If (j < 1) Then
                        GoTo NEXT_i
                    End If

                    zCard = zArguments(0)
                    zKeyword = "*SALINITY *MOLAL " & zCard
                    'write keyword to LabIMEX
                    TransLateToken(0, 0, 0, zKeyword, "", 0, " ", 4, nI1, nI2, qVector)
                    FlagLineAsTransLated(i, nTrans, qVector)

NEXT_i:
                End If
            Next i

        End If

        qOK = True

labelExit:
        Exit Sub
labelError:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeySALINITY", qVector)
        Resume labelExit
    End Sub
    Public Sub TransLateEclipseKeySCALECRS(ByRef qComments As Boolean,
                                           ByRef iPos As Long,
                                           ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim i, jComments, jStart, jEnd, jText As Integer
        Dim j As Long
        Dim qVector As Boolean
        Dim zKeyword, zCard, zText, zText1 As String
        Dim zArguments(0) As String
        Dim nI1, nI2 As Integer

        ' QSCALE_G is set before anything else, so it stays True even if parsing fails later.
        QSCALE_G = True
        ' zKeyword is set once, outside the loop, and each accepted line appends its switch to it,
        ' so the written text grows with every data line.
        zKeyword = "*3PTSCALING"
        qOK = False

        On Error GoTo labelError
        getEclipseKeywordLimits(iPos, jComments, jStart, jEnd, jText, qVector)

        If (jText > 0) Then
            For i = jStart To jEnd
                zText = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                If (checkIfCommentLine(zText)) Then

                    'A comment line aways starts in column 1. Additional arguements in columns> 1
                    'are considered part of the comment
                    TransLateComments(qComments, i, i + 1, 4, nTrans, qVector)

                Else

                    'READ ONE EVENT PER LINE
                    'NO CONTINUATION LINES
                    processEclipseArgumentLine(zText, zArguments, j, qVector)
                    If (j < 1) Then
                        GoTo NEXT_i
                    End If

                    zText1 = zArguments(0)
                    ' YES or Y and NO or N are matched exactly as written, and only the YES forms
                    ' set QSCALECRS_G. Any other value jumps to labelError, which logs and exits
                    ' with qOK False.
                    If (zText1 = "YES" Or zText1 = "Y") Then
                        zCard = "*ON"
                        QSCALECRS_G = True
                    ElseIf (zText1 = "NO" Or zText1 = "N") Then
                        zCard = "*OFF"
                    Else
                        GoTo labelError
                    End If
                    zKeyword = zKeyword & " " & zCard
                    'write keyword to LabIMEX
                    TransLateToken(0, 0, 0, zKeyword, "", 0, " ", 4, nI1, nI2, qVector)
                    ' A failed write or flag returns directly, which bypasses the log and leaves
                    ' qOK False.
                    If Not (qVector) Then
                        Return
                    End If

                    FlagLineAsTransLated(i, nTrans, qVector)
                    If Not (qVector) Then
                        Return
                    End If

NEXT_i:
                End If
            Next i

        End If

        qOK = True

labelExit:
        Exit Sub
labelError:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeySCALECRS", qVector)
        Resume labelExit
    End Sub
End Module
