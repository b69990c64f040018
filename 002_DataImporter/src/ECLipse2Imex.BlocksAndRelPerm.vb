' Derives geometry for single corner-point grid cells and turns several table keywords into IMEX
' records. For geometry, GetCellCoordinate fills a 3x2x2x2 array: a component index (0 = x, 1 = y,
' 2 = z), then the low or high side of the cell in i, j and k. It gets the depths from the stored
' corner data and the x and y values by interpolating along the four pillars. getBlockDimension,
' getBlockThickness and getBlockCV each allocate that array, fill it for one global cell and
' reduce it to a length, a thickness or a volume. The translation routines loop over region or
' table numbers, fetch each ECLIPSE table, and write a header record and the table body through
' TransLateTableName, TransLateTable and TransLateTokenToImex. Every routine catches errors with
' an On Error handler that logs to DataImporterDebug and resumes at its exit, so a failing
' function returns whatever value it had reached, 0 if none.
Option Strict Off
Option Explicit On

Partial Module ECLipse2Imex

    ''' <summary>
    ''' Returns a cell length for zKey "DX" or "DY", or a thickness for "DZ"; any other key leaves
    ''' the result at 0. For DX it takes the four cell edges that run in the i direction and
    ''' averages the high-i minus low-i difference, separately for x and for y. It then returns the
    ''' length of that averaged vector. For example, i=1 corners at x=100 and i=0 corners at x=0
    ''' with y unchanged give dD1=|400-0|/4=100, dD2=0, result 100.
    ''' </summary>
    Public Function getBlockDimension(ByRef zKey As String, ByRef iWell As Integer, ByRef iLoc As Integer, ByRef jLoc As Integer, ByRef kLoc As Integer) As Double

        Dim qOK As Boolean = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean

        Dim dD1 As Double
        Dim dD2 As Double
        Dim dD3 As Double

        Dim zGrid As String

        Dim dCentre(,,,) As Single

        Dim nI As Integer
        Dim nJ As Integer
        Dim nK As Integer
        Dim nGrid As Integer

        zGrid = ""

        ' Bounds must be exactly (2,1,1,1), because GetCellCoordinate leaves the array unfilled
        ' unless its first dimension runs 0..2.
        ReDim dCentre(2, 1, 1, 1)

        nI = NDIVIX_G
        nJ = NDIVIY_G

        ' With QDPORO_G set, the layer count is halved by integer division, matching the halving
        ' in GetCellCoordinate.
        If (QDPORO_G) Then
            nK = NDIVIZ_G \ 2   'integer division
        Else
            nK = NDIVIZ_G
        End If

        zGrid = CStr(vWellData_AG(IS_WellLgrName_CG - 1, iWell - 1))
        For nGrid = 1 To nGrids_G
            If (zGrid = vGrids_AG(IS_GridName_CG - 1, nGrid - 1)) Then Exit For
        Next nGrid
        ' If no grid name matches the well's LGR name, the loop ends with nGrid one past the
        ' count, which falls back to grid 1.
        If (nGrid = (nGrids_G + 1)) Then nGrid = 1

        ' Corners are always requested from the global grid for the given i, j, k.
        Call GetCellCoordinate(iLoc, jLoc, kLoc, "GLOBAL", dCentre)

        If (zKey = "DX") Then
            dD1 = System.Math.Abs(((dCentre(0, 1, 1, 1) + dCentre(0, 1, 0, 1) + dCentre(0, 1, 1, 0) + dCentre(0, 1, 0, 0)) - (dCentre(0, 0, 1, 1) + dCentre(0, 0, 0, 1) + dCentre(0, 0, 1, 0) + dCentre(0, 0, 0, 0))) / 4)
            dD2 = System.Math.Abs(((dCentre(1, 1, 1, 1) + dCentre(1, 1, 0, 1) + dCentre(1, 1, 1, 0) + dCentre(1, 1, 0, 0)) - (dCentre(1, 0, 1, 1) + dCentre(1, 0, 0, 1) + dCentre(1, 0, 1, 0) + dCentre(1, 0, 0, 0))) / 4)
            ' Only x and y enter the length, so a change in depth along the cell does not lengthen
            ' DX or DY.
            getBlockDimension = System.Math.Sqrt((dD1 ^ 2) + (dD2 ^ 2))
        ElseIf (zKey = "DY") Then
            ' DY pairs the low-j corners against the high-j corners; Abs makes the order of
            ' subtraction irrelevant.
            dD1 = System.Math.Abs(((dCentre(0, 0, 0, 1) + dCentre(0, 1, 0, 1) + dCentre(0, 1, 0, 0) + dCentre(0, 0, 0, 0)) - (dCentre(0, 0, 1, 1) + dCentre(0, 1, 1, 1) + dCentre(0, 1, 1, 0) + dCentre(0, 0, 1, 0))) / 4)
            dD2 = System.Math.Abs(((dCentre(1, 0, 0, 1) + dCentre(1, 1, 0, 1) + dCentre(1, 1, 0, 0) + dCentre(1, 0, 0, 0)) - (dCentre(1, 0, 1, 1) + dCentre(1, 1, 1, 1) + dCentre(1, 1, 1, 0) + dCentre(1, 0, 1, 0))) / 4)
            getBlockDimension = System.Math.Sqrt((dD1 ^ 2) + (dD2 ^ 2))
        ElseIf (zKey = "DZ") Then
            ' DZ averages the high-k minus low-k depth over the four pillars and ignores x and y.
            dD3 = System.Math.Abs(((dCentre(2, 0, 0, 1) + dCentre(2, 1, 0, 1) + dCentre(2, 1, 1, 1) + dCentre(2, 0, 1, 1)) - (dCentre(2, 0, 0, 0) + dCentre(2, 1, 0, 0) + dCentre(2, 1, 1, 0) + dCentre(2, 0, 1, 0))) / 4)
            getBlockDimension = dD3
        End If

        qOK = True

ExitPoint:
        Exit Function

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getBlockDimension", qErr1)
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' Averages the depth difference between the four k=1 corners and the four k=0 corners. For
    ''' example, top depths 1000, 1002, 1004 and 1006 with bottom depths 1010, 1012, 1014 and 1016
    ''' give (4052-4012)/4=10.
    ''' </summary>
    Public Function getBlockThickness(ByRef iLoc As Integer, ByRef jLoc As Integer, ByRef kLoc As Integer) As Double

        Dim qOK As Boolean = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean

        Dim dD3 As Double

        Dim dCentre(,,,) As Single

        ReDim dCentre(2, 1, 1, 1)

        Call GetCellCoordinate(iLoc, jLoc, kLoc, "GLOBAL", dCentre)

        dD3 = System.Math.Abs(((dCentre(2, 0, 0, 1) + dCentre(2, 0, 1, 1) + dCentre(2, 1, 0, 1) + dCentre(2, 1, 1, 1)) - (dCentre(2, 0, 0, 0) + dCentre(2, 0, 1, 0) + dCentre(2, 1, 0, 0) + dCentre(2, 1, 1, 0))) / 4)
        getBlockThickness = dD3

        qOK = True

