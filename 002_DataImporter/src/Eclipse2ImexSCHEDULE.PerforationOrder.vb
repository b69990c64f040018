' Orders a well's perforation records after a new one is added. The records are held as 22 fields
' each in the shared vWellPerfData_AG array. InsertPerfInTrackOrder chooses the route: when every
' existing record and the new one carry a K in field 10, it asks InsertPerfInDepthOrderNew for a
' depth-based slot and shifts records to open it. Otherwise it writes the new record into the last
' slot and rebuilds the whole order as a nearest-neighbour chain from the well's heel, using
' FindNearestPerf, DistanceBetween2Points and GetCellCentreFromIndex, and then applies the
' permutation with ReorderPerfList. Both routes rely on column 19 of vWellData_AG already counting
' the record being placed. CheckVFPINDEX and checkNestRefineName are separate lookups into
' VFPINDEXMAP and vGrids_AG.
Partial Module Eclipse2ImexSCHEDULE


    ''' <summary>
    ''' Finds the 1-based position where the new perforation belongs among the existing ones by
    ''' comparing block depths, then shifts the later records down one slot so that position is
    ''' free. The new record itself is not written here; only its position is returned.
    ''' </summary>
    Private Function InsertPerfInDepthOrderNew(ByVal iWell As Integer, ByVal vNewPerf() As Object, ByVal qOK As Boolean) As Integer

        Dim i, iHeelI, iHeelJ, iHeelK, iTempK, iPerfI, iPerfJ, iPerfK, iK, iNextIdx, iNumPerf As Integer
        Dim dHeelDepth, dPerfDepth As Double

        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - InsertPerfInDepthOrderNEW"

        qOK = False
        On Error GoTo LOCAL_ERROR

        ' Slightly modified version of InsertPerfInDepthOrder which was waisting a lot of time

        ' This assumes that the perfs are in Heel-Toe order to start - as verified earlier for TRACK

        iNumPerf = CInt(vWellData_AG(19, iWell - 1))

        ' Fields 0 to 2 of the new record hold its I, J, K cell, whose depth is compared below
        ' against each existing record's cell.
        iHeelI = CInt(Val(vNewPerf(0)))
        iHeelJ = CInt(Val(vNewPerf(1)))
        iTempK = CInt(Val(vNewPerf(2)))

        Dim statusVar As String = vNewPerf(21)

        Dim qMatchedNum As Integer
        ' Field 17 serves as a tie-break number at equal depth; an empty field becomes -1 so the
        ' tie-break is skipped.
        If vNewPerf(17) <> "" Then

            qMatchedNum = CInt(Val(vNewPerf(17)))
        Else
            qMatchedNum = -1
        End If


        getBlockDepth(iHeelI, iHeelJ, iTempK, dHeelDepth, qOK)

        ' Visits only the first iNumPerf-1 records, because the last slot is the one to be freed;
        ' if nothing stops the scan, VB leaves iK at iNumPerf and the new perf goes last.
        For iK = 1 To iNumPerf - 1

            iPerfI = CInt(Val(vWellPerfData_AG(0, iK - 1, iWell - 1)))
            iPerfJ = CInt(Val(vWellPerfData_AG(1, iK - 1, iWell - 1)))
            iPerfK = CInt(Val(vWellPerfData_AG(2, iK - 1, iWell - 1)))

            getBlockDepth(iPerfI, iPerfJ, iPerfK, dPerfDepth, qOK)

            ' A smaller depth value than this record's stops the scan, but only while qPerfDualPor
            ' is off and the new perf's field-21 status is empty or FR.
            If dHeelDepth < dPerfDepth And Not qPerfDualPor Then
                If statusVar = "" Or statusVar = "FR" Then

                    Exit For
                End If

            ElseIf dHeelDepth = dPerfDepth Then

                If Not qMatchedNum = -1 Then

                    ' At equal depth the new perf goes before a record whose field-17 number is
                    ' larger; e.g. new 2 against existing 5 stops here.
                    If qMatchedNum < Val(vWellPerfData_AG(17, iK - 1, iWell - 1)) Then
                        Exit For
                    End If
                End If

                If (iHeelI = Val(vWellPerfData_AG(0, iK - 1, iWell - 1)) And iHeelJ = Val(vWellPerfData_AG(1, iK - 1, iWell - 1))) And statusVar <> vWellPerfData_AG(21, iK - 1, iWell - 1) Then

                    qPerfDualPor = True
                    If statusVar = "FR" Then
                        Exit For
                    End If
                End If
            End If

        Next iK

        ' -- ELSE insert the record just before this one

        ' Bring all the perforation records down one to make space
        For iNextIdx = iNumPerf - 1 To iK Step -1
            ' Moves each record, all 22 fields, from index iNextIdx-1 to iNextIdx; e.g. iNumPerf 4
            ' and iK 2 copies index 2 to 3, then 1 to 2, freeing 0-based index 1 (position 2).
            ' Working from the bottom up copies each record before it is overwritten.
            For i = 1 To 22

                vWellPerfData_AG(i - 1, iNextIdx, iWell - 1) = vWellPerfData_AG(i - 1, iNextIdx - 1, iWell - 1)

            Next i

        Next iNextIdx

        ' The returned iK is 1-based, so the freed slot is 0-based iK-1.
        InsertPerfInDepthOrderNew = iK

        qOK = True

LOCALEXIT:

        Exit Function

LOCAL_ERROR:
        ' Any runtime error is logged with the procedure name and the function leaves through
        ' LOCALEXIT, returning 0 if no result had been set yet.
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)
        Resume LOCALEXIT

    End Function


    ''' <summary>
    ''' Places a new perforation for a well: by depth when the K notation allows it, otherwise by
    ''' re-chaining all records from the heel. Returns the depth route's 1-based slot, or -1 when
    ''' the whole list was reordered with the new record already inside it.
    ''' </summary>
    Private Function InsertPerfInTrackOrder(ByVal iWell As Integer, ByVal vNewPerf() As Object, ByVal qOK As Boolean) As Integer

        Dim i, iNumNest, iNewOrd As Integer
        Dim qCallOK As Boolean

        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - InsertPerfInTrackOrder"

        qOK = False
        On Error GoTo LOCAL_ERROR

        'Check for *-TOE notation
        iNumNest = CInt(vWellData_AG(19, iWell - 1))

        Dim qHostCellAmbig As Boolean = False

        For i = 1 To iNumNest - 1

            ' Any existing record whose field 10 lacks a K (InStr gives 0 when not found) marks
            ' the host cells as ambiguous and forces the chaining route.
            If InStr(1, CStr(vWellPerfData_AG(10, i - 1, iWell - 1)), "K") <= 0 Then
                qHostCellAmbig = True
            End If

        Next i

        ' Special processing for *-TOE ONLY
        If Not qHostCellAmbig And InStr(1, CStr(vNewPerf(10)), "K") > 0 Then

            ' On this route the new record is not written by this method; the returned slot says
            ' where it belongs.
            iNewOrd = InsertPerfInDepthOrderNew(iWell, vNewPerf, qCallOK)

        Else

            ' Bounds of iNumNest give iNumNest+1 elements; only the first iNumNest are used, one
            ' per record, all starting unmatched.
            Dim qMatchedArray(iNumNest) As Boolean

            For i = 1 To iNumNest

                qMatchedArray(i - 1) = False

            Next i

            Dim iOrderedPerfList() As Integer

            ReDim iOrderedPerfList(iNumNest)

            ' Where you're working with a variable length memory array
            For i = 1 To 22

                ' The new record fills the last slot, iNumNest-1, so the nearest-neighbour search
                ' below sees it alongside the existing records.
                vWellPerfData_AG(i - 1, iNumNest - 1, iWell - 1) = vNewPerf(i - 1)

            Next i

            Dim iIHeel As Integer = CInt(Val(vWellData_AG(3, iWell - 1)))
            Dim iJHeel As Integer = CInt(Val(vWellData_AG(4, iWell - 1)))
            Dim iKHeel As Integer = -1

            ' Zero LGR indices mean the heel is not in a refined cell.
            Dim iILGRHeel As Integer = 0
            Dim iJLGRHeel As Integer = 0
            Dim iKLGRHeel As Integer = 0

            Dim iTempI, iTempJ, iTempK, iTempILGR, iTempJLGR, iTempKLGR As Integer

            ' Each pass picks the unmatched record nearest the current heel, makes it the new heel
            ' and marks it, so iOrderedPerfList ends as 1-based record numbers in chain order;
            ' e.g. records at distances 4, 1 and 3 from the heel start the list with record 2.
            For i = 1 To iNumNest

                ' Keeps moving a "heel" to get the closest to it
                iTempK = FindNearestPerf(iWell, iIHeel, iJHeel, iKHeel, iILGRHeel, iJLGRHeel, iKLGRHeel, qMatchedArray, qCallOK)

                iIHeel = CInt(Val(vWellPerfData_AG(0, iTempK - 1, iWell - 1)))
                iJHeel = CInt(Val(vWellPerfData_AG(1, iTempK - 1, iWell - 1)))
                iKHeel = CInt(Val(vWellPerfData_AG(2, iTempK - 1, iWell - 1)))

                iILGRHeel = CInt(Val(vWellPerfData_AG(15, iTempK - 1, iWell - 1)))
                iJLGRHeel = CInt(Val(vWellPerfData_AG(16, iTempK - 1, iWell - 1)))
                iKLGRHeel = CInt(Val(vWellPerfData_AG(17, iTempK - 1, iWell - 1)))

                qMatchedArray(iTempK - 1) = True
                iOrderedPerfList(i - 1) = iTempK

            Next i

            ' call the re-ordering routine here!
            ReorderPerfList(iWell, iOrderedPerfList, qCallOK)

            ' -1 tells the caller that no slot is left to fill.
            iNewOrd = -1

        End If

        InsertPerfInTrackOrder = iNewOrd
        qOK = qCallOK


