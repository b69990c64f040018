' Converts well perforation and grid data held in shared global arrays into the output keyword
' deck, and supplies the depths that deck needs. getRefDepth and getBlockDepth derive a
' cell-center depth in one of two ways: from TOPS plus half of DZ, or from the mean of the cell's
' eight corner-point depths. getVFPRefDepth reads a datum from the VFP index map.
' OutputWellPerfSet, OutputWellPI and OutputWellDFACTOR build keyword text from vWellData_AG,
' vWellPerfData_AG and the turbulence table, and pass each line to TransLateTokenToImex;
' perforation tables are buffered and handed to InsertLines. Each routine logs any runtime error
' through DataImporterDebug and returns, leaving its qOK flag False when it has one.
Option Explicit On

Imports System
Imports System.Math
Imports FieldConversion
Imports MemoryCopy
Imports DataImporter.ECLipse2Imex
Imports DataImporter.Eclipse2ImexReport
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.Ecl2ImexGlobals

Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Finds the shallowest perforated layer of well iWell (1-based) and returns the depth of that
    ''' perforation's cell center in zRefDepth as text. Column 19 of vWellData_AG holds the
    ''' perforation count, and columns 0, 1 and 2 of vWellPerfData_AG hold the I, J and K indices.
    ''' qRefDepth is written, to False, only when the well has no perforations; qOK stays False in
    ''' that case and on any error.
    ''' </summary>
    Sub getRefDepth(ByRef iWell As Integer, ByRef zRefDepth As String, ByRef qRefDepth As Boolean, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim zVal As String = ""
        Dim zBuf(1, 1, 1) As Double

        Dim iGrid As Integer
        Dim ii, jj, kk, iBlockNo As Integer
        Dim iiOffset, jjOffset, kkOffset As Integer
        Dim At, Aj, Ak, iRefLayer, Ai As Integer
        Dim nPerfs, nDimX, nDimY, nDimZ, iPerf As Integer
        Dim i, k, iOffset As Integer


        nDimX = NDIVIX_G
        nDimY = NDIVIY_G
        ' With dual porosity the K divisions count both the matrix and fracture halves, so only
        ' half of them are geological layers.
        If QDPORO_G Then
            nDimZ = NDIVIZ_G \ 2
        Else
            nDimZ = NDIVIZ_G
        End If

        ' nDimZ + 1 lies above every valid layer, so any perforation in a valid layer replaces it
        ' in the minimum search below.
        iRefLayer = nDimZ + 1

        nPerfs = vWellData_AG(19, iWell - 1)

        If nPerfs = 0 Then
            qRefDepth = False
            Exit Sub
        End If

        ' Keeps the lowest K index; because the comparison is strict, the earliest perforation
        ' wins on ties.
        For ii = 1 To nPerfs

            kk = vWellPerfData_AG(2, ii - 1, iWell - 1)

            If kk < iRefLayer Then
                iRefLayer = kk
                iPerf = ii
            End If

        Next ii

        i = Val(vWellPerfData_AG(0, iPerf - 1, iWell - 1))
        k = Val(vWellPerfData_AG(1, iPerf - 1, iWell - 1))

        Ak = iRefLayer


        If qRefDepthTops_G Then

            ' The center depth is the cell top plus half its thickness; for example, a top of 2000
            ' and a DZ of 10 give 2005.
            zRefDepth = sTOPS_AG(i - 1, k - 1, iRefLayer - 1) + sDZ(i - 1, k - 1, iRefLayer - 1) / 2

        Else

            ' When neither the TOPS-based depth nor corner-point geometry applies, zRefDepth keeps
            ' its incoming value but qOK is still set True.
            If QCORNR_G Then
                ' the depths for all the I,J,K cells are needed
                ' so the corner depths need averaging for every cell depth
                zVal = vWellData_AG(2, iWell - 1)
                ' Picks the grid whose name matches column 2 of the well data. When no name
                ' matches, the loop counter ends at nGrids_G + 1 and the next test falls back to
                ' the first grid.
                For iGrid = 1 To nGrids_G
                    If zVal = vGrids_AG(0, iGrid - 1) Then
                        Exit For
                    End If
                Next iGrid
                If iGrid = nGrids_G + 1 Then
                    iGrid = 1
                End If

                ' The corner array stores 2*nDimX by 2*nDimY by 2*nDimZ points with X varying
                ' fastest, so iiOffset is the size of one corner plane and jjOffset the length of
                ' one row.
                iiOffset = 4 * nDimX * nDimY
                jjOffset = 2 * nDimX

                For kk = 0 To 1
                    ' For cell (i, J, K) the corners sit at X positions 2(i-1)+1 and +2, Y
                    ' positions 2(J-1)+1 and +2, and Z positions 2(K-1)+1 and +2.
                    Ai = kk + 1 + 2 * (Ak - 1)
                    kkOffset = iiOffset * (Ai - 1)
                    For jj = 0 To 1
                        Aj = jj + 1 + 2 * (k - 1)
                        iOffset = jjOffset * (Aj - 1)
                        At = kkOffset + iOffset
                        For ii = 0 To 1
                            iBlockNo = ii + 1 + 2 * (i - 1)

                            ' With nDimX=10, nDimY=5 and cell (3,2,1), the first corner read is at
                            ' 0 + 20*2 + 5 - 1 = 44 in the zero-based array.
                            zBuf(ii, jj, kk) = tCORNERDATA_AG(iGrid - 1).sCorner(At + iBlockNo - 1)

                        Next ii
                    Next jj
                Next kk


                ' The center depth is the plain mean of the eight corner depths, stored as text.
                zRefDepth = ((zBuf(0, 0, 0) + zBuf(0, 0, 1) + zBuf(0, 1, 0) + zBuf(0, 1, 1) + _
                             zBuf(1, 0, 0) + zBuf(1, 0, 1) + zBuf(1, 1, 0) + zBuf(1, 1, 1)) / 8).ToString

            End If

        End If


        qOK = True

Finish:
        Return

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString + " in ECLipse2ImexSCHEDULE - getRefDepth", False)
        Resume Finish

    End Sub

    ''' <summary>
    ''' Does the same computation as getRefDepth, but for an explicit cell (iLoc, jLoc, kLoc) and
    ''' with a numeric result. The corner-point branch always reads the first grid instead of
    ''' matching a grid name. If neither depth source applies, zBlockDepth keeps its incoming value.
    ''' </summary>
    Sub getBlockDepth(ByRef iLoc As Integer, ByRef jLoc As Integer, ByRef kLoc As Integer, ByRef zBlockDepth As Double, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim zVal As String = ""
        Dim zBuf(1, 1, 1) As Double

        Dim ii, jj, kk, iBlockNo As Integer
        Dim iiOffset, jjOffset, kkOffset, iOffset As Integer
        Dim At, Aj, iRefLayer, Ai As Integer
        Dim nDimX, nDimY, nDimZ As Integer


        nDimX = NDIVIX_G
        nDimY = NDIVIY_G
        If QDPORO_G Then
            nDimZ = NDIVIZ_G \ 2
        Else
            nDimZ = NDIVIZ_G
        End If

        iRefLayer = kLoc

        If qRefDepthTops_G Then

            zBlockDepth = sTOPS_AG(iLoc - 1, jLoc - 1, iRefLayer - 1) + sDZ(iLoc - 1, jLoc - 1, iRefLayer - 1) / 2

        Else

            If QCORNR_G Then
                ' the depths for all the I,J,K cells are needed
                ' so the corner depths need averaging for every cell depth

                iiOffset = 4 * nDimX * nDimY
                jjOffset = 2 * nDimX

                For kk = 0 To 1
                    Ai = kk + 1 + 2 * (kLoc - 1)
                    kkOffset = iiOffset * (Ai - 1)
                    For jj = 0 To 1
                        Aj = jj + 1 + 2 * (jLoc - 1)
                        iOffset = jjOffset * (Aj - 1)
                        At = kkOffset + iOffset
                        For ii = 0 To 1
                            iBlockNo = ii + 1 + 2 * (iLoc - 1)

                            zBuf(ii, jj, kk) = tCORNERDATA_AG(0).sCorner(At + iBlockNo - 1)

                        Next ii
                    Next jj
                Next kk


                ' The ToString result is converted back to Double on assignment.
                zBlockDepth = ((zBuf(0, 0, 0) + zBuf(0, 0, 1) + zBuf(0, 1, 0) + zBuf(0, 1, 1) + _
                             zBuf(1, 0, 0) + zBuf(1, 0, 1) + zBuf(1, 1, 0) + zBuf(1, 1, 1)) / 8).ToString

            End If

        End If


        qOK = True

Finish:
        Return

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString + " in ECLipse2ImexSCHEDULE - getBlockDepth", False)
        Resume Finish

    End Sub

    ''' <summary>
    ''' Returns column 3 of the VFP index map for the row whose column 0 equals zKey and whose
    ''' column 2 equals zNumber. The loop does not stop at a match, so with duplicates the last
    ''' matching row wins. With no match or an empty table the result is Nothing.
    ''' </summary>
    Function getVFPRefDepth(ByVal zKey As String, ByVal zNumber As String) As String

        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim qNegative As Boolean

        If nVFPTABLE > 0 Then
            For i = 1 To nVFPTABLE
                If (VFPINDEXMAP(0, i - 1) = zKey) Then
                    If (VFPINDEXMAP(2, i - 1) = zNumber) Then
                        getVFPRefDepth = VFPINDEXMAP(3, i - 1)
                    End If
                End If
            Next i
        End If

Finish:
        Return getVFPRefDepth

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString + " in ECLipse2ImexSCHEDULE - getVFPRefDepth", qNegative)
        Resume Finish

    End Function

    ''' <summary>
    ''' Writes the perforation records for wells whose root name matches zWell: only well iNumber,
    ''' or every well when iNumber is 0 or less. When iPerfInfo is supplied, it filters perforations
    ''' by the I, J and K fields of each COMPORD item, and optionally by a perforation index range.
    ''' It also rewrites the status keyword at the end of matching items from zAction.
    ''' </summary>
    Sub OutputWellPerfSet(ByVal zWell As String, ByRef iNumber As Integer, Optional ByRef iPerfInfo() As Integer = Nothing, Optional ByRef zAction As String = "NONE")

        On Error GoTo ErrorHandler

        Dim nWell, iFirstWell, iLastWell, iLay, iPerf, iCount, iKase As Integer
        Dim iPos, nDim, nPerfs, iWellIndex, iPerfPos As Integer
        Dim wns(), K3(), K4() As String
        Dim qOK, qWelgeo, qFirstInstance, qPliftInstance, qIsPerfFromZone As Boolean
        Dim zData, zType, zWellName, zRecent, zStatus, zWellAlias, zAction2 As String
        Dim zNumber As String = ""
        Dim zCompOrditem As String
        Dim zT1 As String = ""
        Dim zT2 As String = ""
        Dim zT3 As String = ""
        Dim zT4, zCellI, zCellIStep, zField, zWellAlias2, zWellNumber, zWell2, zTemp As String
        Dim zZ1, zZ2, zZ3, zZ4 As String
        Dim qCanOutput, qIsFirstPerfOK, qIsSecondPerfOK, qIsThirdPerfOK As Boolean
        Dim iDateLine, iLine, iFoundPerf As Integer


        zT4 = ""
        zCellI = ""
        zCellIStep = ""
        zWellNumber = ""
        zData = ""
        zType = ""
        zCompOrditem = ""
        zWellName = ""
        zStatus = ""
        zRecent = ""
        zTemp = ""
        zWellAlias = ""
        zWellAlias2 = ""
        zWell2 = ""
        zField = ""
        zAction2 = ""
        zZ1 = ""
        zZ2 = ""
        zZ3 = ""
        zZ4 = ""

        qWelgeo = False
        iFoundPerf = 0
        qPliftInstance = False

        If iNumber > 0 Then
            iFirstWell = iNumber
            iLastWell = iNumber
        Else
            iFirstWell = 1
            iLastWell = nWellNames_G
        End If

        ' WellNameRoot reduces zWell to the root name that each well's name from getWellNames is
        ' compared with.
        qOK = WellNameRoot(zWell, zWellAlias2, iWellIndex)

        For nWell = iFirstWell To iLastWell

            Call getWellNames(nWell, qOK, iWellIndex, zWellNumber, zWell2, qWelgeo)

            If zWell2 = zWellAlias2 Then

                zWellAlias = vWellData_AG(1, nWell - 1)
                nPerfs = vWellData_AG(19, nWell - 1)

                If QDPERM_G Then
                    Call UpdateDualPerfList(nWell, nPerfs, qWelgeo)
                End If


                If nPerfs > 0 Then

                    qFirstInstance = True
                    qPliftInstance = False

                    zWellNumber = getActiveWellName(nWell)


                    ' Perforations are emitted in five passes, one per class decided by PerfMatch
                    ' on the type in column 13, so each class is grouped together in output order.
                    For iKase = 1 To 5

                        zStatus = ""
                        zRecent = ""
                        qIsPerfFromZone = False
                        iCount = 0

                        ' K3 is rebuilt for each pass with nPerfs + 1 slots, enough for the
                        ' *LAYERIJK header plus one line per perforation. K4 keeps its contents
                        ' because *KRPERF lines accumulate across all passes through iPerfPos.
                        If nPerfs > 0 Then
                            ReDim K3(nPerfs)
                            ReDim Preserve K4(nPerfs)
                        End If

                        For iPerf = 1 To nPerfs

                            zType = vWellPerfData_AG(13, iPerf - 1, nWell - 1)

                            If PerfMatch(zType, iKase) Then

                                ' The well header is written once per well, at the first
                                ' perforation that matches any pass: column 12 data first, then
                                ' the type keyword with the well name appended. A type containing
                                ' *WI marks the well so that its layer tables are not inserted
                                ' later.
                                If qFirstInstance Then
                                    If InStr(1, zType, "*WI") Then
                                        qPliftInstance = True
                                    End If
                                    zType = zType & " " & setWellName(zWellNumber)
                                    zData = vWellPerfData_AG(12, iPerf - 1, nWell - 1)
                                    Call TransLateTokenToImex(0, 0, 0, zData, zTemp, iFoundPerf, zNumber, _
                                                      zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, _
                                                      iDateLine, iLine, qWelgeo)
                                    Call TransLateTokenToImex(0, 0, 0, zType, zTemp, iFoundPerf, zNumber, _
                                                     zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, _
                                                     iDateLine, iLine, qWelgeo)
                                    qFirstInstance = False
                                End If

                                zCompOrditem = vWellPerfData_AG(14, iPerf - 1, nWell - 1)

                                ' check to see if COMPORD and input perforations match
                                If IsArray(iPerfInfo) Then
                                    ' When the argument is omitted, iPerfInfo is Nothing and
                                    ' IsArray is False, so perforations are neither filtered nor
                                    ' rewritten.
                                    qIsFirstPerfOK = False
                                    qIsSecondPerfOK = False
                                    qIsThirdPerfOK = False
                                    qCanOutput = True
                                    ' wns holds the space-separated tokens of the COMPORD item.
                                    ' Tokens 1 to 3 are compared with iPerfInfo(0) to (2), and a
                                    ' zero in iPerfInfo matches any value.
                                    fromLibs.splitSeparatedStringIntoArray(zCompOrditem, " ", wns, nDim, qWelgeo)

                                    nDim = UBound(iPerfInfo) + 1

                                    If iPerfInfo(0) = CInt(wns(1)) Or iPerfInfo(0) = 0 Then
                                        qIsFirstPerfOK = True
                                    End If
                                    If iPerfInfo(1) = CInt(wns(2)) Or iPerfInfo(1) = 0 Then
                                        qIsSecondPerfOK = True
                                    End If
                                    If iPerfInfo(2) = CInt(wns(3)) Or iPerfInfo(2) = 0 Then
                                        qIsThirdPerfOK = True
                                    End If

                                    ' Elements 3 and 4 bound the perforation index from below and
                                    ' above, and are present only when iPerfInfo has at least five
                                    ' entries; a zero leaves that side open. For example,
                                    ' {0,0,5,2,4} keeps perforations 2 to 4 in layer 5.
                                    If nDim > 4 Then
                                        If iPerfInfo(3) > 0 Then
                                            If iPerf < iPerfInfo(3) Then
                                                qCanOutput = False
                                            End If
                                        End If
                                        If iPerfInfo(4) > 0 Then
                                            If iPerf > iPerfInfo(4) Then
                                                qCanOutput = False
                                            End If
                                        End If
                                    End If

                                    If qIsFirstPerfOK And qIsSecondPerfOK And qIsThirdPerfOK And qCanOutput Then
                                        ' zField is the last token of the item, the status keyword
                                        ' that is compared with the requested action.
                                        zField = wns(UBound(wns) + 1 - 1)
                                        zAction2 = "*" & zAction
                                        ' SHUT and STOP are written as *CLOSED, and POPN as no
                                        ' keyword. Everything from the last * onward is replaced,
                                        ' or the keyword is appended when the item has no *. For
                                        ' example, an item ending in *OPEN with zAction "SHUT"
                                        ' ends in *CLOSED and is stored back in column 14, so
                                        ' later output sees it.
                                        If zField <> zAction2 Then
                                            If zAction2 = "*SHUT" Or zAction2 = "*STOP" Then
                                                zAction2 = "*CLOSED"
                                            ElseIf zAction2 = "*POPN" Then
                                                zAction2 = ""
                                            End If

                                            If String.IsNullOrEmpty(zCompOrditem) Then
                                                iPos = 1
                                            Else
                                                iPos = InStrRev(zCompOrditem, "*")
                                                If iPos = 0 Then
                                                    iPos = zCompOrditem.Length + 1
                                                End If
                                            End If
                                            zCompOrditem = zCompOrditem.Substring(0, iPos - 1) & zAction2
                                            vWellPerfData_AG(14, iPerf - 1, nWell - 1) = zCompOrditem
                                        End If

                                    End If

                                End If

                                ' With dual porosity or permeability, a perforation whose column
                                ' 21 is "MT" gets a *FLOW-TO reference to each earlier perforation
                                ' in the same I, J, K cell whose column 21 value differs. The
                                ' reference uses that perforation's 1-based index.
                                If QDPORO_G Or QDPERM_G Then
                                    zZ1 = vWellPerfData_AG(0, iPerf - 1, nWell - 1)
                                    zZ2 = vWellPerfData_AG(1, iPerf - 1, nWell - 1)
                                    zZ3 = vWellPerfData_AG(2, iPerf - 1, nWell - 1)
                                    zZ4 = vWellPerfData_AG(21, iPerf - 1, nWell - 1)

                                    If zZ4 = "MT" Then
                                        For iLay = 1 To iPerf
                                            If zZ1 = vWellPerfData_AG(0, iLay - 1, nWell - 1) And _
                                            zZ2 = vWellPerfData_AG(1, iLay - 1, nWell - 1) And _
                                            zZ3 = vWellPerfData_AG(2, iLay - 1, nWell - 1) And _
                                            zZ4 <> vWellPerfData_AG(21, iLay - 1, nWell - 1) Then
                                                zCompOrditem = zCompOrditem & "   *FLOW-TO " & iLay
                                            End If
                                        Next iLay
                                    End If
                                End If

                                If Not String.IsNullOrEmpty(zCompOrditem) Then

                                    Call TransLateTokenToImex(0, 0, 0, zCompOrditem, zTemp, iFoundPerf, zNumber, _
                                        zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, _
                                        iDateLine, iLine, qWelgeo)

                                End If

                                zT1 = vWellPerfData_AG(0, iPerf - 1, nWell - 1)
                                zT2 = vWellPerfData_AG(1, iPerf - 1, nWell - 1)
                                zT3 = vWellPerfData_AG(2, iPerf - 1, nWell - 1)

                                zT4 = vWellPerfData_AG(15, iPerf - 1, nWell - 1)
                                zCellI = vWellPerfData_AG(16, iPerf - 1, nWell - 1)
                                zCellIStep = vWellPerfData_AG(17, iPerf - 1, nWell - 1)

                                zStatus = vWellPerfData_AG(10, iPerf - 1, nWell - 1)


                                ' qIsPerfFromZone becomes True only when a perforation in this
                                ' pass has a status different from an earlier non-empty one; it
                                ' decides whether the pass's table is inserted at all.
                                If zStatus <> zRecent Then
                                    If Not String.IsNullOrEmpty(zRecent) Then
                                        qIsPerfFromZone = True
                                    End If
                                    zRecent = zStatus
                                End If

                                ' The *LAYERIJK header is added only when the well's first
                                ' perforation belongs to this pass.
                                If iPerf = 1 Then
                                    iCount = iCount + 1
                                    K3(iCount - 1) = "*LAYERIJK " & setWellName(zWellNumber)
                                End If

                                iCount = iCount + 1

                                ' The refinement part (columns 15 to 17) is written after a slash
                                ' only when all three fields are non-empty.
                                If zT4 <> "" And zCellI <> "" And zCellIStep <> "" Then
                                    K3(iCount - 1) = zT1 & "  " & zT2 & "  " & zT3 & " / " & _
                                     zT4 & "  " & zCellI & "  " & zCellIStep & "  " & zStatus
                                Else
                                    K3(iCount - 1) = zT1 & "  " & zT2 & "  " & zT3 & "  " & zStatus
                                End If

                                ' K4 gets the *KRPERF header at the first perforation, plus a line
                                ' for each perforation with a non-empty column 20.
                                If qCOMPRP Then
                                    If iPerf = 1 Then
                                        iPerfPos = iPerfPos + 1
                                        K4(iPerfPos - 1) = "  *KRPERF"
                                    End If
                                    If vWellPerfData_AG(20, iPerf - 1, nWell - 1) <> "" Then
                                        iPerfPos = iPerfPos + 1
                                        K4(iPerfPos - 1) = "   " & vWellPerfData_AG(20, iPerf - 1, nWell - 1)
                                    End If
                                End If

                            End If

                        Next iPerf

                        ' InsertLines receives the pass's table with its line count; the table is
                        ' skipped when the well carried a *WI type.
                        If qIsPerfFromZone Then
                            If Not qPliftInstance Then
                                Call InsertLines(K3, iCount, 7, qWelgeo)
                            End If
                        End If

                    Next iKase

                    ' After the K4 lines are inserted qCOMPRP is cleared, so later wells and later
                    ' calls write no *KRPERF block unless it is set again.
                    If qCOMPRP Then
                        Call InsertLines(K4, iPerfPos, 7, qWelgeo)
                        qCOMPRP = False
                    End If

                End If

                ' qOK comes from getWellNames for the current well; a False value ends the well
                ' loop.
                If (Not qOK) Then Exit For

            End If

        Next nWell

Finish:
        Return

ErrorHandler:

        DataImporterDebug("DEBUG", ErrorToString + " in ECLipse2ImexSCHEDULE - OutputWellPerfSet", qWelgeo)
        Resume Finish

    End Sub


    ''' <summary>
    ''' Writes one *WDFAC record, in table order, for each turbulence entry dated at zCOMPORDDATE.
    ''' qOK is set True after the loop even when no entry matched.
    ''' </summary>
    Sub OutputWellDFACTOR(ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim j, iStart, iStop, iSpare As Integer
        Dim ix As Double
        Dim zTemp, zTemp2, zTempBuf As String
        Dim qOK2 As Boolean

        zTemp = ""
        zTempBuf = ""
        zTemp2 = ""

        For j = 1 To nTURBULACE

            ' Only turbulence entries dated at the current COMPORD date are written. For example,
            ' name P1 with 0.002 gives "*WELGEO 'P1' *WDFAC 0.002". ToString follows the current
            ' culture, which InitGlobals sets so that the decimal separator is a period.
            If zTURBULACE_AG(IS_DATE_CG - 1, j - 1) = zCOMPORDDATE Then

                ix = zTURBULACE_AG(IS_TURBULACE_CG - 1, j - 1)
                zTemp = "*WELGEO '" & zTURBULACE_AG(IS_NAME_CG - 1, j - 1) & "' *WDFAC " & ix.ToString

                Call TransLateTokenToImex(0, 0, 0, zTemp, zTempBuf, iStart, zTemp2, _
                                          zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, _
                                          iSpare, iStop, qOK2)

            End If

        Next

        qOK = True

Finish:
        Return

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString + " in ECLipse2ImexSCHEDULE - OutputWellDFACTOR", qOK2)
        Resume Finish

    End Sub

    ''' <summary>
    ''' For each selected well whose root name matches zWell, translates the type and COMPORD item
    ''' stored for its first perforation (index 0). Well selection follows the same rule as
    ''' OutputWellPerfSet.
    ''' </summary>
    Sub OutputWellPI(ByVal zWell As String, ByVal iNumber As Long)

        On Error GoTo ErrorHandler

        Dim nWell, iFirstWell, iLastWell, iWellIndex As Long

        Dim qOK, qWelgeo As Boolean
        Dim zWellAlias2, zWellNumber, zWell2 As String
        Dim zPI, zPI2 As String
        Dim zTemp As String
        zTemp = ""

        If iNumber > 0 Then
            iFirstWell = iNumber
            iLastWell = iNumber
        Else
            iFirstWell = 1
            iLastWell = nWellNames_G
        End If

        qOK = WellNameRoot(zWell, zWellAlias2, iWellIndex)

        For nWell = iFirstWell To iLastWell

            Call getWellNames(nWell, qOK, iWellIndex, zWellNumber, zWell2, qWelgeo)

            If zWell2 = zWellAlias2 Then

                zPI = vWellPerfData_AG(13, 0, nWell - 1)
                zPI2 = vWellPerfData_AG(14, 0, nWell - 1)

                ' The literal arguments in ByRef positions are passed as temporary copies, so
                ' anything the translator writes back to them is discarded.
                Call TransLateTokenToImex(0, 0, 0, zPI, "", 0, "", _
                                  zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, _
                                    0, 0, qWelgeo)

                Call TransLateTokenToImex(0, 0, 0, zPI2, "", 0, "", _
                                    zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, _
                                     0, 0, qWelgeo)


            End If
        Next


Finish:
        Return

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString + " in ECLipse2ImexSCHEDULE - OutputWellPI", qWelgeo)
        Resume Finish

    End Sub

End Module