ExitPoint:
        Exit Function

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getBlockThickness", qErr1)
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' Computes the bulk volume of the hexahedral cell as the sum of three scalar triple products,
    ''' each built from corner differences, divided by 12. For a unit cube whose coordinates equal
    ''' i, j and k, each det3 call gives 4, so the result is 12/12=1. No absolute value is taken, so
    ''' the sign follows the orientation of the corners.
    ''' </summary>
    Public Function getBlockCV(ByRef iLoc As Integer, ByRef jLoc As Integer, ByRef kLoc As Integer) As Single

        Dim qOK As Boolean = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean

        Dim c1(2) As Single
        Dim c2(2) As Single
        Dim c3(2) As Single
        Dim c4(2) As Single
        Dim c5(2) As Single
        Dim c6(2) As Single
        Dim c7(2) As Single
        Dim c8(2) As Single
        Dim c9(2) As Single

        Dim dCentre(,,,) As Single

        Dim vTetra1 As Single
        Dim vTetra2 As Single
        Dim vTetra3 As Single

        Dim nI As Integer

        ReDim dCentre(2, 1, 1, 1)

        Call GetCellCoordinate(iLoc, jLoc, kLoc, "GLOBAL", dCentre)

        ' For each of x, y and z in turn, c1 to c6 are differences between opposite corners of the
        ' cell, and c7 to c9 are sums of pairs of those differences.
        For nI = 1 To 3

            c1(nI - 1) = dCentre(nI - 1, 1, 1, 1) - dCentre(nI - 1, 1, 0, 0)
            c2(nI - 1) = dCentre(nI - 1, 0, 1, 1) - dCentre(nI - 1, 0, 0, 0)
            c3(nI - 1) = dCentre(nI - 1, 1, 1, 1) - dCentre(nI - 1, 0, 1, 0)
            c4(nI - 1) = dCentre(nI - 1, 1, 1, 0) - dCentre(nI - 1, 0, 0, 0)
            c5(nI - 1) = dCentre(nI - 1, 1, 0, 1) - dCentre(nI - 1, 0, 0, 0)
            c6(nI - 1) = dCentre(nI - 1, 1, 1, 1) - dCentre(nI - 1, 0, 0, 1)

            c7(nI - 1) = c1(nI - 1) + c2(nI - 1)
            c8(nI - 1) = c3(nI - 1) + c5(nI - 1)
            c9(nI - 1) = c6(nI - 1) + c4(nI - 1)

        Next nI

        ' Each det3 call writes its triple product into a vTetra variable; the qOK flag it sets is
        ' overwritten below.
        Call det3(c7, c3, c4, vTetra1, qOK)
        Call det3(c2, c8, c6, vTetra2, qOK)
        Call det3(c1, c5, c9, vTetra3, qOK)

        getBlockCV = (vTetra1 + vTetra2 + vTetra3) / 12.0#     ' cell volume divide by 6 tetrahedron divide by 2 triangle area

        qOK = True