LOCALEXIT:

        Exit Function

LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)
        Resume LOCALEXIT

    End Function


    ''' <summary>
    ''' Returns the 1-based index of the unmatched record closest to the given heel cell.
    ''' Refined-cell records and grids without corner-point coordinates are measured on raw indices,
    ''' with a warning; all other records are measured on cell centres built from corner-point data.
    ''' </summary>
    Private Function FindNearestPerf(ByVal iWell As Integer, ByVal iIHeel As Integer, ByVal iJHeel As Integer, ByVal iKHeel As Integer, ByVal iILGRHeel As Integer, ByVal iJLGRHeel As Integer, ByVal iKLGRHeel As Integer, ByRef qMatched() As Boolean, ByVal qOK As Boolean) As Integer

        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - FindNearestPerf"
        Dim iFirstChild, iSecondChild, iK, iFoundChild, iFoundChildK, iIPerf, iJPerf, iKPerf, iNumNest, iTempChildK As Integer
        Dim iSwapChild, iTempKLGR, iILGRSwap, iJLGRSwap, iKLGRSwap, iILGRPerf, iJLGRPerf, iKLGRPerf As Integer
        Dim dBaseHeelCentre(2), dBasePerfCentre(2), dDistance, dMinDistance As Double
        Dim qPermBool, qChildHeel, qLGR, qChildPerf As Boolean
        Dim zGrid As String

        qOK = False
        On Error GoTo LOCAL_ERROR
        iNumNest = CInt(vWellData_AG(19, iWell - 1))

        ' Sentinels larger than any real distance or K index, so the first unmatched record always
        ' becomes the initial best.
        dMinDistance = 1.0E+100
        iTempChildK = 100000

        ' The heel counts as refined only when all three of its LGR indices are nonzero.
        If iILGRHeel <> 0 And iJLGRHeel <> 0 And iKLGRHeel <> 0 Then
            qLGR = True
        Else
            qLGR = False
        End If

        For iK = 1 To iNumNest

            If qMatched(iK - 1) = False Then

                ' Very simple, search the Nest() array
                iIPerf = CInt(Val(vWellPerfData_AG(0, iK - 1, iWell - 1)))
                iJPerf = CInt(Val(vWellPerfData_AG(1, iK - 1, iWell - 1)))
                iKPerf = CInt(Val(vWellPerfData_AG(2, iK - 1, iWell - 1)))

                iILGRPerf = CInt(Val(vWellPerfData_AG(15, iK - 1, iWell - 1)))
                iJLGRPerf = CInt(Val(vWellPerfData_AG(16, iK - 1, iWell - 1)))
                iKLGRPerf = CInt(Val(vWellPerfData_AG(17, iK - 1, iWell - 1)))

                zGrid = vWellData_AG(2, iWell - 1)
                ' An empty grid name for the well is treated as the global grid.
                If zGrid = "" Then zGrid = "GLOBAL"

                ' A record is handled as refined if the heel is refined or the record's own fields
                ' 15 to 17 are all nonzero.
                If qLGR Or (iILGRPerf <> 0 And iJLGRPerf <> 0 And iKLGRPerf <> 0) Then
                    qChildPerf = True
                Else
                    qChildPerf = False
                End If

                ' With an unknown heel K, the heel borrows this record's K so the Z difference
                ' vanishes, and qPermBool switches the distance to the I-J plane.
                If iKHeel = -1 Then
                    qPermBool = True
                    iSwapChild = iKPerf
                    If qChildPerf = True Then
                        iTempKLGR = iKLGRPerf
                    Else
                        iTempKLGR = iKLGRHeel
                    End If

                Else ' Standard case, doesn't affect undefined I, J,  K
                    ' With a known heel K, the heel keeps its own K and LGR K.
                    iSwapChild = iKHeel
                    iTempKLGR = iKLGRHeel
                End If

                If qChildPerf = True Then
                    ' Both branches below use the LGR indices themselves as coordinates and differ
                    ' only in the warning text; a warning is logged only while the well's flag in
                    ' qWellPerfSupportWarning_AG is false, and logging it sets the flag.
                    If UBound(qCOORD_AG) > 0 Then
                        If qCOORD_AG(getGridIndex(zGrid) - 1) = False Then
                            dBaseHeelCentre(0) = iILGRHeel
                            dBaseHeelCentre(1) = iJLGRHeel
                            dBaseHeelCentre(2) = iTempKLGR

                            dBasePerfCentre(0) = iILGRPerf
                            dBasePerfCentre(1) = iJLGRPerf
                            dBasePerfCentre(2) = iKLGRPerf
                            If qWellPerfSupportWarning_AG(iWell - 1) = False Then
                                qWellPerfSupportWarning_AG(iWell - 1) = True
                                Dim zWarn As String = ("Warning: Perf ordering for refined cells not supported. Ordering of  " & vWellData_AG(0, iWell - 1) & " may be inaccurate for Block Centred Geometry")
                                DataImporterDebug("DEBUG", zWarn, qChildHeel)
                            End If

                        Else
                            dBaseHeelCentre(0) = iILGRHeel
                            dBaseHeelCentre(1) = iJLGRHeel
                            dBaseHeelCentre(2) = iTempKLGR

                            dBasePerfCentre(0) = iILGRPerf
                            dBasePerfCentre(1) = iJLGRPerf
                            dBasePerfCentre(2) = iKLGRPerf
                            If qWellPerfSupportWarning_AG(iWell - 1) = False Then
                                qWellPerfSupportWarning_AG(iWell - 1) = True
                                Dim zWarn As String = ("Warning: Perf ordering for refined cells not supported. Ordering of " & vWellData_AG(0, iWell - 1) & " may be inaccurate due to lack of child cell dimensions")
                                DataImporterDebug("DEBUG", zWarn, qChildHeel)
                            End If
                        End If
                    End If
                Else
                    'convert heel gridblock index to representative coordinate

                    If qCOORD_AG(getGridIndex(zGrid) - 1) = False Then
                        ' A grid without corner-point coordinates (qCOORD_AG false) falls back to
                        ' treating the I, J, K indices as positions.
                        dBaseHeelCentre(0) = iIHeel
                        dBaseHeelCentre(1) = iJHeel
                        dBaseHeelCentre(2) = iSwapChild

                        dBasePerfCentre(0) = iIPerf
                        dBasePerfCentre(1) = iJPerf
                        dBasePerfCentre(2) = iKPerf
                        If qWellPerfSupportWarning_AG(iWell - 1) = False Then
                            qWellPerfSupportWarning_AG(iWell - 1) = True
                            Dim zWarn As String = ("Warning: Perf ordering of " & vWellData_AG(0, iWell - 1) & " not supported for Block Centred Geometry, the order may be inaccurate")
                            DataImporterDebug("DEBUG", zWarn, qChildHeel)
                        End If

                    Else

                        ' iSwapChild carries either the heel's own K or, when the heel K is
                        ' unknown, this record's K.
                        GetCellCentreFromIndex(iIHeel, iJHeel, iSwapChild, (zGrid), dBaseHeelCentre)
                        GetCellCentreFromIndex(iIPerf, iJPerf, iKPerf, (zGrid), dBasePerfCentre)

                    End If

                End If

                dDistance = DistanceBetween2Points(dBaseHeelCentre, dBasePerfCentre, qPermBool)
                ' Distances within 0.001 of the current best count as ties, so rounding noise
                ' cannot decide the order.
                If Math.Abs(dDistance - dMinDistance) < 0.001 Then dDistance = dMinDistance
                ' A strictly nearer record replaces the best and keeps its host K, plus its LGR K
                ' if refined, for later tie-breaks.
                If dMinDistance > dDistance Then
                    ' this is the nearest I've found
                    iFoundChildK = iK
                    dMinDistance = dDistance
                    iTempChildK = iKPerf
                    If qChildPerf Then
                        iFoundChild = iKLGRPerf
                    Else
                        iFoundChild = -1
                    End If
                Else
                    ' but if its the same distance then it requires more care

                    If dMinDistance = dDistance Then
                        ' Ties go to the smaller host K; e.g. with an unknown heel K at (5,5),
                        ' records at (5,5,3) and (5,5,1) both measure 0 and the K=1 record wins.
                        If iKPerf < iTempChildK Then
                            ' at same distance and shallower
                            iFoundChildK = iK
                            iTempChildK = iKPerf

                        ElseIf iKPerf = iTempChildK And qChildPerf Then

                            ' At equal host K, a refined record wins with a smaller LGR K, or
                            ' whenever the best so far had none recorded (-1).
                            If iKLGRPerf < iFoundChild Or iFoundChild = -1 Then
                                ' at same distance (in heel plane), same depth (in host cell) but shallower in the child gridblock
                                iFoundChildK = iK
                                iFoundChild = iKLGRPerf
                            End If
                        End If
                    End If
                End If
            End If
        Next iK

        ' iFoundChildK stays 0 if no unmatched record was seen.
        FindNearestPerf = iFoundChildK

        qOK = qChildHeel

LOCALEXIT:

        Exit Function

LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)
        Resume LOCALEXIT

    End Function


    ''' <summary>
    ''' Straight-line distance between two three-element points, measured in the X-Y plane only when
    ''' qHeel is set; e.g. (0,0,0) to (3,4,12) gives 5 in the plane and 13 in full.
    ''' </summary>
    Private Function DistanceBetween2Points(ByVal dCell1() As Double, ByVal dCell2() As Double, ByVal qHeel As Boolean) As Double

        'Keep it simple - have this available as a separate function for when it is made more complicated?

        Dim dX, dY, dZ As Double
        Dim qOK As Boolean
        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - DistanceBetween2Points"

        On Error GoTo LOCAL_ERROR
        qOK = False

        ' Returns 0 when the first point does not have bounds 0 to 2.
        If UBound(dCell1) <> 2 Or UBound(dCell1) <> 2 Then Exit Function

        dX = dCell2(0) - dCell1(0)
        dY = dCell2(1) - dCell1(1)
        dZ = dCell2(2) - dCell1(2)

        If qHeel Then

            ' simple distance in the x-y plane
            DistanceBetween2Points = Math.Sqrt((dX * dX) + (dY * dY))

        Else

            DistanceBetween2Points = Math.Sqrt((dX * dX) + (dY * dY) + (dZ * dZ))

        End If

        qOK = True


LOCALEXIT:


        Exit Function

LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)
        Resume LOCALEXIT

    End Function


    ''' <summary>
    ''' Computes a corner-point cell's centre as the mean of its eight corners. Each corner's depth
    ''' comes from the grid's sCorner list, and its X and Y are interpolated along its pillar from
    ''' the sCoords list. The result is written into dCentre, which needs bounds 0 to 2.
    ''' </summary>
    Private Sub GetCellCentreFromIndex(ByVal iI As Integer, ByVal iJ As Integer, ByVal iK As Integer, ByVal zGrid As String, ByRef dCentre() As Double)

        Dim iI1, iI2, iJ1, iJ2, iK1, iK2, iK3, iK4, iK5, iK6, iK7, iK8, iTotilJ2, iUtotijk, iILGRChildStart, iJLGRChildStart, iKLGRChildStart As Integer
        Dim jCorner, iCorner, iCoord As Integer
        Dim dZ, dFraction, dCorners(1, 1, 1), dCoords(5, 1, 1) As Double
        Dim dCornersTemp(2, 1, 1, 1) As Double

        ' qOK FOR checking that everything worked

        Dim qOK As Boolean
        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - GetCellCentreFromIndex"

        On Error GoTo LOCAL_ERROR

        If UBound(dCentre) <> 2 Then Exit Sub

        Dim iGrid As Integer = getGridIndex(zGrid)

        If zGrid <> "" And zGrid <> "GLOBAL" Then
            iILGRChildStart = xLGRDef_G(zGrid).iCarfin(6)
            iJLGRChildStart = xLGRDef_G(zGrid).iCarfin(7)
            iKLGRChildStart = xLGRDef_G(zGrid).iCarfin(8)
        Else
            iGrid = 1
            iILGRChildStart = NDIVIX_G
            iJLGRChildStart = NDIVIY_G
            iKLGRChildStart = NDIVIZ_G
        End If

        If QDPORO_G Then
            iKLGRChildStart = iKLGRChildStart \ 2
        End If

        'get corner point index as read into EclipseReader

        iTotilJ2 = 4 * iILGRChildStart * iJLGRChildStart
        ' sCorner holds two values per cell in each direction, so one row of corners has 2*NI
        ' values and one corner layer has 4*NI*NJ.
        iUtotijk = 2 * iILGRChildStart
        Dim iPPframe As Integer = iILGRChildStart + 1
        Dim iJPframe As Integer = iJLGRChildStart + 1

        For iK5 = 0 To 1
            ' iK2, iK1 and iI1 pick the top or bottom, near or far, left or right corner: 2K-1 or
            ' 2K, and likewise for J and I.
            iK2 = iK5 + 1 + 2 * (iK - 1)
            iK3 = iTotilJ2 * (iK2 - 1)

            For iK6 = 0 To 1
                iK1 = iK6 + 1 + 2 * (iJ - 1)
                iK4 = iUtotijk * (iK1 - 1)
                iK7 = iK3 + iK4

                For iK8 = 0 To 1
                    iI1 = iK8 + 1 + 2 * (iI - 1)
                    ' E.g. with 10 cells in I, cell (3,2,1) reads its four top corners at 0-based
                    ' 44, 45, 64 and 65.
                    dCorners(iK8, iK6, iK5) = tCORNERDATA_AG(iGrid - 1).sCorner(iK7 + iI1 - 1)
                Next iK8

            Next iK6

        Next iK5

        'As discussed get the required coords and store in array

        For iJ2 = 0 To 1

            For iI2 = 0 To 1

                For iCoord = 0 To 5
                    iK2 = (iJ + iJ2 - 1) * iPPframe * 6 + (iI + iI2 - 1) * 6 + 1
                    dCoords(iCoord, iI2, iJ2) = tCORNERDATA_AG(iGrid - 1).sCoords(iK2 + iCoord - 1)
                Next iCoord


            Next iI2
        Next iJ2

        'the  following should be correct at the moment
        For iK5 = 0 To 1

            For iJ2 = 0 To 1

                For iI2 = 0 To 1

                    dCornersTemp(2, iI2, iJ2, iK5) = dCorners(iI2, iJ2, iK5)
                    ' dFraction places the corner's depth between the pillar's top and bottom
                    ' depths; a pillar with no depth change uses its top X and Y.
                    dZ = dCoords(5, iI2, iJ2) - dCoords(2, iI2, iJ2)

                    If Math.Abs(dZ) > 1.0E-20 Then
                        dFraction = (dCornersTemp(2, iI2, iJ2, iK5) - dCoords(2, iI2, iJ2)) / dZ
                    Else
                        dFraction = 0
                    End If

                    ' X and Y are interpolated along the pillar by that fraction; e.g. fraction
                    ' 0.5 with top X 100 and bottom X 120 gives 110.
                    dCornersTemp(0, iI2, iJ2, iK5) = dCoords(0, iI2, iJ2) + dFraction * (dCoords(3, iI2, iJ2) - dCoords(0, iI2, iJ2))
                    dCornersTemp(1, iI2, iJ2, iK5) = dCoords(1, iI2, iJ2) + dFraction * (dCoords(4, iI2, iJ2) - dCoords(1, iI2, iJ2))

                Next iI2
            Next iJ2
        Next iK5

        'construct centre point here
        For iJ2 = 0 To 2
            ' Each centre component is the plain average of the cell's eight corners.
            dCentre(iJ2) = (dCornersTemp(iJ2, 0, 0, 0) + dCornersTemp(iJ2, 0, 0, 1) + _
            dCornersTemp(iJ2, 0, 1, 0) + dCornersTemp(iJ2, 0, 1, 1) + _
            dCornersTemp(iJ2, 1, 0, 0) + dCornersTemp(iJ2, 1, 0, 1) + _
            dCornersTemp(iJ2, 1, 1, 0) + dCornersTemp(iJ2, 1, 1, 1)) / 8
        Next iJ2

        qOK = True


