''' <summary>
''' Translates the SOLUTION-section data of an Eclipse deck, and the fluid tables it depends on,
''' into IMEX keywords, tables and cell arrays. postProcessSOLUTION sets the order of work: density,
''' PVT tables, aquifers and polymer come first. Then it runs either the EQUIL path or the explicit
''' cell arrays of the global grid and of each refinement, and finally RSCONSTT and APIVD. The
''' depth-table routines find the PVT region of an equilibration region through iEQUILA_AG and
''' iPVTA_AG, map an oil or gas table to two columns with the PBT rules of getTableRules, sort it,
''' and look up each depth row's value between straddling rows. processEclipseKeysPVT fills
''' module-level state that is read later: the table counters and, under API tracking, zPVO_G, which
''' processEclipseAPIRSVDTable reads by density index. The RS cell array is converted on worker
''' threads that share pRS, PVTNUM_G and zGrid_R, and each thread writes its own range of the first
''' index.
''' </summary>
Module Solutionprocessor
    ''' <summary>
    ''' Rewrites column 2 of the APIVD table iTable in place. Each value is converted with
    ''' convertValue from API to oil density, then scaled onto 0.001 to 0.999 as (APIMax - value) /
    ''' (APIMax - APIMin). With API tracking the bounds come from the density list of the region's
    ''' group in zAPIOIL; otherwise they come from the column itself. qOK is True only when the
    ''' whole path ran.
    ''' </summary>
    Public Sub processEclipseAPIVDTable(ByRef iTable As Integer, ByRef zAPIVD(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler

        Dim zOne(0) As Double
        Dim ntpts, ncolumn, ncolumn_Num, ncolumn_gor As Integer
        Dim APIMin, APIMax As Double
        Dim api2(0) As Integer
        Dim row As Integer
        Dim k As Integer
        Dim ipos, idensity, INUM As Integer
        Dim qkeyword As Boolean = False
        Dim qDone As Boolean
        Dim qUnsorted As Boolean
        INUM = 0
        ipos = 0
        ' The second dimension of zAPIVD indexes rows, as UBound(zAPIVD, 2) + 1 counts them next;
        ' column 2 is the value column that is rescaled.
        getEclipseTable(iAPIVDKey_G, iTable, 1, True, iAPIVD_AG, zEclipse_AG, INUM, ipos, zAPIVD, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qDone)
        ntpts = UBound(zAPIVD, 2) + 1
        getTableColumnValues(zAPIVD, 2, zOne, qDone)
        ' Conversion happens before the bounds are taken, so in the untracked branch APIMin and
        ' APIMax are converted densities, not API values.
        For row = 1 To ntpts
            zOne(row - 1) = convertValue("API", "OILDENSITY", zUnits_G, zOne(row - 1))
        Next row
        If QAPITRACK_G Then

            ' Finds iTable in iEQUILA_AG; the same position in iPVTA_AG gives the PVT region,
            ' which is used as the density group index.
            For INUM = 1 To NTEQUL_G
                If iTable = iEQUILA_AG(INUM - 1) Then Exit For
            Next INUM
            idensity = iPVTA_AG(INUM - 1)
            ' With a single API group every equilibration region shares group 1.
            If nAPIGROUP = 1 Then idensity = nAPIGROUP
            ' DensityPointer holds, per group, the first (row 0) and last (row 1) 1-based
            ' positions in zAPIOIL. For example, pointers 4 and 7 give API3 = 4 and apis =
            ' zAPIOIL(3) to zAPIOIL(6).
            Dim API3 As Integer = DensityPointer(1, idensity - 1) - DensityPointer(0, idensity - 1) + 1
            Dim apis(API3 - 1) As Double
            ipos = 0
            For k = DensityPointer(0, idensity - 1) To DensityPointer(1, idensity - 1)
                ipos = ipos + 1
                apis(ipos - 1) = zAPIOIL(k - 1)
            Next k
            SortCheck(apis, qUnsorted, qDone)
            ' An unsorted list, or a failed check, writes 0.999 into every row and returns with
            ' qOK still False, so the caller sees failure although column 2 has been rewritten.
            If qUnsorted Or (Not qDone) Then
                For row = 1 To ntpts
                    zOne(row - 1) = 0.999
                Next row
                putTableColumnValues(zOne, 2, zAPIVD, qDone)
                Exit Sub
            End If
            ' api2 comes back as 1-based positions; its first and last entries are taken as the
            ' positions of the smallest and largest values.
            SortIndex(apis, api2, qDone)
            row = api2(0)
            APIMin = apis(row - 1)
            row = api2(API3 - 1)
            APIMax = apis(row - 1)
        Else
            SortCheck(zOne, qUnsorted, qDone)
            If qUnsorted Or (Not qDone) Then
                For row = 1 To ntpts
                    zOne(row - 1) = 0.999
                Next row
                putTableColumnValues(zOne, 2, zAPIVD, qDone)
                Exit Sub
            End If
            SortIndex(zOne, api2, qDone)
            row = api2(0)
            APIMin = zOne(row - 1)
            row = api2(ntpts - 1)
            APIMax = zOne(row - 1)
        End If
        For row = 1 To ntpts
            ' Example: APIMin 0.80, APIMax 0.90 and a value of 0.85 give (0.90 - 0.85) / 0.10 =
            ' 0.5. The value at APIMax gives 0 and is raised to 0.001, and values past either
            ' bound are clamped the same way, so the largest density maps near 0 and the smallest
            ' near 1.
            zOne(row - 1) = (APIMax - zOne(row - 1)) / (APIMax - APIMin)
            If zOne(row - 1) < 0.001 Then
                zOne(row - 1) = 0.001
            ElseIf zOne(row - 1) > 0.999 Then
                zOne(row - 1) = 0.999
            End If
        Next row
        ' The scaled values replace column 2; column 1 is left as read.
        putTableColumnValues(zOne, 2, zAPIVD, qDone)
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipseAPIVDTable", qDone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Builds the two-column depth table zPBVD from the RSVD table iTable. Column 1 is the RSVD
    ''' depth column, copied. Column 2 is, for each RSVD value, the column-2 value of the region's
    ''' oil table at that value, after getTableRules maps the table with the PBT rules. The oil
    ''' table is PVCO when present, else the saturated part of PVTO.
    ''' </summary>
    Public Sub processEclipseRSVDTable(ByRef iTable As Integer, ByRef zPBVD(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim pres, ddum, dummy As Double
        Dim qdone As Boolean
        Dim p2(0) As Integer
        Dim row(0) As Integer

        Dim zPVTO(,) As String = New String(0, 0) {}
        Dim zPVCO(,) As String = New String(0, 0) {}
        Dim zAPIVD(,) As String = New String(0, 0) {}
        Dim zSolutionData(,) As String
        Dim zOne(0) As Double
        Dim ncolumn, ncolumn_gor, ncolumn_Num As Integer
        Dim nType, nRows, nRules As Integer
        Dim coeff(1) As Double
        Dim ppp2(0) As Integer
        Dim ppp3(0) As Double
        Dim y(1), z1(0) As Double
        Dim iNotUsed(0) As Integer
        Dim p1, p3 As Integer
        Dim jRow As Integer
        Dim zF(0), zs(0) As Double
        Dim INUM, ipos As Integer
        Dim qkeyword As Boolean = False
        INUM = 0
        ipos = 0
        getEclipseTable(iRSVDKey_G, iTable, 1, True, iRSVD_AG, zEclipse_AG, INUM, ipos, zSolutionData, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
        ' The PVT region is found through the equilibration region; if no entry of iEQUILA_AG
        ' matches, nType keeps its default of 0.
        nRules = UBound(iPVTA_AG) + 1
        For p1 = 1 To nRules
            If iTable = iEQUILA_AG(p1 - 1) Then
                nType = iPVTA_AG(p1 - 1)
                Exit For
            End If
        Next
        If qPVCO_G Then
            INUM = 0
            ipos = 0
            getEclipseTable(iPVCOKey_G, nType, 1, True, iPVCO_AG, zEclipse_AG, INUM, ipos, zPVCO, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
            getTableRules("PVCO", "PBT", iNotUsed, ppp2, ipos, qdone)
        ElseIf qPVTO_G Then
            INUM = 0
            ipos = 0
            ' PVTO is read as an extended table (type 2) and split. The saturated rows go into
            ' zPVCO, so both branches continue with the same variable, and the undersaturated rows
            ' land in zAPIVD, which is not read again here.
            getEclipseTable(iPVTOKey_G, nType, 2, True, iPVTO_AG, zEclipse_AG, INUM, ipos, zPVTO, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
            getTableRules("PVTO", "PBT", iNotUsed, ppp2, ipos, qdone)
            processExtendedEclipseTable(zPVTO, zPVCO, zAPIVD, qdone)
        End If
        ' zPPP receives the two mapped columns for every row of zPVCO and is sorted on column 1
        ' before it is searched.
        INUM = UBound(zPVCO, 2) + 1
        Dim zPPP(1, INUM - 1) As String
        upDateTableColumns(iNotUsed, zPVCO, ppp2, zPPP, qdone)
        p1 = 1
        SortTable(p1, zPPP, qdone)
        ipos = 2
        nRows = UBound(zSolutionData, 2) + 1
        ReDim zPBVD(ipos - 1, nRows - 1)
        p1 = 1
        p3 = 1
        ' Column 1 of the RSVD table is copied unchanged into column 1 of zPBVD.
        upDateTableColumn(p1, zSolutionData, p3, zPBVD, qdone)
        p3 = 2
        getTableColumnValues(zSolutionData, p3, zF, qdone)
        p3 = 1
        getTableColumnValues(zPPP, p3, zs, qdone)
        ReDim row(nRows - 1)
        ReDim p2(nRows - 1)
        ReDim z1(nRows - 1)
        ' For each RSVD value, findStraddlePoints returns two 1-based row positions in zs; they
        ' are kept per row and used in the next loop.
        For jRow = 1 To nRows
            findStraddlePoints(zF(jRow - 1), zs, row(jRow - 1), p2(jRow - 1), qdone)
        Next
        p3 = 2
        getTableColumnValues(zPPP, p3, ppp3, qdone)
        For jRow = 1 To nRows
            pres = zF(jRow - 1)
            coeff(0) = zs(row(jRow - 1) - 1)
            coeff(1) = zs(p2(jRow - 1) - 1)
            y(0) = ppp3(row(jRow - 1) - 1)
            y(1) = ppp3(p2(jRow - 1) - 1)

            ' An exact hit on either straddle value takes that row's value directly; only values
            ' strictly between go to PolyInterpolate with the two points. For example, zs values
            ' 100 and 200 with ppp3 values 1500 and 2500 and an RS of 100 return 1500 without
            ' interpolation.
            If (pres = coeff(0)) Then
                dummy = y(0)
            ElseIf (pres = coeff(1)) Then
                dummy = y(1)
            Else
                PolyInterpolate(coeff, y, pres, dummy, ddum, qdone)
            End If
            z1(jRow - 1) = dummy
        Next
        p3 = 2
        putTableColumnValues(z1, p3, zPBVD, qdone)
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipseRSVDTable", qdone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' API-tracking form of the RSVD conversion. For each RSVD depth it finds the oil density at
    ''' that depth from the APIVD table and picks the one or two entries of the region's zAPIOIL
    ''' list nearest to it. It then looks up the depth's RS in each matching oil table from zPVO_G
    ''' and, with two tables, interpolates the results between their densities. zPBVD gets the depth
    ''' column and the resulting values.
    ''' </summary>
    Public Sub processEclipseAPIRSVDTable(ByRef iTable As Integer, ByRef zPBVD(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler

        Dim API As Double
        Dim row As Integer
        Dim jRow As Integer
        Dim rowp3 As Integer
        Dim p3(0), P01(0), P03(0) As Double
        Dim dummy As Double
        Dim rowp3test As Boolean = False
        Dim ppp1(0) As Integer
        Dim tpa3 As Double
        Dim P02(1), z24(1), Z3(1), Z5(1), z34(0) As Double
        Dim row2(0) As Integer
        Dim rowp32(0) As Integer
        Dim z4(0) As Double
        Dim iNotUsed(0) As Integer
        Dim zAPIVD(,) As String
        Dim zSolutionData(,) As String
        Dim zPVTO(,) As String = New String(0, 0) {}
        Dim zPVCO(,) As String = New String(0, 0) {}
        Dim zOne(0) As Double
        Dim zOneRS(0) As Double
        Dim ncolumn As Integer
        Dim ncolumn_Num As Integer
        Dim ncolumn_gor As Integer
        Dim ntpts As Integer
        Dim numtpts As Integer
        Dim p1 As Integer
        Dim p2stuff As Double
        Dim nRules As Integer
        Dim zDummyString As String
        Dim zoneDum As Double
        Dim iNumRows As Integer
        Dim nnn As Integer
        Dim nINUM As Integer
        Dim idensity As Integer
        Dim iNumRS As Integer
        Dim INUM As Integer
        Dim ipos As Integer
        Dim apiIndex As Integer
        Dim ddum As Double
        Dim apis(0) As Double
        Dim diffApi(0) As Double
        Dim qkeyword As Boolean
        Dim qdone As Boolean
        zDummyString = ""
        INUM = 0
        ipos = 0
        getEclipseTable(iRSVDKey_G, iTable, 1, True, iRSVD_AG, zEclipse_AG, INUM, ipos, zSolutionData, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
        nRules = 2
        ntpts = UBound(zSolutionData, 2) + 1
        ReDim zPBVD(nRules - 1, ntpts - 1)
        nnn = 0
        nINUM = 0
        ' A separate pair of position counters, nnn and nINUM, is reset for the APIVD read; zOneRS
        ' is its depth column and zOne its API column, converted to density just below.
        getEclipseTable(iAPIVDKey_G, iTable, 1, True, iAPIVD_AG, zEclipse_AG, nnn, nINUM, zAPIVD, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
        iNumRows = UBound(zAPIVD, 2) + 1
        getTableColumnValues(zAPIVD, 2, zOne, qdone)
        getTableColumnValues(zAPIVD, 1, zOneRS, qdone)
        For rowp3 = 1 To iNumRows
            zOne(rowp3 - 1) = convertValue("API", "OILDENSITY", zUnits_G, zOne(rowp3 - 1))
        Next rowp3
        ' The depth column is copied to the output as it is. Only the RS column is scaled, from
        ' Mscf/stb to scf/stb in FIELD units, as convertValue does for GOR.
        upDateTableColumn(1, zSolutionData, 1, zPBVD, qdone)
        If zUnits_G = "FIELD" Then
            Call modifyTableColumn(1000.0, 0.0, 1.0, 0.0, 2, zSolutionData, qdone)
        End If
        apiIndex = 0
        ' p3 is the RSVD depth column; each entry is matched against the APIVD depths in zOneRS to
        ' find that row's density.
        Call getTableColumnValues(zSolutionData, 1, p3, qdone)

        For INUM = 1 To NTEQUL_G
            If iTable = iEQUILA_AG(INUM - 1) Then Exit For
        Next INUM
        idensity = iPVTA_AG(INUM - 1)
        If nAPIGROUP = 1 Then idensity = nAPIGROUP
        Dim API3 As Integer = DensityPointer(1, idensity - 1) - DensityPointer(0, idensity - 1) + 1
        ReDim apis(API3 - 1)
        ReDim diffApi(API3 - 1)
        numtpts = 0
        For row = DensityPointer(0, idensity - 1) To DensityPointer(1, idensity - 1)
            numtpts = numtpts + 1
            apis(numtpts - 1) = zAPIOIL(row - 1)
        Next row
        ' rowp3test marks an exact depth hit; it is reset at the end of each pass over the tables,
        ' so every RSVD row searches afresh.
        For rowp3 = 1 To ntpts
            For jRow = 1 To iNumRows
                If p3(rowp3 - 1) = zOneRS(jRow - 1) Then
                    API = zOne(jRow - 1)
                    rowp3test = True
                    Exit For
                End If
            Next jRow
            ' Without an exact hit, the density is interpolated between the two APIVD depths that
            ' strictly bracket this depth. A depth outside the APIVD range matches no pair, so API
            ' keeps the value of the previous RSVD row (0 for the first).
            If Not rowp3test Then
                For jRow = 1 To iNumRows - 1
                    If p3(rowp3 - 1) > zOneRS(jRow - 1) And p3(rowp3 - 1) < zOneRS(jRow) Then
                        tpa3 = p3(rowp3 - 1)
                        P02(0) = zOneRS(jRow - 1)
                        P02(1) = zOneRS(jRow)
                        z24(0) = zOne(jRow - 1)
                        z24(1) = zOne(jRow)
                        PolyInterpolate(P02, z24, tpa3, dummy, zoneDum, qdone)
                        API = dummy
                        Exit For
                    End If
                Next jRow
            End If
            ' Relative distance of each group density from this row's density. Example: apis 0.80,
            ' 0.85 and 0.90 with API 0.86 give 0.070, 0.012 and 0.047.
            For row = 1 To API3
                diffApi(row - 1) = Math.Abs(API - apis(row - 1)) / API
            Next row
            ' ddum ends as the smallest distance and apiIndex as its absolute position in zAPIOIL
            ' (list position plus the group's first pointer minus 1); in the example that is the
            ' 0.85 entry.
            ddum = diffApi(0)
            apiIndex = DensityPointer(0, idensity - 1)
            For row = 1 To API3
                If diffApi(row - 1) < ddum Then
                    ddum = diffApi(row - 1)
                    apiIndex = row + DensityPointer(0, idensity - 1) - 1
                End If
            Next row
            ' One table suffices on an exact density match, or when the density lies below the
            ' first or above the last list entry; otherwise the two nearest entries are blended.
            If ddum = 0.0 Then
                iNumRS = 1
            Else
                If API < apis(0) Or API > apis(API3 - 1) Then
                    iNumRS = 1
                Else
                    iNumRS = 2
                End If
            End If
            For row = 1 To iNumRS
                ' Second pass: finds the smallest distance strictly greater than ddum, starting
                ' from diffApi(0), or from diffApi(1) when the first entry is the nearest. In the
                ' example this picks 0.90 at 0.047.
                If row = 2 Then
                    p2stuff = diffApi(0)
                    apiIndex = DensityPointer(0, idensity - 1)
                    If ddum = p2stuff Then
                        p2stuff = diffApi(1)
                        apiIndex = 1 + DensityPointer(0, idensity - 1)
                    End If
                    For p1 = 1 To API3
                        If diffApi(p1 - 1) < p2stuff And diffApi(p1 - 1) > ddum Then
                            p2stuff = diffApi(p1 - 1)
                            apiIndex = p1 + DensityPointer(0, idensity - 1) - 1
                        End If
                    Next p1
                End If
                ' Both flags read the same store: table apiIndex of zPVO_G. processEclipseKeysPVT
                ' keeps that store in PVCO column order under API tracking, so PVCO rules apply in
                ' either case.
                If qPVCO_G Then
                    nnn = 0
                    nINUM = 0
                    getprocessedEclipseTable(apiIndex, iPVO_G, zPVO_G, nnn, nINUM, zPVCO, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
                    getTableRules("PVCO", "PBT", iNotUsed, ppp1, nINUM, qdone)
                Else
                    If qPVTO_G Then
                        nnn = 0
                        nINUM = 0
                        getprocessedEclipseTable(apiIndex, iPVO_G, zPVO_G, nnn, nINUM, zPVCO, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
                        getTableRules("PVCO", "PBT", iNotUsed, ppp1, nINUM, qdone)
                    End If
                End If
                numtpts = UBound(zPVCO, 2) + 1
                Dim zPPP(1, numtpts - 1) As String
                upDateTableColumns(iNotUsed, zPVCO, ppp1, zPPP, qdone)
                SortTable(1, zPPP, qdone)
                ' P01 is the RSVD RS column, already scaled in FIELD units; P03 is the sorted
                ' first column of the mapped oil table.
                Call getTableColumnValues(zSolutionData, 2, P01, qdone)
                Call getTableColumnValues(zPPP, 1, P03, qdone)
                numtpts = UBound(zSolutionData, 2) + 1
                ReDim Preserve row2(numtpts - 1)
                ReDim Preserve rowp32(numtpts - 1)
                ReDim Preserve z4(numtpts - 1)
                ' Only the entry for the current RSVD row is filled. The arrays span all rows so
                ' that z4 can be written as one column at the end.
                Call findStraddlePoints(P01(rowp3 - 1), P03, row2(rowp3 - 1), rowp32(rowp3 - 1), qdone)
                Call getTableColumnValues(zPPP, 2, z34, qdone)
                tpa3 = P01(rowp3 - 1)
                P02(0) = P03(row2(rowp3 - 1) - 1)
                P02(1) = P03(rowp32(rowp3 - 1) - 1)
                z24(0) = z34(row2(rowp3 - 1) - 1)
                z24(1) = z34(rowp32(rowp3 - 1) - 1)
                ' Exact straddle hits take the table value; otherwise PolyInterpolate works
                ' between the two rows.
                If tpa3 = P02(0) Then
                    dummy = z24(0)
                ElseIf tpa3 = P02(1) Then
                    dummy = z24(1)
                Else
                    PolyInterpolate(P02, z24, tpa3, dummy, zoneDum, qdone)
                End If
                ' Pass 1 stores the nearest table's result and its density. Pass 2 adds the second
                ' density and result and interpolates at this row's density API, overwriting z4
                ' for the row.
                If row = 1 Then
                    z4(rowp3 - 1) = dummy
                    Z3(0) = zAPIOIL(apiIndex - 1)
                    Z5(0) = dummy
                ElseIf row = 2 Then
                    Z3(1) = zAPIOIL(apiIndex - 1)
                    Z5(1) = dummy
                    PolyInterpolate(Z3, Z5, API, dummy, zoneDum, qdone)
                    z4(rowp3 - 1) = dummy
                End If
                rowp3test = False
            Next row
        Next rowp3
        Call putTableColumnValues(z4, 2, zPBVD, qdone)
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipseAPIRSVDTable", qdone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Gas counterpart of processEclipseRSVDTable. It builds zPDVD from the RVVD table iTable,
    ''' copying the depth column and giving column 2 the value of the PVTG saturated table, mapped
    ''' with the PBT rules, at each RVVD value. Without PVTG, zAPIVD stays a one-cell array.
    ''' </summary>
    Public Sub processEclipseRVVDTable(ByVal iTable As Long, ByRef zPDVD(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim pres, ddum, dummy As Double
        Dim qdone As Boolean
        Dim row(0), row2(0) As Integer

        Dim zPVCO(,) As String = New String(0, 0) {}
        Dim zAPIVD(,) As String = New String(0, 0) {}
        Dim zPDVD1(,) As String = New String(0, 0) {}
        Dim zSolutionData(,) As String = New String(0, 0) {}
        Dim ncolumn, ncolumn_gor, ncolumn_Num, iNumRows, ipos As Integer
        Dim coeff(1) As Double
        Dim ppp2(0) As Integer
        Dim ppp3(0) As Double
        Dim yy(1), z1(0) As Double
        Dim iNotUsed(0) As Integer
        Dim p1 As Integer
        Dim jRow As Integer
        Dim zP(0), zv(0) As Double
        Dim INUM As Integer
        Dim qkeyword As Boolean = False
        INUM = 0
        ipos = 0
        getEclipseTable(iRVVDKey_G, iTable, 1, True, iRVVD_AG, zEclipse_AG, INUM, ipos, zSolutionData, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
        If qPVTG_G Then
            INUM = 0
            ipos = 0
            ' nType defaults to iTable itself when iEQUILA_AG holds no match.
            Dim nType As Integer = CInt(iTable)
            For p1 = 1 To UBound(iPVTA_AG) + 1
                If iTable = iEQUILA_AG(p1 - 1) Then
                    nType = iPVTA_AG(p1 - 1)
                    Exit For
                End If
            Next
            getEclipseTable(iPVTGKey_G, nType, 2, True, iPVTG_AG, zEclipse_AG, INUM, ipos, zPVCO, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, qdone)
            getTableRules("PVTG", "PBT", iNotUsed, ppp2, ipos, qdone)
            ' The saturated PVTG rows land in zAPIVD, which the rest of the method uses as the gas
            ' table; zPDVD1 receives the undersaturated rows and is not read again.
            processExtendedEclipseTable(zPVCO, zAPIVD, zPDVD1, qdone)
        End If
        iNumRows = UBound(zAPIVD, 2) + 1
        Dim zPPP(1, iNumRows - 1) As String
        upDateTableColumns(iNotUsed, zAPIVD, ppp2, zPPP, qdone)
        p1 = 1
        SortTable(p1, zPPP, qdone)
        iNumRows = 2
        ipos = UBound(zSolutionData, 2) + 1
        ReDim zPDVD(iNumRows - 1, ipos - 1)
        Call upDateTableColumn(1, zSolutionData, 1, zPDVD, qdone)
        Call getTableColumnValues(zSolutionData, 2, zP, qdone)
        Call getTableColumnValues(zPPP, 1, zv, qdone)
        ReDim row(ipos - 1)
        ReDim row2(ipos - 1)
        ReDim z1(ipos - 1)
        ' Same lookup as the RSVD path: straddle positions per row first, then exact hits take the
        ' table value and values between two rows go to PolyInterpolate.
        For jRow = 1 To ipos
            Call findStraddlePoints(zP(jRow - 1), zv, row(jRow - 1), row2(jRow - 1), qdone)
        Next
        Call getTableColumnValues(zPPP, 2, ppp3, qdone)
        For jRow = 1 To ipos
            pres = zP(jRow - 1)
            coeff(0) = zv(row(jRow - 1) - 1)
            coeff(1) = zv(row2(jRow - 1) - 1)
            yy(0) = ppp3(row(jRow - 1) - 1)
            yy(1) = ppp3(row2(jRow - 1) - 1)
            If (pres = coeff(0)) Then
                ddum = yy(0)
            ElseIf (pres = coeff(1)) Then
                ddum = yy(1)
            Else
                Call PolyInterpolate(coeff, yy, pres, ddum, dummy, qdone)
            End If
            z1(jRow - 1) = ddum
        Next
        Call putTableColumnValues(z1, 2, zPDVD, qdone)
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipseRVVDTable", qdone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Writes the region keywords, then inserts solver lines that differ between E300 decks (*NORTH
    ''' and *ITERMAX) and others (*AUTOTUNE *ON), then translates EQUIL. qkeyword is the status flag
    ''' of all three calls and is not checked between them.
    ''' </summary>
    Public Sub processEclipseKeyEQUIL(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim qkeyword As Boolean
        Dim Z(9) As String
        Dim i1, i2 As Integer

        Call TransLateEclipseKeyPVTEQLNUM(qkeyword)
        If qE300_G Then
            Z(0) = ""
            Z(1) = "*NORTH 200"
            Z(2) = "*ITERMAX 200"
            Z(3) = ""
            ' i1 is the number of entries of Z to insert: a blank, the two settings and a blank.
            i1 = 4
            i2 = 6
            Call InsertLines(Z, i1, i2, qkeyword)
        Else
            Z(0) = ""
            Z(1) = "*AUTOTUNE *ON"
            Z(2) = ""
            i1 = 3
            i2 = 6
            Call InsertLines(Z, i1, i2, qkeyword)
        End If
        Call TransLateEclipseKeyEQUIL(qComments, iEQUILKey_G, nTrans, nTransKey, qkeyword)
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipsekeyEQUIL", qkeyword)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Returns True for any zKey.
    ''' </summary>
    Public Function checkIfEraseableSOLUTIONArray(ByRef zKey As String) As Boolean

        On Error GoTo ErrorHandler
        Dim q As Boolean = True
        checkIfEraseableSOLUTIONArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - CheckifErasableSOLUTIONArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Translates the explicit initial-state arrays of one grid, GLOBAL or a refinement name. For
    ''' GLOBAL it first inserts *USER_INPUT and the solver lines and handles PRVD. PBUB and PRESSURE
    ''' are then converted as pressures, and RS becomes a per-cell pressure through ProcessRsArray
    ''' on worker threads. Saturations are written as SWAT and SOIL, with SOIL derived from SGAS
    ''' when SGAS is given. GLOBAL arrays go through TranslateKeywordArray, refined ones through
    ''' TranslateRefinedArray.
    ''' </summary>
    Public Sub processEclipseKeysSOLUTION(ByRef zGrid As String, ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim nIncrement As Integer
        Dim nEnd As Integer
        Dim nStart As Integer
        Dim i1, n1, j1, nz1, k1, k2, k3 As Integer
        Dim nnnn As Integer
        Dim nThreads As Integer
        Dim nIsize, nJsize, nKsize As Integer
        Dim z30(,,) As Single
        Dim z31(,,) As Single
        Dim z32(,,) As Single
        Dim z33(,,) As Single
        Dim qPres, qset, qcopy, qswat, qsoil, ntrue, qtense1, qDone As Boolean
        Dim zKeyword, zKeyword2 As String
        Dim z(9) As String
        Dim i2, i3 As Integer
        Dim nRows As Integer
        Dim rssatnew As Double
        zKeyword2 = ""
        zKeyword = ""

        If zGrid = "GLOBAL" Then
            z(0) = ""
            z(1) = "*USER_INPUT"
            z(2) = ""
            i2 = 3
            i3 = 5
            Call InsertLines(z, i2, i3, qDone)

            If (qE300_G) Then
                z(0) = ""
                z(1) = "*NORTH 200"
                z(2) = "*ITERMAX 200"
                z(3) = ""
                i3 = 4
                i2 = 6
                Call InsertLines(z, i3, i2, qDone)
            Else
                z(0) = ""
                z(1) = "*AUTOTUNE *ON"
                z(2) = ""
                i3 = 3
                i2 = 6
                Call InsertLines(z, i3, i2, qDone)
            End If
            If (qPRVD_G) Then
                Call TransLateEclipseKeyPRVD(qComments, 0, nTrans, nTransKey, qDone)
                ' A failed PRVD translation ends the method with qOK still False.
                If (Not qDone) Then Exit Sub
            End If

        End If
        qswat = False
        qsoil = False
        ' i1 is read from iSections_AG and passed to every keyword read and write below.
        i1 = iSections_AG(1, 5)

        ' zGrid_R is the module-level copy of the grid name that the ProcessRsArray threads read,
        ' so it has to be set before they start.
        zGrid_R = zGrid
        qPres = True
        qcopy = False
        ' Grid dimensions of zGrid; each cell array below is allocated at this size with the
        ' initial value shown in its call.
        Call getGridDimensions(zGrid, zKeyword, nIsize, nJsize, nKsize, qDone)
        ''-----------------Pressure-----------------------
        If (qPBUB_G) Then
            zKeyword2 = "PBUB"
            Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, -99999.0F, z30, qDone)
            Call getKeywordArray(zKeyword2, zGrid, 6, i1, True, z30, qtense1, qDone)
            ' qtense1 reports that the keyword was read; only then is each cell converted from the
            ' deck's pressure unit and written.
            If (qtense1) Then
                For k1 = 1 To nKsize
                    For n1 = 1 To nJsize
                        For j1 = 1 To nIsize
                            z30(j1 - 1, n1 - 1, k1 - 1) = convertValue("PRES", "", zUnits_G, z30(j1 - 1, n1 - 1, k1 - 1))
                        Next j1
                    Next n1
                Next k1
                If zGrid = "GLOBAL" Then
                    Call TranslateKeywordArray(zKeyword2, zGrid, 6, i1, z30, qcopy, qPres, qDone)
                Else
                    Call TranslateRefinedArray(zKeyword2, zGrid, 6, z30, qDone)
                End If
            End If
        End If

        ''--------------------Solution GOR------------------------
        ntrue = False
        If (qRS_G) Then
            nRows = -999999
            rssatnew = -999999.0
            qset = False
            zKeyword2 = "RS"
            nz1 = 1
            k1 = nJsize
            k2 = 1
            k3 = nKsize
            ' pRS is module-level so that the worker threads can read and overwrite it in place.
            Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, -99999.0F, pRS, qDone)
            Call getKeywordArray(zKeyword2, zGrid, 6, i1, True, pRS, qtense1, qDone)
            If qtense1 Then
                ' PVTNUM_G is always sized to the global grid and read from the GLOBAL PVTNUM
                ' keyword, with 1 as its initial value; refined cells reach it through
                ' TransLateEclipseLGRLocation in ProcessRsArray.
                Call allocate3DSingleArray(nDivix_G, nDiviy_G, nDiviz_G, True, 1.0F, PVTNUM_G, qDone)
                Call getKeywordArray("PVTNUM", "GLOBAL", 5, i1, True, PVTNUM_G, qset, qDone)
                nThreads = System.Environment.ProcessorCount
                ' Several threads are used only when the first index spans at least two values per
                ' processor; with 8 processors nIsize must be 17 or more, otherwise one thread
                ' does all the work.
                If ((nIsize - 1) >= nThreads * 2) Then
                    nThreads = nThreads
                Else
                    nThreads = 1
                End If
                Dim rTReads((nThreads - 1)) As System.Threading.Thread
                nStart = 1
                nEnd = 1
                ' The first index is cut into consecutive ranges. Each range after the first
                ' starts one past the previous end and spans nIncrement + 1 values, and the last
                ' ends at nIsize. Example: nIsize 20 and 4 threads give nIncrement 4 and the
                ' ranges 1-5, 6-10, 11-15 and 16-20.
                nIncrement = Int((nIsize - 1) / nThreads)
                For nnnn = 0 To (nThreads - 1)
                    If nnnn = 0 Then
                        nStart = 1
                    Else
                        nStart = nEnd + 1
                    End If
                    If nnnn = nThreads - 1 Then
                        nEnd = nIsize
                    Else
                        nEnd = nStart + nIncrement
                    End If
                    ' A range that reaches nIsize early is cut there and no more threads start.
                    ' For example, nIsize 17 with 8 threads gives nIncrement 2; the sixth range,
                    ' 16-18, is cut to 16-17, and the last two array entries stay Nothing.
                    If nStart <= nIsize And nEnd >= nIsize Then
                        nEnd = nIsize
                        ntrue = True
                    End If
                    rTReads(nnnn) = New System.Threading.Thread(AddressOf ProcessRsArray)
                    ' Worker threads run with the invariant culture, so any number-to-string
                    ' conversion they do does not depend on the host's regional settings.
                    rTReads(nnnn).CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
                    ' Each thread gets its range of the first index and the whole second and third
                    ' (1 to nJsize, 1 to nKsize), in the order ProcessRsArray unpacks them.
                    rTReads(nnnn).Start(New Integer() {nStart, nEnd, nz1, k1, k2, k3})
                    j1 = nnnn + 1
                    If (ntrue) Then Exit For
                Next

                ' j1 counts the threads started; all of them are joined before pRS is translated,
                ' because the workers overwrite it.
                For nnnn = 0 To (j1 - 1)
                    rTReads(nnnn).Join()
                Next
                ' The IsNothing check skips the entries left empty when the ranges ended early.
                For Each thisthread As System.Threading.Thread In rTReads
                    If Not IsNothing(thisthread) Then
                        If thisthread.IsAlive Then
                            thisthread.Abort()
                        End If
                    End If
                Next
                rTReads = Nothing
            End If
            If qtense1 Then
                If zGrid = "GLOBAL" Then
                    Call TranslateKeywordArray(zKeyword2, zGrid, 6, i1, pRS, qcopy, qPres, qDone)
                Else
                    Call TranslateRefinedArray(zKeyword2, zGrid, 6, pRS, qDone)
                End If
                ' Once translated, pRS is cut down to one cell, releasing the grid-sized array.
                ReDim pRS(0, 0, 0)
            End If
        End If

        If (qPRESSURE_G) Then
            ''------------------Pressure-----------------------
            zKeyword2 = "PRESSURE"
            Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, -99999.0F, z30, qDone)
            Call getKeywordArray(zKeyword2, zGrid, 6, i1, True, z30, qtense1, qDone)
            If (qtense1) Then
                For k1 = 1 To nKsize
                    For n1 = 1 To nJsize
                        For j1 = 1 To nIsize
                            z30(j1 - 1, n1 - 1, k1 - 1) = convertValue("PRES", "", zUnits_G, z30(j1 - 1, n1 - 1, k1 - 1))
                        Next j1
                    Next n1
                Next k1
                If zGrid = "GLOBAL" Then
                    Call TranslateKeywordArray(zKeyword2, zGrid, 6, i1, z30, qcopy, qPres, qDone)
                Else
                    Call TranslateRefinedArray(zKeyword2, zGrid, 6, z30, qDone)
                End If
            End If
        End If
        If (qSGAS_G) Then
            zKeyword2 = "SGAS"
            Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, 0.0F, z31, qDone)
            Call getKeywordArray(zKeyword2, zGrid, 6, i1, True, z31, qtense1, qDone)
            If (qtense1) Then
                ' With SGAS, SOIL is derived cell by cell: 1 - SGAS - SWAT when SWAT is given,
                ' else 1 - SGAS.
                If (qSWAT_G) Then
                    zKeyword2 = "SWAT"
                    Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, 0.0F, z32, qDone)
                    Call getKeywordArray("SWAT", zGrid, 6, i1, True, z32, qtense1, qDone)
                    qswat = True
                    qsoil = True
                    ReDim z33(nIsize - 1, nJsize - 1, nKsize - 1)
                    For k1 = 1 To nKsize
                        For n1 = 1 To nJsize
                            For j1 = 1 To nIsize
                                ' Small negative results, down to -0.01, become 0. For example,
                                ' SGAS 0.3 and SWAT 0.705 give -0.005, written as 0, while -0.02
                                ' is kept.
                                z33(j1 - 1, n1 - 1, k1 - 1) = CSng(1.0 - z31(j1 - 1, n1 - 1, k1 - 1) - z32(j1 - 1, n1 - 1, k1 - 1))
                                If z33(j1 - 1, n1 - 1, k1 - 1) < 0.0 And z33(j1 - 1, n1 - 1, k1 - 1) >= (-0.01) Then z33(j1 - 1, n1 - 1, k1 - 1) = 0.0F
                            Next j1
                        Next n1
                    Next k1

                Else
                    ' Without SWAT only SOIL is written, since qswat stays False.
                    qsoil = True
                    ReDim z33(nIsize - 1, nJsize - 1, nKsize - 1)
                    For k1 = 1 To nKsize
                        For n1 = 1 To nJsize
                            For j1 = 1 To nIsize
                                z33(j1 - 1, n1 - 1, k1 - 1) = CSng(1.0 - z31(j1 - 1, n1 - 1, k1 - 1))
                                If z33(j1 - 1, n1 - 1, k1 - 1) < 0.0 And z33(j1 - 1, n1 - 1, k1 - 1) >= (-0.01) Then z33(j1 - 1, n1 - 1, k1 - 1) = 0.0F
                            Next j1
                        Next n1
                    Next k1
                End If
            End If
        ElseIf (qSWAT_G) Then
            ' Without SGAS, SWAT or SOIL is written only when given and read; SOIL is read
            ' straight into z33.
            qswat = True
            zKeyword2 = "SWAT"
            Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, 0.0F, z32, qDone)
            Call getKeywordArray("SWAT", zGrid, 6, i1, True, z32, qtense1, qDone)
            If (Not qtense1) Then
                qswat = False
            End If
        ElseIf (qSOIL_G) Then
            qsoil = True
            zKeyword2 = "SWAT"
            Call allocate3DSingleArray(nIsize, nJsize, nKsize, True, 0.0F, z33, qDone)
            Call getKeywordArray("SOIL", zGrid, 6, i1, True, z33, qtense1, qDone)
            If (Not qtense1) Then
                qsoil = False
            End If
        End If
        ' All writes come after the reads, so SOIL derived from SGAS and SWAT is written together
        ' with SWAT.
        If (qswat) Then
            zKeyword2 = "SWAT"
            If zGrid = "GLOBAL" Then
                Call TranslateKeywordArray(zKeyword2, zGrid, 6, i1, z32, qcopy, qPres, qDone)
            Else
                Call TranslateRefinedArray(zKeyword2, zGrid, 6, z32, qDone)
            End If
        End If
        If (qsoil) Then
            zKeyword2 = "SOIL"
            If zGrid = "GLOBAL" Then
                Call TranslateKeywordArray(zKeyword2, zGrid, 6, i1, z33, qcopy, qPres, qDone)
            Else
                Call TranslateRefinedArray(zKeyword2, zGrid, 6, z33, qDone)
            End If
        End If
        ' Region keywords are translated only with the global grid, not once per refinement.
        If zGrid = "GLOBAL" Then
            Call TransLateEclipseKeyPVTEQLNUM(qDone)
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipsekeysSOLUTION", qDone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Worker for the RS array. For each cell of its range it takes the cell's PVT region from
    ''' PVTNUM_G and looks up the cell's RS in column 1 of that region's oil table (PVCO, or
    ''' saturated PVTO, mapped with the PBT rules). It overwrites pRS with the table's column 2 at
    ''' that RS, converted as a pressure. param holds six inclusive 1-based bounds: iStart, iEnd,
    ''' jStart, jEnd, kStart, kEnd. All other variables are local, so threads share only pRS,
    ''' PVTNUM_G, zGrid_R and the tables they read.
    ''' </summary>
    Public Sub ProcessRsArray(param As Object)
        Dim iBase() As Integer = CType(param, Integer())
        Dim ppp1(0) As Double
        Dim i3, j1, k As Integer
        Dim iStart As Integer = iBase(0)
        Dim iEnd As Integer = iBase(1)
        Dim jStart As Integer = iBase(2)
        Dim jEnd As Integer = iBase(3)
        Dim kStart As Integer = iBase(4)
        Dim kEnd As Integer = iBase(5)
        Dim iLocation(2), iLocation2(2), row(2) As Integer
        Dim ppp4(0), iNotIncol(0) As Integer
        Dim n1 As Integer
        Dim iKey As Integer
        Dim nnn, INUM As Integer
        Dim ncolData2, ncolData2_gor, ncolData2_Num As Integer
        Dim iNumRows As Integer
        Dim ppp5, ppp6 As Integer
        Dim qok As Boolean
        Dim qcopy As Boolean = False
        Dim qPres As Boolean = False
        Dim qSame As Boolean = False
        Dim rssat, rssat2, z10 As Double
        Dim p02(1), z24(1), z3(0) As Double
        Dim zPVTO(,) As String = New String(0, 0) {}
        Dim zPVCO(,) As String = New String(0, 0) {}
        Dim zPVTONew(,) As String = New String(0, 0) {}

        qok = False
        On Error GoTo ErrorHandler
        For k = kStart To kEnd
            For j1 = jStart To jEnd
                For i3 = iStart To iEnd
                    ' A refined cell is mapped to its global location to read its region, because
                    ' PVTNUM_G has the global size.
                    If (zGrid_R = "GLOBAL") Then
                        n1 = CInt(PVTNUM_G(i3 - 1, j1 - 1, k - 1))
                    Else
                        iLocation(0) = i3
                        iLocation(1) = j1
                        iLocation(2) = k
                        TransLateEclipseLGRLocation(zGrid_R, iLocation, iLocation2, row)
                        n1 = CInt(PVTNUM_G(iLocation2(0) - 1, iLocation2(1) - 1, iLocation2(2) - 1))
                    End If
                    ' Cache: when this cell has the previous cell's region and the same RS as the
                    ' last looked-up value, the lookup is skipped and rssat2 from that lookup is
                    ' written again. iKey and rssat start at 0.
                    If n1 = iKey Then
                        If (pRS(i3 - 1, j1 - 1, k - 1) = rssat) Then qSame = True
                    End If
                    If (pRS(i3 - 1, j1 - 1, k - 1) = 169.743F) Then
                        pRS(i3 - 1, j1 - 1, k - 1) = CSng(169.743)
                    End If
                    If (Not qSame) Then
                        If qPVCO_G Then
                            nnn = 0
                            INUM = 0
                            Call getEclipseTable(iPVCOKey_G, n1, 1, True, iPVCO_AG, zEclipse_AG, nnn, INUM, zPVCO, ncolData2, ncolData2_gor, ncolData2_Num, qcopy, qPres)
                            getTableRules("PVCO", "PBT", iNotIncol, ppp4, INUM, qPres)
                        ElseIf qPVTO_G Then
                            nnn = 0
                            INUM = 0
                            Call getEclipseTable(iPVTOKey_G, n1, 2, True, iPVTO_AG, zEclipse_AG, nnn, INUM, zPVTONew, ncolData2, ncolData2_gor, ncolData2_Num, qcopy, qPres)
                            getTableRules("PVTO", "PBT", iNotIncol, ppp4, INUM, qPres)
                            processExtendedEclipseTable(zPVTONew, zPVCO, zPVTO, qPres)
                        End If
                        iNumRows = UBound(zPVCO, 2) + 1
                        Dim zPPP(1, iNumRows - 1) As String

                        upDateTableColumns(iNotIncol, zPVCO, ppp4, zPPP, qPres)
                        SortTable(1, zPPP, qPres)
                        Call getTableColumnValues(zPPP, 1, ppp1, qPres)
                        Call getTableColumnValues(zPPP, 2, z3, qPres)
                        Call findStraddlePoints(pRS(i3 - 1, j1 - 1, k - 1), ppp1, ppp5, ppp6, qPres)
                        ' rssat keeps the original RS rather than the converted result, so the
                        ' cache compares input values even after pRS has been overwritten.
                        rssat = pRS(i3 - 1, j1 - 1, k - 1)
                        p02(0) = ppp1(ppp5 - 1)
                        p02(1) = ppp1(ppp6 - 1)
                        z24(0) = z3(ppp5 - 1)
                        z24(1) = z3(ppp6 - 1)
                        ' Exact hits on a straddle value take the table value; otherwise
                        ' PolyInterpolate works between the two rows.
                        If (rssat = p02(0)) Then
                            rssat2 = z24(0)
                        ElseIf (rssat = p02(1)) Then
                            rssat2 = z24(1)
                        Else
                            PolyInterpolate(p02, z24, rssat, rssat2, z10, qPres)
                        End If
                        ' A negative result is replaced by a fixed value per unit system (14.7 in
                        ' FIELD, 1.013 in METRIC, else 1.0) before conversion.
                        If (rssat2 < 0) Then
                            If zUnits_G = "FIELD" Then
                                rssat2 = 14.7
                            ElseIf zUnits_G = "METRIC" Then
                                rssat2 = 1.013
                            Else
                                rssat2 = 1.0
                            End If
                        End If
                        rssat2 = convertValue("PRES", "", zUnits_G, rssat2)
                    End If
                    ' Each thread writes only cells of its own first-index range, so threads never
                    ' write the same cell.
                    pRS(i3 - 1, j1 - 1, k - 1) = CSng(rssat2)
                    iKey = n1
                    qSame = False
                Next i3
            Next j1
        Next k
        qok = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - ProcessRsArray", qPres)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Runs the SOLUTION translation in a fixed order. DENSITY and PVT come first; under API
    ''' tracking processEclipseKeysPVT fills zPVO_G, which processEclipseAPIRSVDTable reads. Next
    ''' come either EQUIL or the explicit arrays for the global grid followed by each refinement in
    ''' zRefineList. RSCONSTT is translated only when RSCONST is not set, and APIVD last. Each
    ''' call's status lands in q and is not checked, so qOK is True whenever no error was raised.
    ''' </summary>
    Public Sub postProcessSOLUTION(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim q As Boolean
        Dim k As Integer
        Call setPVTEQLArray(q)
        Call processEclipseKeysDENSITY(qComments, nTrans, nTransKey, q)
        Call processEclipseKeysPVT(qComments, nTrans, nTransKey, q)
        Call processEclipseKeysAQUIFERS(qComments, nTrans, nTransKey, q)
        Call TransLateEclipseKeysPOLYMER(qComments, nTrans, nTransKey, q)
        If (qEQUIL_G) Then
            Call processEclipseKeyEQUIL(qComments, nTrans, nTransKey, q)
        Else
            Call processEclipseKeysSOLUTION("GLOBAL", qComments, nTrans, nTransKey, q)
            ' Refinements follow the global grid; only the GLOBAL call writes the leading lines,
            ' PRVD and the region keywords.
            If (nRefineList > 0) Then
                For k = 1 To nRefineList
                    Call processEclipseKeysSOLUTION(zRefineList(k - 1), qComments, nTrans, nTransKey, q)
                Next k
            End If
        End If
        If qRSCONSTT_G Then
            If Not qRSCONST_G Then
                Call TranslateEclipseKeyRSCONSTT(q)
            End If
        End If
        If (qAPIVD_G) Then
            Call TransLateEclipseKeyAPIVD(qComments, nTrans, nTransKey, q)
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - postprocessSOLUTION", q)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' True for the seven keys SWAT, SGAS, SOIL, PRESSURE, PBUB, RS and COPY, each compared with =
    ''' against zKey; False for any other.
    ''' </summary>
    Public Function checkifSOLUTIONArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = False
        If zKey = "SWAT" Then
            q = True
        ElseIf zKey = "SGAS" Then
            q = True
        ElseIf zKey = "SOIL" Then
            q = True
        ElseIf zKey = "PRESSURE" Then
            q = True
        ElseIf zKey = "PBUB" Then
            q = True
        ElseIf zKey = "RS" Then
            q = True
        ElseIf zKey = "COPY" Then
            q = True
        End If
        checkifSOLUTIONArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - checkifSOLUTIONArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Writes the IMEX *PB keyword from reference pressures per equilibration region, and only for
    ''' decks that are not E300. With EQLNUM and more than one region, every cell gets the RefPres
    ''' of its region and the array is written with *ALL; otherwise a single constant RefPres(0) is
    ''' written with *CON.
    ''' </summary>
    Public Sub createPBArray(ByRef RefPres() As Double, ByRef qOK As Boolean)
        Dim k As Integer
        Dim nToken As Integer
        Dim nIsize, njsize, nksize, i1, j1, k1, n1 As Integer
        Dim z31() As Single
        Dim qset As Boolean
        Dim z32(,,) As Single
        Dim zToken As String
        qOK = False
        On Error GoTo ErrorHandler
        zToken = ""
        ReDim z32(0, 0, 0)
        ReDim z31(0)
        nIsize = nDivix_G
        njsize = nDiviy_G
        nksize = nDiviz_G
        If (Not qE300_G) Then
            If (qEQLNUM_G And (NTEQUL_G > 1)) Then
                Call allocate3DSingleArray(nDivix_G, nDiviy_G, nDiviz_G, True, -99999.0F, z32, qset)
                For k1 = 1 To nksize
                    For j1 = 1 To njsize
                        For i1 = 1 To nIsize
                            ' Region n1 picks RefPres(n1 - 1), and a cell with region 0 or less
                            ' takes the first value. Example: region 3 gives RefPres(2).
                            n1 = sEQLNUM_AG(i1 - 1, j1 - 1, k1 - 1)
                            If n1 > 0 Then
                                z32(i1 - 1, j1 - 1, k1 - 1) = CSng(RefPres(n1 - 1))
                            Else
                                z32(i1 - 1, j1 - 1, k1 - 1) = CSng(RefPres(0))
                            End If
                        Next i1
                    Next j1
                Next k1
                zToken = "*PB *ALL"
                Call TransLateToken(0, 0, 0, zToken, "", 0, " ", 5, nToken, k, qset)
                ' The 3-D array is flattened into z31 and written with its element count.
                Call put3DSingleArray(z32, z31, qset)
                Call TransLateArray(z31, UBound(z31) + 1, 5, qset)
            Else
                ' RefPres(0).ToString() formats with the culture of the calling thread.
                zToken = "*PB *CON " & RefPres(0).ToString()
                Call TransLateToken(0, 0, 0, zToken, "", 0, " ", 5, nToken, k, qset)
            End If
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - createPBArray", qset)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Dew-point counterpart of createPBArray: *PDEW per cell from each cell's equilibration
    ''' region, or a single *CON value. Unlike *PB, it is written for E300 decks too.
    ''' </summary>
    Public Sub createPDewArray(ByRef RefPres() As Double, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim nToken As Integer
        Dim k As Integer
        Dim nIsize, njsize, nksize, n1, i1, j1, k1 As Integer
        Dim z32(,,) As Single
        Dim zToken As String
        Dim z31() As Single
        Dim qset As Boolean

        zToken = ""
        ReDim z32(0, 0, 0)
        ReDim z31(0)
        nIsize = nDivix_G
        njsize = nDiviy_G
        nksize = nDiviz_G
        If (qEQLNUM_G And (NTEQUL_G > 1)) Then
            Call allocate3DSingleArray(nDivix_G, nDiviy_G, nDiviz_G, True, -99999.0F, z32, qset)
            For k1 = 1 To nksize
                For j1 = 1 To njsize
                    For i1 = 1 To nIsize
                        n1 = sEQLNUM_AG(i1 - 1, j1 - 1, k1 - 1)
                        If n1 > 0 Then
                            z32(i1 - 1, j1 - 1, k1 - 1) = CSng(RefPres(n1 - 1))
                        Else
                            z32(i1 - 1, j1 - 1, k1 - 1) = CSng(RefPres(0))
                        End If
                    Next i1
                Next j1
            Next k1
            zToken = "*PDEW *ALL"
            Call TransLateToken(0, 0, 0, zToken, "", 0, " ", 5, nToken, k, qset)
            Call put3DSingleArray(z32, z31, qset)
            Call TransLateArray(z31, UBound(z31) + 1, 5, qset)
        Else
            zToken = "*PDEW *CON " & RefPres(0).ToString()
            Call TransLateToken(0, 0, 0, zToken, "", 0, " ", 5, nToken, k, qset)
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - createPDewArray", qset)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Writes the PLYVISC table of region nRegn (polymer concentration, water viscosity multiplier)
    ''' as the IMEX mixing table. Only region 1 is translated, as the caller tells the user.
    ''' </summary>
    Public Sub processEclipsePLYVISCTable(ByRef nRegn As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim zPLY(,) As String = New String(0, 0) {}
        Dim qDone As Boolean
        ' Any other region writes nothing but still returns qOK True.
        If nRegn = 1 Then
            If readTable(iPLYVISCKey_G, nRegn, iPLYVISC_AG, zPLY) Then
                writePolymerTable("PMIX *TABLE", zPLY)
            End If
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipsePLYVISCTable", qDone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Writes the PLYROCK record of region nRegn as one row of the IMEX polymer rock table:
    ''' permeability 1 (one row applies to all), accessible pore volume (1 - dead pore space),
    ''' residual resistance factor, maximum adsorption and residual adsorption (the maximum when
    ''' the adsorption index is 2, no desorption; else 0). Adsorption is per mass of rock, turned
    ''' into per volume with the rock density, which is kept in Rock_Density for PLYADS. Only
    ''' region 1 is translated, as the caller tells the user; a region past the recorded tables
    ''' writes nothing.
    ''' </summary>
    Public Sub processEclipsePLYROCKTable(ByRef nRegn As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim zPLY(,) As String = New String(0, 0) {}
        Dim qDone As Boolean
        Dim dMaxAds As Double
        If nRegn = 1 Then
            If readTable(iPLYROCKKey_G, nRegn, iPLYROCK_AG, zPLY) Then
                ' Columns of the PLYROCK row as used here: 0 dead pore space, 1 residual
                ' resistance factor, 2 rock density, 3 adsorption index, 4 maximum adsorption.
                ' Rock_Density is module-level; if this table is absent, PLYADS multiplies by
                ' whatever value it already holds.
                Rock_Density = Val(zPLY(2, 0))
                dMaxAds = Val(zPLY(4, 0)) * Rock_Density
                Dim zRow(4, 0) As String
                zRow(0, 0) = "1"
                ' Example: dead pore space 0.15 gives 0.85, and maximum adsorption 0.0001 with
                ' density 2600 gives 0.26.
                zRow(1, 0) = (1 - Val(zPLY(0, 0))).ToString()
                zRow(2, 0) = zPLY(1, 0)
                zRow(3, 0) = dMaxAds.ToString()
                ' Index 2 repeats the maximum as residual adsorption; any other value gives 0.
                zRow(4, 0) = If(Val(zPLY(3, 0)) = 2, dMaxAds, 0).ToString()
                writePolymerTable("PPERM", zRow)
            End If
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipsePLYROCKTable", qDone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Writes the PLYADS table of region nRegn (polymer concentration, adsorbed polymer per mass of
    ''' rock) as the IMEX adsorption table, adsorption per volume through the rock density that
    ''' PLYROCK set. Only region 1 is translated, as the caller tells the user.
    ''' </summary>
    Public Sub processEclipsePLYADSTable(ByRef nRegn As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim zPLY(,) As String = New String(0, 0) {}
        Dim dAds() As Double = New Double(0) {}
        Dim qDone As Boolean
        If nRegn = 1 Then
            If readTable(iPLYADSKey_G, nRegn, iPLYADS_AG, zPLY) Then
                ' Only column 2, the adsorption, is scaled in place by Rock_Density; column 1, the
                ' concentration, is written as read.
                getTableColumnValues(zPLY, 2, dAds, qDone)
                For i As Integer = 0 To dAds.Length - 1
                    dAds(i) = dAds(i) * Rock_Density
                Next i
                putTableColumnValues(dAds, 2, zPLY, qDone)
                writePolymerTable("PADSORP", zPLY)
            End If
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipsePLYADSTable", qDone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Writes the IMEX table name, then the table, in the section the name belongs to.
    ''' </summary>
    Private Sub writePolymerTable(ByVal zName As String, ByRef zTable(,) As String)
        Dim IMEXSect As Integer
        Dim qDone As Boolean
        ' TransLateTableName returns the section the name belongs to; the table is then written
        ' with its row count from the second dimension and its column count from the first.
        TransLateTableName(zName, IMEXSect, qDone)
        TransLateTable(zTable, UBound(zTable, 2) + 1, UBound(zTable, 1) + 1, IMEXSect, qDone)
    End Sub

    ''' <summary>
    ''' Translates a recorded DENSITY or GRAVITY; with API tracking through the API path, which fills
    ''' what the later API tables read.
    ''' </summary>
    Public Sub processEclipseKeysDENSITY(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim q As Boolean
        Dim zKey As String = ""
        Dim iPos As Integer
        ' DENSITY wins when both are recorded; with neither, nothing is written and qOK is still
        ' True.
        If qDENSITY_G Then
            zKey = "DENSITY" : iPos = iDENSITYKey_G
        ElseIf qGRAVITY_G Then
            zKey = "GRAVITY" : iPos = iGRAVITYKey_G
        End If
        If zKey <> "" Then
            If QAPITRACK_G Then
                Call TransLateEclipseKeysAPIDENSITY(qComments, zKey, iPos, nTrans, nTransKey, q)
            Else
                Call TransLateEclipseKeysDENSITY(qComments, zKey, iPos, nTrans, nTransKey, q)
            End If
        End If
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipseKeysDENSITY", q)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' The same key set as checkifSOLUTIONArray, without COPY.
    ''' </summary>
    Public Function checkIfDualPoroSOLUTIONArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = False
        If zKey = "PBUB" Then
            q = True
        ElseIf zKey = "RS" Then
            q = True
        ElseIf zKey = "PRESSURE" Then
            q = True
        ElseIf zKey = "SGAS" Then
            q = True
        ElseIf zKey = "SWAT" Then
            q = True
        ElseIf zKey = "SOIL" Then
            q = True
        End If
        checkIfDualPoroSOLUTIONArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - checkifDualPoroSOLUTIONArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Returns False for any zKey.
    ''' </summary>
    Public Function checkifSOLUTIONSpecialArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = False
        checkifSOLUTIONSpecialArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Solutionprocessor - checkifSOLUTIONSpecialArray", q)
        Resume ExitPoint
    End Function
    ''' <summary>
    ''' Splits an extended PVTO or PVTG table, as getEclipseTable type 2 returns it (each record's
    ''' first row full, its undersaturated rows following with column 1 empty), into the saturated
    ''' table (one row per record, columns in input order) and the undersaturated rows with column 1
    ''' filled down from their record. Only locals are used: it runs on worker threads.
    ''' </summary>
    Public Sub processExtendedEclipseTable(ByRef zExt(,) As String, ByRef zSat(,) As String, ByRef zOther(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        ' Columns are the first dimension and rows the second, as in the tables from
        ' getEclipseTable.
        Dim nCols As Integer = UBound(zExt, 1) + 1
        Dim nRows As Integer = UBound(zExt, 2) + 1
        Dim nSat As Integer = 0
        Dim r, c, iSat, iUnder As Integer
        Dim zLead As String = ""
        Dim qDone As Boolean
        ' The first pass counts the rows whose first column is not empty, to size both outputs.
        ' Example: first-column values 10, empty, empty, 20, empty give two saturated and three
        ' undersaturated rows.
        For r = 0 To nRows - 1
            If Not String.IsNullOrEmpty(zExt(0, r)) Then nSat = nSat + 1
        Next r
        Dim zS(nCols - 1, nSat - 1) As String
        Dim zU(nCols - 1, nRows - nSat - 1) As String
        For r = 0 To nRows - 1
            If Not String.IsNullOrEmpty(zExt(0, r)) Then
                zLead = zExt(0, r)
                For c = 0 To nCols - 1
                    zS(c, iSat) = zExt(c, r)
                Next c
                iSat = iSat + 1
            Else
                For c = 0 To nCols - 1
                    zU(c, iUnder) = zExt(c, r)
                Next c
                ' The empty column 1 is filled with the last full row's lead value, so in the
                ' example the undersaturated rows get 10, 10 and 20. Rows before any full row get
                ' an empty lead.
                zU(0, iUnder) = zLead
                iUnder = iUnder + 1
            End If
        Next r
        ' The outputs are assigned only after both arrays are complete, so on an error zSat and
        ' zOther keep what the caller passed.
        zSat = zS
        zOther = zU
        qOK = True
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processExtendedEclipseTable", qDone)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Builds the IMEX fluid tables of every PVT region and writes them. Oil comes from PVTO, PVCO,
    ''' PVDO or PVCDO, gas from PVDG, PVZG or PVTG; both are resampled onto one pressure column and
    ''' mapped with getTableRules into *PVTVO (PVTO with PVTG), *PVTG (gas and water only) or *PVT,
    ''' then converted with validateTable. The undersaturated branches of PVTO and PVTG give the
    ''' *BOT/*VOT and *BGUST/*VGUST tables, and PVCO's compressibility the *COT table. With API
    ''' tracking the oil tables are also kept in zPVO_G, in PVCO order, and the tables are written by
    ''' TransLateAPITABLES.
    ''' </summary>
    Public Sub processEclipseKeysPVT(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim q As Boolean
        Dim iHead As Integer
        Dim zTables() As String = New String(0) {}
        Dim zGasTables() As String = New String(0) {}
        Dim zSaltTables() As String = New String(0) {}
        Dim iPVT(,) As Integer = New Integer(6, 0) {}
        Dim iGas(,) As Integer = New Integer(6, 0) {}
        Dim iCOT(,) As Integer = New Integer(6, 0) {}
        Dim iBOT(,) As Integer = New Integer(6, 0) {}
        Dim iVOT(,) As Integer = New Integer(6, 0) {}
        Dim iBGUST(,) As Integer = New Integer(6, 0) {}
        Dim iVGUST(,) As Integer = New Integer(6, 0) {}
        Dim iPVTWSALT(,) As Integer = New Integer(6, 0) {}
        Dim zOil(,) As String = New String(0, 0) {}
        Dim zOilUnder(,) As String = New String(0, 0) {}
        Dim zGas(,) As String = New String(0, 0) {}
        Dim zGasUnder(,) As String = New String(0, 0) {}
        ' When several flags are set, the keywords are chosen by fixed precedence: PVTO, PVCO,
        ' PVDO, PVCDO for oil and PVDG, PVZG, PVTG for gas.
        Dim zOilKey As String = If(qPVTO_G, "PVTO", If(qPVCO_G, "PVCO", If(qPVDO_G, "PVDO", If(qPVCDO_G, "PVCDO", ""))))
        Dim zGasKey As String = If(qPVDG_G, "PVDG", If(qPVZG_G, "PVZG", If(qPVTG_G, "PVTG", "")))
        ' PVTO has RS first and pressure second, so its pressure column is 2; the other keywords
        ' here take column 1.
        Dim iOilPres As Integer = If(zOilKey = "PVTO", 2, 1)
        Dim zName As String = "PVT"
        ' zName picks the IMEX table: PVTVO for PVTO with PVTG, PVTG when QPHASE_AG(0) is False
        ' and gas comes from PVDG or PVZG, otherwise PVT. Under PVTG no oil table is read.
        If qPVTO_G And qPVTG_G Then
            zName = "PVTVO"
        ElseIf Not QPHASE_AG(0) And (qPVDG_G Or qPVZG_G) Then
            zName = "PVTG"
        End If
        ' The table counters are module-level and reset here, so the translate calls after the
        ' loop see only this run's tables.
        nCOT_G = 0 : nBOT_G = 0 : nVOT_G = 0 : nBGUST_G = 0 : nVGUST_G = 0
        If QAPITRACK_G Then
            ReDim zPVO_G(0)
            ReDim iPVO_G(6, 0)
        End If

        ' Each PVT region is built and stored separately; all stored tables are written together
        ' after the loop.
        For n As Integer = 1 To NTPVT_G
            Dim qHaveOil As Boolean = zOilKey <> "" And zName <> "PVTG"
            Dim qHaveGas As Boolean = zGasKey <> ""
            ' readFluidTable returns False when the keyword has no table for this region; that
            ' side is then left out for the region.
            If qHaveOil Then qHaveOil = readFluidTable(zOilKey, n, zOil, zOilUnder)
            If qHaveGas Then qHaveGas = readFluidTable(zGasKey, n, zGas, zGasUnder)
            ' A PVTO or PVTG record needs all four columns; a short first row narrows the table.
            For Each zKey As String In New String() {"PVTO", "PVTG"}
                If (qHaveOil And zOilKey = zKey AndAlso UBound(zOil, 1) < 3) Or (qHaveGas And zGasKey = zKey AndAlso UBound(zGas, 1) < 3) Then
                    DataImporterDebug("DEBUG", "ERROR: " & zKey & " table " & n & " has a record with fewer than four columns, so PVT region " & n & " is not translated.", q)
                    qHaveOil = False : qHaveGas = False
                End If
            Next

            ' One pressure column: every oil and gas pressure, ascending.
            Dim pressures As New SortedSet(Of Double)
            If qHaveOil Then addColumn(pressures, zOil, iOilPres)
            If qHaveGas Then addColumn(pressures, zGas, 1)
            ' A region with neither oil nor gas, or with a short record, gets no table.
            If pressures.Count = 0 Then Continue For
            Dim dP() As Double = pressures.ToArray()
            ' Output width: 3 columns for PVTG, 7 for PVTVO or when oil comes from PVCO or PVCDO,
            ' else 6. Column 1 holds the merged pressures, and the oil and gas maps fill the other
            ' columns.
            Dim nCols As Integer = If(zName = "PVTG", 3, If(zName = "PVTVO" Or zOilKey = "PVCO" Or zOilKey = "PVCDO", 7, 6))
            Dim zOut(nCols - 1, dP.Length - 1) As String
            putTableColumnValues(dP, 1, zOut, q)
            ' Each side is resampled onto dP before mapping, so both share the same rows. Example:
            ' oil pressures 1000 and 2000 with gas pressures 1500 and 2000 give rows at 1000, 1500
            ' and 2000.
            If qHaveOil Then mapFluidTable(zOilKey, zName, iOilPres, dP, zOil, zOut)
            If qHaveGas Then mapFluidTable(zGasKey, zName, 1, dP, zGas, zOut)

            If QAPITRACK_G And qHaveOil Then
                ' The oil table in PVCO column order (P, Rs, Bo, viscosity), as the API readers take
                ' it, and converted for the *APIGRAD table.
                Dim zPVCO(3, UBound(zOil, 2)) As String
                Dim zAPIGRAD(3, UBound(zOil, 2)) As String
                For r As Integer = 0 To UBound(zOil, 2)
                    For c As Integer = 0 To 3
                        ' For PVTO the first two columns swap (c = 0 reads column 1, c = 1 reads
                        ' column 0), giving pressure then RS; other keys are copied as they are.
                        zPVCO(c, r) = zOil(If(zOilKey = "PVTO" And c < 2, 1 - c, c), r)
                        zAPIGRAD(c, r) = zPVCO(c, r)
                    Next c
                    ' Only the APIGRAD copy is converted to output units; zPVCO keeps deck units
                    ' for the readers of zPVO_G.
                    zAPIGRAD(0, r) = convertValue("PRES", "", zUnits_G, Val(zPVCO(0, r))).ToString()
                    zAPIGRAD(1, r) = convertValue("GOR", "", zUnits_G, Val(zPVCO(1, r))).ToString()
                Next r
                ' Both stores use the region number n as the table number.
                storeTableData("PVCO", zPVCO, n, n, iHead, iPVO_G, zPVO_G, q)
                storeTableData("APIGRAD", zAPIGRAD, n, n, iHead, iPVT, zTables, q)
            End If
            validateTable(zName, zOut, q)
            ' Under API tracking the main table goes to zGasTables, leaving zTables for APIGRAD,
            ' the undersaturated and the COT tables.
            If QAPITRACK_G Then
                storeTableData(zName, zOut, n, n, iHead, iGas, zGasTables, q)
            Else
                storeTableData(zName, zOut, n, n, iHead, iPVT, zTables, q)
            End If

            ' Undersaturated branches: one table per saturated record that has one.
            If qHaveOil And zOilKey = "PVTO" Then
                ' BOT and VOT pair the converted pressure (column 2) with column 3 and column 4
                ' respectively, one table for each PVTO record that has undersaturated rows.
                storeUndersaturated("BOT", zOil, zOilUnder, 2, True, 3, n, nBOT_G, iBOT, zTables)
                storeUndersaturated("VOT", zOil, zOilUnder, 2, True, 4, n, nVOT_G, iVOT, zTables)
            ElseIf qHaveOil And zOilKey = "PVCO" Then
                ' Column 5 of PVCO (index 4) is given per unit pressure, so it is divided by the
                ' conversion of 1.0: with a factor of 10, a value of 1e-5 becomes 1e-6.
                Dim zCOT(1, UBound(zOil, 2)) As String
                For r As Integer = 0 To UBound(zOil, 2)
                    zCOT(0, r) = convertValue("PRES", "", zUnits_G, Val(zOil(0, r))).ToString()
                    zCOT(1, r) = (Val(zOil(4, r)) / convertValue("PRES", "", zUnits_G, 1.0)).ToString()
                Next r
                ' COT tables are numbered by their own counter; the region is passed separately.
                nCOT_G = nCOT_G + 1
                storeTableData("COT", zCOT, nCOT_G, n, iHead, iCOT, zTables, q)
            End If
            If qHaveGas And zGasKey = "PVTG" Then
                ' For PVTG, column 2 is used as read, without pressure conversion.
                storeUndersaturated("BGUST", zGas, zGasUnder, 2, False, 3, n, nBGUST_G, iBGUST, zTables)
                storeUndersaturated("VGUST", zGas, zGasUnder, 2, False, 4, n, nVGUST_G, iVGUST, zTables)
            End If
        Next n

        If qPVTWSALT_G Then
            If QAPITRACK_G Then
                ' With API tracking the salt tables go into their own store, zSaltTables.
                extractTableData(iPVTWSALTKey_G, 1, True, iPVTWSALT_AG, iHead, iPVTWSALT, zSaltTables, q)
                ' The first record of each table: reference pressure and salt concentration. IMEX
                ' takes the pressure as *REFPW; the concentration is kept as a comment.
                ReDim zRefPressue(NTPVT_G - 1)
                ReDim zRefConcentration(NTPVT_G - 1)
                For n As Integer = 1 To NTPVT_G
                    Dim zSalt(,) As String = New String(0, 0) {}
                    If readTable(iPVTWSALTKey_G, n, iPVTWSALT_AG, zSalt) Then
                        ' Regions without a PVTWSALT table keep Nothing in both arrays.
                        zRefPressue(n - 1) = "*REFPW " & convertValue("PRES", "", zUnits_G, Val(zSalt(0, 0))).ToString()
                        zRefConcentration(n - 1) = "** reference salt concentration " & zSalt(1, 0)
                    End If
                Next n
            Else
                ' Without tracking, the salt tables share zTables and are referenced through
                ' iPVTWSALT.
                extractTableData(iPVTWSALTKey_G, 1, True, iPVTWSALT_AG, iHead, iPVTWSALT, zTables, q)
            End If
        End If

        If QAPITRACK_G Then
            Call TransLateAPITABLES(qComments, iPVT, iGas, qPVTW_G, iPVTWKey_G, qPVTWSALT_G, iPVTWSALT, zTables, zTables,
                                    nBOT_G > 0, iBOT, nVOT_G > 0, iVOT, zGasTables, zSaltTables, nTrans, nTransKey, q)
        Else
            ' The three table flags are tests on zName, so exactly one of *PVTVO, *PVTG and *PVT
            ' is set, and all three share iPVT.
            Call TransLatePVTTABLES(qComments, zName = "PVTVO", iPVT, zName = "PVTG", iPVT, zName = "PVT", iPVT,
                                    nCOT_G > 0, iCOT, nBOT_G > 0, iBOT, nVOT_G > 0, iVOT, nBGUST_G > 0, iBGUST, nVGUST_G > 0, iVGUST,
                                    qPVTW_G, iPVTWKey_G, qPVTWSALT_G, iPVTWSALT, zTables, nTrans, nTransKey, q)
        End If

        ' qOK reflects only the final translate call, because each earlier call overwrites q.
        qOK = q
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in SolutionProcessor - processEclipseKeysPVT", q)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Table n of a fluid keyword; PVTO and PVTG are split into their saturated table and their
    ''' undersaturated rows. False when the deck holds no such table.
    ''' </summary>
    Private Function readFluidTable(ByVal zKey As String, ByVal n As Integer, ByRef zSat(,) As String, ByRef zUnder(,) As String) As Boolean
        Dim zExt(,) As String = New String(0, 0) {}
        Dim ncolumn, ncolumn_gor, ncolumn_Num, INUM, ipos As Integer
        Dim qkeyword As Boolean = False
        Dim q As Boolean
        Select Case zKey
            Case "PVTO"
                getEclipseTable(iPVTOKey_G, n, 2, True, iPVTO_AG, zEclipse_AG, INUM, ipos, zExt, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, q)
                ' For PVTO and PVTG the result is the read status, replaced by the split's status
                ' when the read succeeded; zUnder is set only for these two keys.
                If q Then processExtendedEclipseTable(zExt, zSat, zUnder, q)
                Return q
            Case "PVTG"
                getEclipseTable(iPVTGKey_G, n, 2, True, iPVTG_AG, zEclipse_AG, INUM, ipos, zExt, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, q)
                If q Then processExtendedEclipseTable(zExt, zSat, zUnder, q)
                Return q
            Case "PVCO" : Return readTable(iPVCOKey_G, n, iPVCO_AG, zSat)
            Case "PVDO" : Return readTable(iPVDOKey_G, n, iPVDO_AG, zSat)
            Case "PVCDO" : Return readTable(iPVCDOKey_G, n, iPVCDO_AG, zSat)
            Case "PVDG" : Return readTable(iPVDGKey_G, n, iPVDG_AG, zSat)
            Case "PVZG" : Return readTable(iPVZGKey_G, n, iPVZG_AG, zSat)
        End Select
        ' An unknown key returns False and leaves both outputs unchanged.
        Return False
    End Function

    Private Sub addColumn(ByVal values As SortedSet(Of Double), ByRef zTable(,) As String, ByVal iCol As Integer)
        ' Each cell of column iCol (1-based) is parsed with Val and added; the sorted set drops
        ' repeats and keeps ascending order.
        For r As Integer = 0 To UBound(zTable, 2)
            values.Add(Val(zTable(iCol - 1, r)))
        Next r
    End Sub

    ''' <summary>
    ''' Resamples a fluid table onto the pressure column dP and moves its columns into zOut by the
    ''' getTableRules map of that keyword into the IMEX table zName.
    ''' </summary>
    Private Sub mapFluidTable(ByVal zKey As String, ByVal zName As String, ByVal iPresCol As Integer, ByRef dP() As Double, ByRef zTable(,) As String, ByRef zOut(,) As String)
        Dim iColIn() As Integer = New Integer(0) {}
        Dim iColOut() As Integer = New Integer(0) {}
        Dim nRule As Integer
        Dim q As Boolean
        ' The table is cloned so that resampling leaves the caller's zOil or zGas intact for the
        ' undersaturated, PVCO and COT copies made later.
        Dim zCopy(,) As String = CType(zTable.Clone(), String(,))
        reSampleTable(dP, iPresCol, zCopy, zKey, q)
        ' The plain PVT table uses an empty rule name; the others use the IMEX name with a leading
        ' asterisk.
        getTableRules(zKey, If(zName = "PVT", "", "*" & zName), iColIn, iColOut, nRule, q)
        upDateTableColumns(iColIn, zCopy, iColOut, zOut, q)
    End Sub

    ''' <summary>
    ''' Stores, for each saturated record with undersaturated rows, a table of column iXCol (a
    ''' pressure, converted, when qPres) and the value of column iValCol: the saturated point first, then the
    ''' undersaturated rows of that record.
    ''' </summary>
    Private Sub storeUndersaturated(ByVal zName As String, ByRef zSat(,) As String, ByRef zUnder(,) As String, ByVal iXCol As Integer, ByVal qPres As Boolean, ByVal iValCol As Integer,
                                    ByVal nRegion As Integer, ByRef nTables As Integer, ByRef iTab(,) As Integer, ByRef zTables() As String)
        Dim q As Boolean
        Dim iHead As Integer
        For s As Integer = 0 To UBound(zSat, 2)
            Dim rows As New List(Of Integer)
            For u As Integer = 0 To UBound(zUnder, 2)
                ' An undersaturated row belongs to a record when its filled-down first column
                ' equals the record's first column as a string.
                If zUnder(0, u) = zSat(0, s) Then rows.Add(u)
            Next u
            If rows.Count = 0 Then Continue For
            ' The table has rows.Count + 1 rows: the saturated point, then the record's
            ' undersaturated rows in input order. Example: a record with two undersaturated rows
            ' gives three rows.
            Dim zT(1, rows.Count) As String
            ' When qPres is set, the x values are converted as pressures; otherwise they are
            ' copied as read.
            zT(0, 0) = If(qPres, convertValue("PRES", "", zUnits_G, Val(zSat(iXCol - 1, s))).ToString(), zSat(iXCol - 1, s))
            zT(1, 0) = zSat(iValCol - 1, s)
            For k As Integer = 1 To rows.Count
                zT(0, k) = If(qPres, convertValue("PRES", "", zUnits_G, Val(zUnder(iXCol - 1, rows(k - 1)))).ToString(), zUnder(iXCol - 1, rows(k - 1)))
                zT(1, k) = zUnder(iValCol - 1, rows(k - 1))
            Next k
            ' nTables numbers the tables across all regions, and nRegion ties each table to its
            ' PVT region.
            nTables = nTables + 1
            storeTableData(zName, zT, nTables, nRegion, iHead, iTab, zTables, q)
        Next s
    End Sub

End Module