ExitPoint:
        Exit Function

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getBlockCV", qErr1)
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' Returns v1·(v2×v3) in volume, the determinant of the 3x3 matrix whose rows are v1, v2 and
    ''' v3; each vector must have indices 0..2.
    ''' </summary>
    Public Sub det3(ByRef v1() As Single, ByRef v2() As Single, ByRef v3() As Single, ByRef volume As Single, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        volume = v1(0) * (v2(1) * v3(2) - v2(2) * v3(1)) - v1(1) * (v2(0) * v3(2) - v2(2) * v3(0)) + v1(2) * (v2(0) * v3(1) - v2(1) * v3(0))

        qOK = True

ExitPoint:
        Exit Sub

ErrorHandler:
        Dim qErr1 As Boolean
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - det3", qErr1)
        Resume ExitPoint

    End Sub

    ' Converted from fortran function in AddData.for
    ' Finds the coordinates of the corners of every cell
    Private Sub GetCellCoordinate(ByVal iI As Integer, ByVal iJ As Integer, ByVal iK As Integer, ByVal zGrid As String, ByRef dCentre(,,,) As Single)

        ' Reads the eight corner depths of cell (iI,iJ,iK) from the grid's corner-depth array and
        ' the four pillar lines from its coordinate array. It then places each corner on its
        ' pillar at that corner's depth.
        On Error GoTo ErrorHandler

        Dim dCorner(1, 1, 1) As Single 'Store only the extension in i,j and k direction to cell cornerpoints
        Dim X(5, 1, 1) As Double
        Dim Dx As Double
        Dim Dummy As Double

        Dim I1 As Integer
        Dim J1 As Integer
        Dim K1 As Integer

        Dim nPointer As Integer
        Dim nI_Grid As Integer
        Dim nJ_Grid As Integer
        Dim nK_Grid As Integer

        Dim nIJK_Cornerp As Integer
        Dim iP As Integer 'Pointer value used to get cornerpoints from Original COORD and ZCORN-values
        Dim nIP As Integer
        Dim nI_Coord As Integer
        Dim nJ_Coord As Integer

        Dim I1Local As Integer
        Dim J1Local As Integer
        Dim nJP As Integer
        Dim nP As Integer

        Dim qOK As Boolean

        Dim nGrid As Integer

        ' Check whether variable DCENTRE has 3 dimensions
        If (UBound(dCentre, 1) <> 2) Then
            ' Any other first bound returns without touching dCentre.
            Exit Sub
        End If

        ' Convert box ID and ECLIPSE grid zGrid into ECLIPSE grid nGrid
        nGrid = recordEclipseKeys.getGridIndex(zGrid)

        ' A named local grid takes its cell counts from iCarfin entries 6 to 8. An empty name or
        ' "GLOBAL" uses grid 1 and the global counts, overriding the index returned just above.
        If (zGrid <> "") And (zGrid <> "GLOBAL") Then

            nI_Grid = CInt(xLGRDef_G(zGrid).iCarfin(6))
            nJ_Grid = CInt(xLGRDef_G(zGrid).iCarfin(7))
            nK_Grid = CInt(xLGRDef_G(zGrid).iCarfin(8))

        Else

            nGrid = 1

            nI_Grid = NDIVIX_G
            nJ_Grid = NDIVIY_G
            nK_Grid = NDIVIZ_G

        End If

        If (QDPORO_G = True) Then

            ' If the upper part of the dual porosity grid is wanted,
            ' the following step is performed
            ' Otherwise if the lower part is wanted, K1 = K1
            nK_Grid = nK_Grid \ 2           'Integer division
            ' Layers in the second half are mapped onto the same layer in the first half, so both
            ' halves share one geometry. For example, 20 layers give nK_Grid=10, and iK=13 becomes
            ' 3.
            If (iK > nK_Grid) Then iK = iK - nK_Grid

        End If

        ' The depth array holds 2*nI by 2*nJ values per k-surface, so each surface spans 4*nI*nJ
        ' entries and each row spans 2*nI.
        nIJK_Cornerp = 4 * nI_Grid * nJ_Grid
        nIP = 2 * nI_Grid
        nI_Coord = nI_Grid + 1
        nJ_Coord = nJ_Grid + 1

        For K1 = 0 To 1

            ' Selects surface 2*(iK-1)+1 for the cell top (K1=0) or the next surface for its
            ' bottom (K1=1).
            nPointer = (1 + 2 * (iK - 1)) + K1
            iP = nIJK_Cornerp * (nPointer - 1)

            For J1 = 0 To 1

                J1Local = (1 + 2 * (iJ - 1)) + J1
                nJP = nIP * (J1Local - 1)
                nP = iP + nJP

                ' Calculating the Cornerpoint pointer value and read that
                ' cornerpointvalue from the original, unindexed ZCORN-array
                For I1 = 0 To 1

                    ' Worked example with nI=10 and nJ=5 for cell (3,2,4), K1=1, J1=0, I1=1:
                    ' nPointer=8, iP=1400, nJP=40, I1Local=6, so the value read is zero-based
                    ' entry 1445.
                    I1Local = (1 + 2 * (iI - 1)) + I1

                    ' Storing Cornerpoint z-extension in the dCorner-array
                    dCorner(I1, J1, K1) = EclipseDictionaryGlobals.tCORNERDATA_AG(nGrid - 1).sCorner(nP + I1Local - 1)

                Next I1

            Next J1

        Next K1

        For J1 = 0 To 1

            For I1 = 0 To 1

                For K1 = 0 To 5

                    ' Finds the x, y coordinate of the cell edges in a complicated way!
                    ' Based on ECLIPSE users guide (and might very well be partly ECLIPSE guessing)
                    nPointer = ((iJ + J1 - 1) * nI_Coord * 6) + ((iI + I1 - 1) * 6) + 1     'Always points at the top of each pillar
                    X(K1, I1, J1) = EclipseDictionaryGlobals.tCORNERDATA_AG(nGrid - 1).sCoords((nPointer) + K1 - 1)

                Next K1

            Next I1

        Next J1

        ' for each of the four pillars the top point is Z_min = X(0,...) and the
        ' bottom point Z_max = X(5,...) relative to a given I,J-column
        For K1 = 0 To 1

            For J1 = 0 To 1
                For I1 = 0 To 1
                    ' Calculating the cornerpoint, X and Y from X(,,)
                    ' and dCorner(,,)
                    dCentre(2, I1, J1, K1) = dCorner(I1, J1, K1)

                    ' Dummy is the depth span of the pillar, bottom z minus top z.
                    Dummy = X(5, I1, J1) - X(2, I1, J1)

                    ' A pillar with (near) zero depth span gives Dx=0, so the corner takes the
                    ' pillar's top x and y.
                    If (System.Math.Abs(Dummy) > 1.0E-20) Then
                        ' Dx is how far down the pillar the corner lies. With top 1000, bottom
                        ' 1100 and corner depth 1025, Dx=0.25, so x = top x + 0.25*(bottom x - top
                        ' x).
                        Dx = (dCentre(2, I1, J1, K1) - X(2, I1, J1)) / Dummy
                    Else
                        Dx = 0.0
                    End If

                    dCentre(0, I1, J1, K1) = X(0, I1, J1) + Dx * (X(3, I1, J1) - X(0, I1, J1))
                    dCentre(1, I1, J1, K1) = X(1, I1, J1) + Dx * (X(4, I1, J1) - X(1, I1, J1))

                Next I1
            Next J1

        Next K1

        qOK = True

ExitPoint:
        Exit Sub

ErrorHandler:
        ' Entries of dCentre written before the error keep their values.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - GetCellCoordinate", qOK)
        Resume ExitPoint

    End Sub

    ''' <summary>
    ''' When qAPIVD_G is set, loops over equilibration regions 1 to NTEQUL_G, fetches each APIVD
    ''' table, and writes a "*APIT n" header followed by the table.
    ''' </summary>
    Public Sub TransLateEclipseKeyAPIVD(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean

        Dim n As Integer

        Dim nTablePos As Integer

        Dim iEclipse As Integer
        Dim jEclipse As Integer
        Dim nKeyWordPos As Integer
        Dim nKeyEclipse As Integer

        Dim zRecord As String = ""

        Dim iTable(,) As String = New String(0, 0) {}

        iEclipse = NTEQUL_G

        If (qAPIVD_G = True) Then

            For n = 1 To iEclipse

                nTablePos = n

                If (qAPIVD_G = True) Then
                    ' If there is no key, set equilibration number 1
                    If (nTablePos = 0) Then
                        nTablePos = 1
                    End If
                End If

                jEclipse = 0
                nKeyEclipse = 0

                If (qAPIVD_G = True) Then
                    Call processEclipseAPIVDTable(nTablePos, iTable, qErr1)
                End If

                If (qAPIVD_G = True) Then

                    ' UBound+1 turns zero-based upper bounds into counts; TransLateTable receives
                    ' the dimension-2 count first.
                    jEclipse = UBound(iTable, 2) + 1 ' Multidimensional Arrays are numbered correctly but not Table-arrays!
                    nKeyEclipse = UBound(iTable, 1) + 1 ' Dito!

                    ' A table whose second dimension is empty (UBound -1) gives a count of zero
                    ' and writes nothing.
                    If (jEclipse > 0) Then

                        zRecord = "*APIT " & n.ToString
                        Call TransLateTableName(zRecord, nKeyWordPos, qErr1)
                        Call TransLateTable(iTable, jEclipse, nKeyEclipse, nKeyWordPos, qErr1)

                    End If

                End If

            Next

        End If

        qOK = True

ExitPoint:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAPIVD", qErr1)
        Resume ExitPoint

    End Sub

    ''' <summary>
    ''' When qTEMPVD_G is set, fetches the TEMPVD table for each region 1 to NTEQUL_G. It writes
    ''' either the full table or a single constant temperature.
    ''' </summary>
    Public Sub TransLateEclipseKeyTEMPVD(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean
        Dim qErr2 As Boolean

        Dim n As Integer

        Dim nTablePos As Integer

        Dim iEclipse As Integer
        Dim jEclipse As Integer
        Dim nKeyWordPos As Integer
        Dim nKeyEclipse As Integer
        Dim nTokenCount As Integer
        Dim nTokenUsed As Integer
        Dim nImexTokenCount As Integer
        Dim nImexTokenUsed As Integer

        Dim zRecord As String

        Dim zImexRecord As String

        Dim iTable(,) As String = New String(0, 0) {}

        zRecord = ""
        zImexRecord = ""

        iEclipse = NTEQUL_G

        If (qTEMPVD_G = True) Then

            For n = 1 To iEclipse

                nKeyEclipse = 0
                jEclipse = 0

                Call getEclipseData.getEclipseTable(iTEMPVDKey_G, n, 1, True, iTEMPVD_AG, EclipseDictionaryGlobals.zEclipse_AG, nKeyEclipse, jEclipse, iTable, nTokenCount, nTokenUsed, nTablePos, qErr1, qErr2)

                ' The dimension assignments here are the reverse of the APIVD routine, but
                ' TransLateTable is still passed the dimension-2 count first.
                nKeyEclipse = UBound(iTable, 2) + 1 ' Multidimensional Arrays are numbered correctly but not Table-arrays!
                jEclipse = UBound(iTable, 1) + 1 ' Dito!

                If (nKeyEclipse > 0) Then

                    ' With more than one entry along dimension 2 the whole table is written under
                    ' "TEMPVD". Otherwise the last element becomes a single "*TRES" value.
                    If (nKeyEclipse > 1) Then

                        zRecord = "TEMPVD"
                        Call TransLateTableName(zRecord, nKeyWordPos, qErr2)

                        Call TransLateTable(iTable, nKeyEclipse, jEclipse, nKeyWordPos, qErr2)

                    Else

                        ' Rtemp is not declared in this routine, so the value stays available
                        ' after the call.
                        Rtemp = iTable(jEclipse - 1, nKeyEclipse - 1)

                        zImexRecord = "*TRES " & Rtemp

                        Call TransLateToken(0, 0, 0, zImexRecord, "", 0, "", 3, nImexTokenCount, nImexTokenUsed, qErr2)

                    End If

                End If

            Next

        End If

        qOK = True

ExitPoint:
        Exit Sub

ErrorHandler:
        ' The debug call is given qErr2, the flag used by the translation calls above.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyTEMPVD", qErr2)
        Resume ExitPoint

    End Sub

    ''' <summary>
    ''' Unless the relative permeability model is already "*STONE2", marks the ECLIPSE keyword range
    ''' starting at iPos as translated and writes "*KROIL" followed by the model name.
    ''' </summary>
    Public Sub TransLateEclipseKeysSTONE(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean

        Dim nEnd As Integer
        Dim iEclipse As Integer
        Dim jEclipse As Integer
        Dim nKeyEclipse As Integer
        Dim nTokenCount As Integer
        Dim nTokenUsed As Integer

        Dim nC As Integer

        Dim zRecord As String
        Dim zImexRecord As String
        Dim zComment As String

        zImexRecord = ""
        zComment = ""
        zRecord = ""

        If (zRelPermModel_G <> "*STONE2") Then

            Call getEclipseData.getEclipseKeywordLimits(iPos, nEnd, iEclipse, jEclipse, nKeyEclipse, qErr1)
            Call FlagKeywordAsTransLated(iPos, nEnd, nTrans, nTransKey, qErr1)

            zImexRecord = "*KROIL"
            zImexRecord = zImexRecord & " " & zRelPermModel_G

            zComment = ""
            nC = 0

            Call TransLateTokenToImex(0, 0, 0, zImexRecord, zComment, nC, zRecord, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTokenCount, nTokenUsed, qErr1)

        End If

        ' qOK takes qErr1 as left by the last call made above.
        qOK = qErr1

ExitPoint:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysSTONE", qErr1)
        Resume ExitPoint

    End Sub

    ''' <summary>
    ''' Writes one "*RPT n" block per saturation region. The region count is the second dimension of
    ''' iSWOFIMB when qIMBNUM_G is set, and NTSFUN_G otherwise. Each block holds the gas tables
    ''' present (SGOF and/or SLGOF), then the water table, then SWOFIMB when QHYSTR_G is set. iRecno
    ''' starts at 1 and is passed by reference to every table call.
    ''' </summary>
    Public Sub TransLateRelPermTABLES(ByRef qComments As Boolean, ByRef qSGOF As Boolean, ByRef iSGOF(,) As Integer, ByRef qSLGOF As Boolean, ByRef iSLGOF(,) As Integer, ByRef qSWOF As Boolean, ByRef iSWOF(,) As Integer, ByRef iSWOFIMB(,) As Integer, ByRef zTables() As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim qErr1 As Boolean
        Dim nError As Integer

        Dim iRecno As Integer
        Dim nTokenCount As Integer
        Dim nTokenUsed As Integer

        Dim n As Integer
        Dim nKey As Integer

        Dim zRecord As String
        Dim zImexRecord As String
        Dim zComment As String

        Dim nC As Integer

        zImexRecord = ""
        zComment = ""
        zRecord = ""

        If (qIMBNUM_G) Then
            nKey = UBound(iSWOFIMB, 2) + 1
        Else
            nKey = NTSFUN_G
        End If

        iRecno = 1

        For n = 1 To nKey

            zImexRecord = "*RPT " & n.ToString
            zComment = ""

            nC = 0

            Call TransLateTokenToImex(0, 0, 0, zImexRecord, zComment, nC, zRecord, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTokenCount, nTokenUsed, qErr1)

            If (qSGOF = True) Then

                ' nError is reset before each table call so that one table's error count does not
                ' carry into the next.
                nError = 0
                Call TransLateEclipseTable(qComments, "SGOF", n, iRecno, nError, True, iSGOF, zTables, True, nTrans, qErr1)

            End If

            If (qSLGOF = True) Then

                nError = 0
                Call TransLateEclipseTable(qComments, "SLGOF", n, iRecno, nError, True, iSLGOF, zTables, True, nTrans, qErr1)

            End If

            If (qSWOF = True) Then

                nError = 0
                Call TransLateEclipseTable(qComments, "SWOF", n, iRecno, nError, True, iSWOF, zTables, True, nTrans, qErr1)

            Else  ' No SWOF

                ' Without SWOF, a two-row *SWT table is still written for each region, so every
                ' *RPT block carries a water table.
                zImexRecord = "*SWT"
                zComment = ""

                nC = 0

                Call TransLateTokenToImex(0, 0, 0, zImexRecord, zComment, nC, zRecord, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTokenCount, nTokenUsed, qErr1)

                zImexRecord = "0   0   1"
                zComment = ""

                nC = 0

                Call TransLateTokenToImex(0, 0, 0, zImexRecord, zComment, nC, zRecord, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTokenCount, nTokenUsed, qErr1)

                zImexRecord = "1   1   0"
                zComment = ""

                nC = 0

                Call TransLateTokenToImex(0, 0, 0, zImexRecord, zComment, nC, zRecord, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTokenCount, nTokenUsed, qErr1)

            End If

            If (QHYSTR_G = True) Then

                nError = 0
                Call TransLateEclipseTable(qComments, "SWOFIMB", n, iRecno, nError, True, iSWOFIMB, zTables, True, nTrans, qErr1)

            End If

        Next

        qOK = True

ExitPoint:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateRelPermTABLES", qErr1)
        Resume ExitPoint

    End Sub

    ''' <summary>
    ''' Delegates the whole RELPERM translation to processEclipseKeysRELPERM and returns that
    ''' routine's flag as qOK.
    ''' </summary>
    Public Sub TransLateEclipseKeysRELPERM(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim qErr1 As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        Call processEclipseKeysRELPERM(qComments, nTrans, nTransKey, qErr1)

        qOK = qErr1

ExitPoint:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysRELPERM", qErr1)
        Resume ExitPoint

    End Sub

End Module