LOCALEXIT:

        Exit Sub

LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)
        Resume LOCALEXIT

    End Sub


    ''' <summary>
    ''' When VFPINDEXMAP has entries, maps a VFP table number for a given key by returning column 2
    ''' of the last row whose key and number both match. With no entries the number is returned
    ''' unchanged; with entries but no match, no value is assigned.
    ''' </summary>
    Public Function CheckVFPINDEX(ByVal zKey As String, ByVal zNumber As String) As String

        Dim i As Integer
        Dim qOK As Boolean
        Const qO_PROC As String = "ECLipse2ImexSCHEDULE - checkVFPINDEX"

        On Error GoTo LOCAL_ERROR

        If nVFPTABLE > 0 Then
            For i = 1 To nVFPTABLE
                If VFPINDEXMAP(0, i - 1) = zKey Then
                    If VFPINDEXMAP(1, i - 1) = zNumber Then
                        CheckVFPINDEX = VFPINDEXMAP(2, i - 1)
                    End If
                End If
            Next i
        Else
            CheckVFPINDEX = zNumber
        End If

LOCALEXIT:

        Exit Function

LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & qO_PROC & ""), qOK)
        Resume LOCALEXIT

    End Function


    ''' <summary>
    ''' Returns column 4 of the named grid's row in vGrids_AG, reporting an empty entry as GLOBAL.
    ''' </summary>
    Public Function checkNestRefineName(ByVal zLGRName As String) As String
        Dim qOK As Boolean
        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - checkNestRefineName"
        On Error GoTo LOCAL_ERROR
        Dim gridIndex As Integer = getGridIndex(zLGRName)
        checkNestRefineName = vGrids_AG(4, gridIndex - 1)
        If checkNestRefineName = "" Then checkNestRefineName = "GLOBAL"
