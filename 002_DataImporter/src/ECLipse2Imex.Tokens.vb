' Translates Eclipse tables and keywords into IMEX section output lists, and redistributes a
' well's D factor across its perforations. The table routines read an Eclipse table, map its name
' to an IMEX section number from 1 to 7, and write the translated content through TransLateToken
' or TransLateSpecialMod. Those two dispatch each section number to that section's global output
' array, together with its entry count and capacity. Consumed source lines are flagged as
' translated. Each routine sets its trailing qOK to False on entry and to True only on reaching
' the end, so a runtime error leaves it False.
Imports fromLibs
Partial Module ECLipse2Imex
    ''' <summary>
    ''' With qGetTable set, reads the table content and writes it to the matching IMEX section;
    ''' otherwise only locates the table so its lines can be flagged. TransLateTableName must run
    ''' before TransLateTable because it supplies iImexSect, the target section.
    ''' </summary>
    Public Sub TransLateEclipseTable(ByRef qComments As Boolean, ByRef zName As String, ByRef iTable As Integer, ByRef iType As Integer, ByRef iPos As Integer, ByRef qTable As Boolean, ByRef iTabPos(,) As Integer, ByRef zData() As String, ByRef qGetTable As Boolean, ByRef nTrans As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err_Section

        Dim n As Integer
        Dim nLine As Integer
        Dim nTabLines As Integer
        Dim nComTrans As Integer
        Dim iSect As Integer
        Dim iImexSect As Integer
        Dim nCOl As Integer
        Dim qStop As Boolean
        Dim qTransLate As Boolean
        ' Placeholder 1x1 array that getEclipseTable resizes and fills.
        Dim Table(,) As String = New String(0, 0) {}
        Dim nExtra As Integer
        nExtra = 0
        nTabLines = 0
        If qGetTable Then
            getEclipseTable(iPos, iTable, iType, qTable, iTabPos, zData, nExtra, nTabLines, Table, nCOl, nComTrans, iSect, qStop, qTransLate)
            ' When nExtra is zero nothing was read, so neither the table name nor any rows are
            ' written.
            If nExtra > 0 Then
                ' The shared qTransLate flag is overwritten by each call and not checked here, so
                ' a failed step does not stop the steps after it.
                Call TransLateTableName(zName, iImexSect, qTransLate)
                Call validateTable(zName, Table, qTransLate)
                Call addExtraRowTable(zName, Table, nExtra, nTabLines, qTransLate)
                Call TransLateTable(Table, nExtra, nTabLines, iImexSect, qTransLate)
            End If
        Else
            Call getEclipseTablePosition(iPos, iTable, nLine, qTable, iTabPos, nCOl, nComTrans, iSect, qStop, n, qTransLate)
        End If
        ' qStop can come from either branch, so lines found by the position-only lookup are
        ' flagged as well.
        If qStop Then
            Call FlagLinesAsTransLated(nCOl, nComTrans, nTrans, qTransLate)
            Call FlagLineAsTransLated(iSect, nTrans, qTransLate)
        End If
        qOK = True
Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseTable", qTransLate)
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Maps an Eclipse table name to its IMEX key and section number, and writes that key on its
    ''' own into the section.
    ''' </summary>
    Public Sub TransLateTableName(ByRef zTable As String, ByRef IMEXSect As Integer, ByRef qOK As Boolean)
        Dim iTab As Integer
        Dim iKey As Integer
        Dim nTransKey As Integer
        Dim qTransLate As Boolean
        qOK = False

        On Error GoTo Err_Section

        Dim zImexKey As String = ""
        Dim zImexArg As String = ""
        Dim zArg As String = ""
        ' getImexTableName returns IMEXSect as 0 when there is no IMEX counterpart, and then
        ' nothing is written.
        Call getImexTableName(zTable, zImexKey, IMEXSect, qTransLate)
        If IMEXSect <> 0 Then
            zImexArg = ""
            iKey = 0
            zArg = ""
            ' Zero key positions and an empty argument make the key be emitted bare. iTab only
            ' receives the translated count.
            Call TransLateToken(0, 0, 0, zImexKey, zImexArg, iKey, zArg, IMEXSect, iTab, nTransKey, qTransLate)
        End If
        qOK = True
Exit_Section:
        Exit Sub
' Unlike the other routines, this handler logs nothing; qOK simply stays False.
Err_Section:
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Picks the key table and output array for IMEXSect and forwards everything else unchanged to
    ''' TransLateTokenToImex.
    ''' </summary>
    Public Sub TransLateToken(ByRef iKey As Integer, ByRef iKeyPos As Integer, ByRef iKeyIndex As Integer, ByRef zImexKey As String, ByRef zImexArg As String, ByRef ImexArg As Integer, ByRef zArg As String, ByRef IMEXSect As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qTransLate As Boolean

        qOK = False

        On Error GoTo Err_Section

        Dim zImexIO As String = ""
        If IMEXSect = 1 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, nTransKey, qTransLate)
        ElseIf IMEXSect = 2 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, nTransKey, qTransLate)
        ElseIf IMEXSect = 3 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexModelKeys_AG, nImexModelKeys_G, mImexModelKeys_G, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, nTransKey, qTransLate)
        ElseIf IMEXSect = 4 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qTransLate)
        ElseIf IMEXSect = 5 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexInitialKeys_AG, nImexInitialKeys_G, mImexInitialKeys_G, zImexInitial_AG, nImexInitial_G, mImexInitial_G, nTrans, nTransKey, qTransLate)
        ElseIf IMEXSect = 6 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexNumericalKeys_AG, nImexNumericalKeys_G, mImexNumericalKeys_G, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, nTrans, nTransKey, qTransLate)
        ElseIf IMEXSect = 7 Then
            Call TransLateTokenToImex(iKey, iKeyPos, iKeyIndex, zImexKey, zImexArg, ImexArg, zImexIO, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qTransLate)
        End If
        ' Passes on the inner result. An IMEXSect outside 1 to 7 calls nothing, so qTransLate
        ' keeps its default False.
        qOK = qTransLate
Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateToken", qTransLate)
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Same section dispatch as TransLateToken, but qOK becomes True even when iImexSect is outside
    ''' 1 to 7 and nothing is written.
    ''' </summary>
    Public Sub TransLateSpecialMod(ByRef sLines(,) As Single, ByRef nLines As Integer, ByRef zOP As String, ByRef iImexSect As Integer, ByRef qOK As Boolean)
        Dim qTransLate As Boolean
        qOK = False

        On Error GoTo Err_Section
        '
        If iImexSect = 1 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexIO_AG, nImexIO_G, mImexIO_G, qTransLate)
        ElseIf iImexSect = 2 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qTransLate)
        ElseIf iImexSect = 3 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexModel_AG, nImexModel_G, mImexModel_G, qTransLate)
        ElseIf iImexSect = 4 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qTransLate)
        ElseIf iImexSect = 5 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qTransLate)
        ElseIf iImexSect = 6 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qTransLate)
        ElseIf iImexSect = 7 Then
            Call TransLateSpecialModToImex(sLines, nLines, zOP, zImexRun_AG, nImexRun_G, mImexRun_G, qTransLate)
        End If
        qOK = True
Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipsetoVIP - TransLateMULT", qTransLate)
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Each column of sLines holds one modifier entry: rows 0 to 5 are the lower and upper I, J and
    ''' K bounds, and row 6 is the value. Each entry is appended to zSect as one text line, followed
    ''' by a single blank line.
    ''' </summary>
    Public Sub TransLateSpecialModToImex(ByRef sLines(,) As Single, ByRef nLines As Integer, ByRef zOP As String, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim ix1 As String
        Dim ix2 As String
        Dim iy1 As String
        Dim iy2 As String
        Dim iz1 As String
        Dim iz2 As String
        Dim zLine As String
        Dim qTransLate As Boolean
        qOK = False

        On Error GoTo Err_Section
        '
        ix1 = ""
        ix2 = ""
        iy1 = ""
        iy2 = ""
        iz1 = ""
        iz2 = ""
        zLine = ""
        If nLines > 0 Then
            ' Requests room for the existing entries plus every new line plus the trailing blank,
            ' so the indexed writes below stay in bounds.
            Call checkLoadStringArray(zSect, (nSect + nLines + 1), 100, mSect, qTransLate)
            For i = 1 To nLines
                ' Entry i is stored in column i-1. Bounds are compared as their Single.ToString
                ' text.
                ix1 = sLines(0, i - 1).ToString
                ix2 = sLines(1, i - 1).ToString
                iy1 = sLines(2, i - 1).ToString
                iy2 = sLines(3, i - 1).ToString
                iz1 = sLines(4, i - 1).ToString
                iz2 = sLines(5, i - 1).ToString
                ' Equal bounds collapse to a single index; otherwise the range is written as
                ' lower:upper.
                If ix1 = ix2 Then
                    zLine = ix1 & " "
                Else
                    zLine = ix1 & ":" & ix2 & " "
                End If
                If iy1 = iy2 Then
                    zLine = zLine & iy1 & " "
                Else
                    zLine = zLine & iy1 & ":" & iy2 & " "
                End If
                If iz1 = iz2 Then
                    zLine = zLine & iz1 & " "
                Else
                    zLine = zLine & iz1 & ":" & iz2 & " "
                End If
                ' zOP is joined straight to the value with no space. The entry (1,1,2,5,3,3,0.5)
                ' gives "1 2:5 3 " & zOP & "0.5".
                zLine = zLine & zOP & sLines(6, i - 1).ToString
                nSect = nSect + 1
                zSect(nSect - 1) = zLine
            Next i
            ' The blank separator is added only when at least one line was written; empty input
            ' leaves zSect and nSect untouched.
            nSect = nSect + 1
            zSect(nSect - 1) = " "
        End If

        qOK = True

Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipsetoImex - TransLateMULTToImex", qTransLate)
        Resume Exit_Section

    End Sub
    ''' <summary>
    ''' Translates AQUTAB tables from the input deck through TransLateEclipseKeysTABLE, using the
    ''' AQUTAB keyword globals.
    ''' </summary>
    Public Sub TransLateEclipsekeyAQUTAB(ByRef qComments As Boolean, ByRef iTable As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qTransLate As Boolean
        qOK = False

        On Error GoTo Err_Section

        Dim iSect As Integer
        Dim qSectDet As Boolean
        Dim zName As String = ""
        zName = "AQUTAB"
        qSectDet = True

        ' Table 1 is never read from the input here; TransalteDefaultInfluenceTable writes a
        ' built-in table 1 instead.
        If iTable > 1 Then
            iSect = 1
            TransLateEclipseKeysTABLE(qComments, zName, iTable, iSect, iAQUTABKey_G, qAQUTAB_G, iAQUTAB_AG, zEclipse_AG, qSectDet, nTrans, nTransKey, qTransLate)
        End If

        qOK = True

Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAQUTAB", qTransLate)
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Writes a fixed two-row AQUTAB table when iTable is 1.
    ''' </summary>
    Public Sub TransalteDefaultInfluenceTable(ByRef qComments As Boolean, ByRef iTable As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim iTabPos As Integer
        Dim qTransLate As Boolean
        qOK = False

        On Error GoTo Err_Section

        Dim zName As String = ""
        Dim Data(,) As String = New String(0, 0) {}
        zName = "AQUTAB"
        ' iTabPos receives the IMEX section number, not a table position. This call writes the
        ' AQUTAB key whatever iTable is.
        Call TransLateTableName(zName, iTabPos, qTransLate)
        Dim ncol As Integer = 42
        Dim nrow As Integer = 2
        ' Two rows of 42 columns, passed to TransLateTable as ncol and nrow.
        ReDim Data(nrow - 1, ncol - 1)
        ' Row 0 holds 42 ascending values, from 0.01 up to 12800.
        Data(0, 0) = "0.01"
        Data(0, 1) = "0.05"
        Data(0, 2) = "0.1"
        Data(0, 3) = "0.15"
        Data(0, 4) = "0.2"
        Data(0, 5) = "0.25"
        Data(0, 6) = "0.3"
        Data(0, 7) = "0.4"
        Data(0, 8) = "0.5"
        Data(0, 9) = "0.6"
        Data(0, 10) = "0.7"
        Data(0, 11) = "0.8"
        Data(0, 12) = "0.9"
        Data(0, 13) = "1"
        Data(0, 14) = "1.5"
        Data(0, 15) = "2"
        Data(0, 16) = "2.5"
        Data(0, 17) = "3"
        Data(0, 18) = "4"
        Data(0, 19) = "5"
        Data(0, 20) = "6"
        Data(0, 21) = "7"
        Data(0, 22) = "8"
        Data(0, 23) = "9"
        Data(0, 24) = "10"
        Data(0, 25) = "15"
        Data(0, 26) = "20"
        Data(0, 27) = "25"
        Data(0, 28) = "30"
        Data(0, 29) = "40"
        Data(0, 30) = "50"
        Data(0, 31) = "60"
        Data(0, 32) = "70"
        Data(0, 33) = "80"
        Data(0, 34) = "90"
        Data(0, 35) = "100"
        Data(0, 36) = "200"
        Data(0, 37) = "800"
        Data(0, 38) = "1600"
        Data(0, 39) = "3200"
        Data(0, 40) = "6400"
        Data(0, 41) = "12800"
        ' Row 1 holds the value paired with each row 0 entry in the same column.
        Data(1, 0) = "0.1120"
        Data(1, 1) = "0.2290"
        Data(1, 2) = "0.3150"
        Data(1, 3) = "0.3760"
        Data(1, 4) = "0.4240"
        Data(1, 5) = "0.4690"
        Data(1, 6) = "0.5030"
        Data(1, 7) = "0.5640"
        Data(1, 8) = "0.6160"
        Data(1, 9) = "0.6590"
        Data(1, 10) = "0.7020"
        Data(1, 11) = "0.7350"
        Data(1, 12) = "0.7720"
        Data(1, 13) = "0.8020"
        Data(1, 14) = "0.9270"
        Data(1, 15) = "1.0200"
        Data(1, 16) = "1.1010"
        Data(1, 17) = "1.1690"
        Data(1, 18) = "1.2750"
        Data(1, 19) = "1.3620"
        Data(1, 20) = "1.4360"
        Data(1, 21) = "1.5000"
        Data(1, 22) = "1.5560"
        Data(1, 23) = "1.6040"
        Data(1, 24) = "1.6510"
        Data(1, 25) = "1.8290"
        Data(1, 26) = "1.9600"
        Data(1, 27) = "2.0670"
        Data(1, 28) = "2.1470"
        Data(1, 29) = "2.2820"
        Data(1, 30) = "2.3880"
        Data(1, 31) = "2.4760"
        Data(1, 32) = "2.5500"
        Data(1, 33) = "2.6150"
        Data(1, 34) = "2.6720"
        Data(1, 35) = "2.7230"
        Data(1, 36) = "3.0537"
        Data(1, 37) = "3.7468"
        Data(1, 38) = "4.0934"
        Data(1, 39) = "4.4400"
        Data(1, 40) = "4.7866"
        Data(1, 41) = "5.1331"
        ' The table rows are written only for table 1, matching the iTable > 1 test in
        ' TransLateEclipsekeyAQUTAB.
        If iTable = 1 Then
            Call TransLateTable(Data, ncol, nrow, iTabPos, qTransLate)
        End If
        qOK = True
Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransalteDefaultInfluenceTable", qTransLate)
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Reads the APIGROUP keyword's data lines into the global nAPIGROUP, copying any comment lines
    ''' into the grid section.
    ''' </summary>
    Public Sub TransLateEclipseKeyAPIGROUP(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim iKey1 As Integer
        Dim iKey0 As Integer
        Dim n As Integer
        Dim nKey As Integer
        Dim iArg As Integer
        Dim qTransLate As Boolean
        qOK = False

        On Error GoTo Err_Section

        Dim zLine As String = ""
        Dim sArg As String = ""
        Dim fArg(0) As String
        ' Finds the keyword line iKey0, the first data line iKey1, the last line n and the data
        ' line count nKey.
        Call getEclipseKeywordLimits(iPos, iKey0, iKey1, n, nKey, qTransLate)
        ' The keyword line is flagged whether or not any data follows.
        Call FlagKeywordAsTransLated(iPos, iKey0, nTrans, nTransKey, qTransLate)
        If nKey > 0 Then
            For i = iKey1 To n
                zLine = zEclipse_AG(i - 1)
                ' Comment lines go to the IMEX grid section output rather than being dropped.
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, (i + 1), i, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qTransLate)
                Else
                    Call processEclipseArgumentLine(zLine, fArg, iArg, qTransLate)
                    ' Only a line with exactly one argument sets nAPIGROUP; the last such line
                    ' wins. CInt rounds fractions, and non-numeric text raises an error that jumps
                    ' to the handler, leaving later lines unflagged.
                    If iArg = 1 Then nAPIGROUP = CInt(fArg(0))
                    Call FlagLineAsTransLated(i, nTrans, qTransLate)
                End If
            Next i
        End If
        qOK = True

Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in TransLateEclipseKeyAPIGROUP", qTransLate)
        Resume Exit_Section
    End Sub
    ''' <summary>
    ''' Computes a weight for each open perforation of well iwell and rewrites each perforation's D
    ''' factor, so that the perforations together stay consistent with the well-level dFac.
    ''' </summary>
    Public Sub ScaleConnectionDfactors(ByRef zWell As String, ByRef dFac As Double, ByRef iwell As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iPerf As Integer
        Dim perm As Double
        Dim xGrid(,,) As Single
        Dim yGrid(,,) As Single
        Dim zGrid(,,) As Single
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double
        Dim rw As Double
        Dim zLen As Double
        Dim rEff As Double
        Dim sKin As Double
        Dim qOpen As Boolean
        Dim xm() As Double
        Dim sumX As Double
        Dim zTransp As String
        Dim zArg As String = ""
        Dim zLine As String = ""
        Dim iTranspSect As Integer
        Dim ix As Integer
        Dim iy As Integer
        Dim iz As Integer
        Dim zDir As String = ""
        Dim zSkin As String = ""
        Dim qOK1 As Boolean
        Dim qOK2 As Boolean
        Dim zZones As String
        Dim nZones As Integer
        qOK = False

        On Error GoTo Err_Section

        zTransp = ""
        xGrid = New Single(0, 0, 0) {}
        yGrid = New Single(0, 0, 0) {}
        zGrid = New Single(0, 0, 0) {}
        xm = New Double(0) {}
        zZones = "GLOBAL"
        sumX = 0
        ' Uses the GLOBAL zone dimensions, so the permeability arrays cover the whole grid.
        Call getGridDimensions(zZones, zDir, ix, iy, iz, qOK2)
        iTranspSect = EclipseDictionaryGlobals.iSections_AG(1, 1)
        ' Each array is allocated before getKeywordArray fills it from the section taken from
        ' iSections_AG(1,1).
        Call reDimArrays.allocate3DSingleArray(ix, iy, iz, True, 1, xGrid, qOK2)
        Call ArrayProcessor.getKeywordArray("PERMX", zZones, 2, iTranspSect, True, xGrid, qOK1, qOK2)
        Call reDimArrays.allocate3DSingleArray(ix, iy, iz, True, 1, yGrid, qOK2)
        Call ArrayProcessor.getKeywordArray("PERMY", zZones, 2, iTranspSect, True, yGrid, qOK1, qOK2)
        Call reDimArrays.allocate3DSingleArray(ix, iy, iz, True, 1, zGrid, qOK2)
        Call ArrayProcessor.getKeywordArray("PERMZ", zZones, 2, iTranspSect, True, zGrid, qOK1, qOK2)
        '
        nZones = vWellData_AG(19, iwell - 1)
        ReDim xm(nZones - 1)
        For iPerf = 1 To nZones
            zLine = vWellPerfData_AG(14, iPerf - 1, iwell - 1)
            ' Column 14 holds the status text. A line containing both tags counts as open because
            ' *OPEN is tested first; any other text also counts as open.
            If InStr(1, zLine, "*OPEN") > 0 Then
                qOpen = True
            ElseIf InStr(1, zLine, "*CLOSED") > 0 Then
                qOpen = False
            ElseIf InStr(1, zSkin, "*AUTO") > 0 Then
                qOpen = True
            Else
                qOpen = True
            End If
            If qOpen Then
                ' Block indices are 1-based, so every grid lookup subtracts 1.
                i = vWellPerfData_AG(0, iPerf - 1, iwell - 1)
                j = vWellPerfData_AG(1, iPerf - 1, iwell - 1)
                k = vWellPerfData_AG(2, iPerf - 1, iwell - 1)
                rw = vWellPerfData_AG(6, iPerf - 1, iwell - 1)
                ' A "*" skin entry is read as zero skin; any other value is converted implicitly
                ' to Double.
                If vWellPerfData_AG(8, iPerf - 1, iwell - 1) = "*" Then
                    sKin = 0.0#
                Else
                    sKin = vWellPerfData_AG(8, iPerf - 1, iwell - 1)
                End If
                dx = getBlockDimension("DX", iwell, i, j, k)
                dy = getBlockDimension("DY", iwell, i, j, k)
                dz = getBlockDimension("DZ", iwell, i, j, k)

                ' Direction codes are matched exactly, including the trailing space. perm is the
                ' geometric mean of the two permeabilities across the well, and zLen is the block
                ' length along it.
                If vWellPerfData_AG(10, iPerf - 1, iwell - 1) = "*K " Then 'Flow well into the "K" direction
                    perm = Math.Sqrt(xGrid(i - 1, j - 1, k - 1) * yGrid(i - 1, j - 1, k - 1))
                    zLen = dz
                    ' Equivalent radius for an anisotropic block:
                    ' 0.28·sqrt(dx²·sqrt(ky/kx)+dy²·sqrt(kx/ky)) / ((ky/kx)^¼+(kx/ky)^¼). With
                    ' kx=ky and dx=dy=100, this is 0.28·sqrt(20000)/2 ≈ 19.8.
                    rEff = 0.28 * Math.Sqrt(dx ^ 2 * Math.Sqrt(yGrid(i - 1, j - 1, k - 1) / xGrid(i - 1, j - 1, k - 1)) + dy ^ 2 * Math.Sqrt(xGrid(i - 1, j - 1, k - 1) / yGrid(i - 1, j - 1, k - 1))) / ((yGrid(i - 1, j - 1, k - 1) / xGrid(i - 1, j - 1, k - 1)) ^ (1 / 4) + (xGrid(i - 1, j - 1, k - 1) / yGrid(i - 1, j - 1, k - 1)) ^ (1 / 4))
                ElseIf vWellPerfData_AG(10, iPerf - 1, iwell - 1) = "*J " Then
                    perm = Math.Sqrt(xGrid(i - 1, j - 1, k - 1) * zGrid(i - 1, j - 1, k - 1))
                    zLen = dy
                    rEff = 0.28 * Math.Sqrt(dx ^ 2 * Math.Sqrt(zGrid(i - 1, j - 1, k - 1) / xGrid(i - 1, j - 1, k - 1)) + dz ^ 2 * Math.Sqrt(xGrid(i - 1, j - 1, k - 1) / zGrid(i - 1, j - 1, k - 1))) / ((zGrid(i - 1, j - 1, k - 1) / xGrid(i - 1, j - 1, k - 1)) ^ (1 / 4) + (xGrid(i - 1, j - 1, k - 1) / zGrid(i - 1, j - 1, k - 1)) ^ (1 / 4))
                ElseIf vWellPerfData_AG(10, iPerf - 1, iwell - 1) = "*I " Then
                    perm = Math.Sqrt(yGrid(i - 1, j - 1, k - 1) * zGrid(i - 1, j - 1, k - 1))
                    zLen = dx
                    rEff = 0.28 * Math.Sqrt(dy ^ 2 * Math.Sqrt(zGrid(i - 1, j - 1, k - 1) / yGrid(i - 1, j - 1, k - 1)) + dz ^ 2 * Math.Sqrt(yGrid(i - 1, j - 1, k - 1) / zGrid(i - 1, j - 1, k - 1))) / ((zGrid(i - 1, j - 1, k - 1) / yGrid(i - 1, j - 1, k - 1)) ^ (1 / 4) + (yGrid(i - 1, j - 1, k - 1) / zGrid(i - 1, j - 1, k - 1)) ^ (1 / 4))
                End If
                ' A zero permeability gives a zero weight, and that perforation then receives "*"
                ' below.
                If perm = 0 Then
                    xm(iPerf - 1) = 0
                Else
                    ' Weight = perm·length / (ln(rEff/rw) + skin). With perm 100, dz 10, rEff
                    ' 19.8, rw 0.1 and skin 0: 1000/ln(198) ≈ 189.
                    xm(iPerf - 1) = perm * zLen / (Math.Log(rEff / rw) + sKin)
                End If
            Else
                xm(iPerf - 1) = 0
            End If
            ' sumX totals the weights of all perforations, with closed ones adding zero.
            sumX = sumX + xm(iPerf - 1)
        Next iPerf

        ' rescale Dfactors

        For iPerf = 1 To nZones
            If xm(iPerf - 1) <> 0 Then
                ' D is scaled inversely to the perforation's share of the total weight. With
                ' weights 2 and 6 and dFac 0.001: 0.004 and about 0.00133, whose reciprocals add
                ' up to 1/dFac.
                vWellPerfData_AG(9, iPerf - 1, iwell - 1) = dFac * sumX / xm(iPerf - 1)
            Else
                ' Closed or zero-weight perforations get "*" in column 9 instead of a number.
                vWellPerfData_AG(9, iPerf - 1, iwell - 1) = "*"
            End If
        Next

        qOK = True
Exit_Section:
        Exit Sub
Err_Section:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - ScaleConnectionDfactors", qOK2)
        Resume Exit_Section
    End Sub
End Module