LOCALEXIT:
        Exit Function
LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)
        Resume LOCALEXIT
    End Function


    ''' <summary>
    ''' Rearranges a well's records so that new position m holds the old record numbered
    ''' iOrderedPerfList(m-1), which is 1-based.
    ''' </summary>
    Public Sub ReorderPerfList(ByVal iWell As Integer, ByVal iOrderedPerfList() As Integer, ByVal qOK As Boolean)

        Const QO_PROC As String = "ECLipse2ImexSCHEDULE - ReorderPerfList"
        Dim m As Integer
        Dim i As Integer
        Dim iNumNest As Integer
        Dim vOrdered(,) As Object
        Dim qReordered As Boolean

        qOK = False
        On Error GoTo LOCAL_ERROR


        iNumNest = CInt(vWellData_AG(19, iWell - 1))
        ' Copying every record into vOrdered first is needed because writing in place would
        ' overwrite records still waiting to be moved.
        ReDim vOrdered(22, iNumNest)
        For m = 1 To iNumNest

            For i = 1 To 22
                vOrdered(i - 1, m - 1) = vWellPerfData_AG(i - 1, m - 1, iWell - 1)
            Next i
        Next m

        For m = 1 To iNumNest
            For i = 1 To 22
                ' E.g. the order (3,1,2) puts old record 3 first, old record 1 second and old
                ' record 2 third.
                vWellPerfData_AG(i - 1, m - 1, iWell - 1) = vOrdered(i - 1, iOrderedPerfList(m - 1) - 1)
            Next i
        Next m
        qOK = qReordered
LOCALEXIT:

        Exit Sub

LOCAL_ERROR:
        DataImporterDebug("DEBUG", (ErrorToString() & " in " & QO_PROC & ""), qOK)

        Resume LOCALEXIT

    End Sub


End Module
