' Translates the directional transmissibility multiplier keywords MULTX, MULTY and MULTZ, and the
' list of refined grids, into output keyword text that is passed to TransLateToken and
' TransLateArray. The refined-grid path reads the current grid's record from xLGRDef_G and maps
' the keyword box onto coarse cells and fine positions. It then writes one *RG record per coarse
' cell, or per coarse range, with the fine-cell multipliers. The schedule path writes a constant 1
' for the direction, then a *MOD over the current box with the stored array. Both multiplier paths
' share the qMULTXYZ_S flag, so the *TRANSMULT *ACCUMULATE header is written only once, and both
' find their values in tArrayData_AG through getEclipseKeywordLimits and ArrayIndex.
Partial Module ECLipse2Imex

    ' Kw = MULTX,MULTY,MULTZ -> Transl into *TRANSMULT *ACCUMULATE and *TRANSI/J/K *RG for the refined grid
    Public Sub TransLateEclipseKeysMULTXYZ(ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        ' qOK stays False on every early exit and on error, so callers can tell that nothing was
        ' fully written.
        qOK = False
        On Error GoTo ErrorHandler

        Dim Btran As Integer
        Dim ios As Integer
        Dim i As Integer
        Dim k As Integer
        Dim ip As Integer
        Dim iarrayv As Integer
        Dim iboxL() As Integer
        Dim iboxU() As Integer
        Dim iboxLVOID() As Integer
        Dim iboxUVOID() As Integer
        Dim iboxLP() As Integer
        Dim iboxUP() As Integer
        Dim nd As Integer
        Dim nb As Integer
        Dim BBegin As Long
        Dim BEnd As Long
        Dim lTrans As Long
        Dim lTransKey As Long
        Dim iSetE As Integer
        Dim id As Integer
        Dim ig As Integer
        Dim ixOff As Integer
        Dim iyOff As Integer
        Dim izOff As Integer
        Dim jx As Integer
        Dim jy As Integer
        Dim jz As Integer
        Dim nPos As Integer
        Dim nd2 As Integer
        Dim nb2 As Integer
        Dim kk As Integer
        Dim jj As Integer
        Dim ii As Integer
        Dim kc As Integer
        Dim jc As Integer
        Dim ic As Integer
        Dim kb As Integer
        Dim jb As Integer
        Dim ib As Integer
        Dim val As Single
        Dim valval As Single
        Dim zspaces As String
        Dim zname As String
        Dim zTran6 As String
        Dim zName1 As String
        Dim zWord As String
        Dim zWordDep As String
        Dim zArray As String
        Dim zToken As String
        Dim qIJK As Boolean
        Dim OK As Boolean
        Dim nxfin() As Integer
        Dim nyfin() As Integer
        Dim nzfin() As Integer
        Dim nCar() As Integer
        Dim iOffX() As Integer
        Dim iOffy() As Integer
        Dim iOffZ() As Integer

        zToken = ""
        zTran6 = ""
        zname = ""
        zspaces = ""
        ReDim iboxL(0 To 2)
        ReDim iboxU(0 To 2)
        ReDim iboxLVOID(0 To 2)
        ReDim iboxUVOID(0 To 2)
        ReDim iboxLP(0 To 2)
        ReDim iboxUP(0 To 2)
        qIJK = True

        Btran = recordEclipseKeys.getGridIndex(zGrid_G)

        zname = ""
        ip = 0
        ' qMULTXYZ_S is shared with TransLateEclipseKeysMULTSCHEDULE, so the header goes out once
        ' no matter which multiplier routine runs first.
        If Not qMULTXYZ_S Then
            zToken = "*TRANSMULT *ACCUMULATE"
            Call TransLateToken(0, 0, 0, zToken, zname, ip, zspaces, 7, nd, nb, OK)
            qMULTXYZ_S = True
        End If

        ' The code below uses the VOID arrays as the range of coarse cells the box touches, and
        ' iboxL/iboxU as 1-based fine positions inside the first and last of those coarse cells.
        Call TransLateEclipseLGRLocation(zGrid_G, New Integer() {iboxXL_G, iboxYL_G, iboxZL_G}, iboxLVOID, iboxL)
        Call TransLateEclipseLGRLocation(zGrid_G, New Integer() {iboxXU_G, iboxYU_G, iboxZU_G}, iboxUVOID, iboxU)

        nxfin = xLGRDef_G(zGrid_G).iNxfin
        nyfin = xLGRDef_G(zGrid_G).iNyfin
        nzfin = xLGRDef_G(zGrid_G).iNzfin
        nCar = xLGRDef_G(zGrid_G).iCarfin

        ' A first entry of -1 means the grid has no per-cell division list, so a uniform one is
        ' built for each coarse cell in the box. For example, nCar(0)=3, nCar(1)=5 and nCar(6)=9
        ' give 9/3 = 3 fine cells per coarse column. CInt rounds any uneven quotient.
        If nxfin(0) = -1 Then
            ReDim nxfin(0 To iboxUVOID(0) - iboxLVOID(0))
            For jx = 0 To iboxUVOID(0) - iboxLVOID(0)
                nxfin(jx) = CInt(nCar(6) / (nCar(1) - nCar(0) + 1))
            Next
        End If

        If nyfin(0) = -1 Then
            ReDim nyfin(0 To iboxUVOID(1) - iboxLVOID(1))
            For jy = 0 To iboxUVOID(1) - iboxLVOID(1)
                nyfin(jy) = CInt(nCar(7) / (nCar(3) - nCar(2) + 1))
            Next
        End If

        If nzfin(0) = -1 Then
            ReDim nzfin(0 To iboxUVOID(2) - iboxLVOID(2))
            For jz = 0 To iboxUVOID(2) - iboxLVOID(2)
                nzfin(jz) = CInt(nCar(8) / (nCar(5) - nCar(4) + 1))
            Next
        End If

        ' Each offset list is read later as the zero-based first fine index of each coarse cell. A
        ' failure exits with qOK still False and logs nothing.
        iOffX = getIntCumTot(nxfin, OK)
        If Not OK Then Exit Sub
        iOffy = getIntCumTot(nyfin, OK)
        If Not OK Then Exit Sub
        iOffZ = getIntCumTot(nzfin, OK)
        If Not OK Then Exit Sub
        ' Uniform division rebuilt the lists from the box's first coarse cell; move the starts
        ' to grid-wide fine indices so they match the box bounds.
        If xLGRDef_G(zGrid_G).iNxfin(0) = -1 Then
            For jx = 0 To UBound(iOffX)
                iOffX(jx) = iOffX(jx) + iboxXL_G - iboxL(0)
            Next
        End If
        If xLGRDef_G(zGrid_G).iNyfin(0) = -1 Then
            For jy = 0 To UBound(iOffy)
                iOffy(jy) = iOffy(jy) + iboxYL_G - iboxL(1)
            Next
        End If
        If xLGRDef_G(zGrid_G).iNzfin(0) = -1 Then
            For jz = 0 To UBound(iOffZ)
                iOffZ(jz) = iOffZ(jz) + iboxZL_G - iboxL(2)
            Next
        End If

        ' Only lTrans is used afterwards, as the lookup key that selects the stored array.
        Call getEclipseKeywordLimits(iPos, lTrans, lTransKey, BBegin, BEnd, OK)
        ' The key picks both the stored array name and the direction keyword. Any other key leaves
        ' without writing anything.
        Select Case zKey
            Case "MULTX"
                zArray = "S_MULTX"
                zTran6 = "*TRANSI *RG "
            Case "MULTY"
                zArray = "S_MULTY"
                zTran6 = "*TRANSJ *RG "
            Case "MULTZ"
                zArray = "S_MULTZ"
                zTran6 = "*TRANSK *RG "
            Case Else
                Exit Sub
        End Select

        ' ArrayIndex is treated as 1-based, hence iSetE - 1 on every access to tArrayData_AG.
        iSetE = ArrayIndex(zArray, lTrans, zGrid_G, tArrayData_AG, nArrayData_G)

        ' When the box spans nCar(6), nCar(7) and nCar(8) cells in every direction, values are
        ' written as plain *ALL lists instead of per-cell I J K triplets.
        If (iboxXU_G - iboxXL_G + 1 = nCar(6)) And (iboxYU_G - iboxYL_G + 1 = nCar(7)) And (iboxZU_G - iboxZL_G + 1 = nCar(8)) Then
            qIJK = False
        End If

        ' Check if grid is not facies block or a coarse block and is equally subdivided with castvector
        ' Verify that the element are equal in the direction divided in coarse block also volume are not divided
        ' And than translate in separate finegrid for each fine
        Dim valmax As Single = [Single].MinValue
        Dim valmin As Single = [Single].MaxValue
        ' If sArray is empty, valmax stays at MinValue and valmin at MaxValue, so they differ and
        ' the per-cell branch below is taken.
        For Each valval In tArrayData_AG(iSetE - 1).sArray
            valmax = Math.Max(valval, valmax)
            valmin = Math.Min(valval, valmin)
        Next

        ' The compact branch needs one constant value and uniform division in all three
        ' directions. Then every coarse cell receives the same fine pattern.
        If (valmin = valmax) And (xLGRDef_G(zGrid_G).iNxfin(0) = -1) And (xLGRDef_G(zGrid_G).iNyfin(0) = -1) And (xLGRDef_G(zGrid_G).iNzfin(0) = -1) Then

            ios = iboxLVOID(0)
            i = iboxLVOID(1)
            k = iboxLVOID(2)

            ' And binds tighter than Or here. If the box covers the full span in x, or starts at
            ' fine 1 and ends at fine nxfin(0), all coarse columns collapse into one L:U range
            ' record. Otherwise each coarse column gets its own record.
            iarrayv = If(iboxXU_G - iboxXL_G = nCar(6) - 1 Or iboxL(0) = 1 And iboxU(0) = nxfin(0), ios, iboxUVOID(0))
            ig = If(iboxYU_G - iboxYL_G = nCar(7) - 1 Or iboxL(1) = 1 And iboxU(1) = nyfin(0), i, iboxUVOID(1))
            id = If(iboxZU_G - iboxZL_G = nCar(8) - 1 Or iboxL(2) = 1 And iboxU(2) = nzfin(0), k, iboxUVOID(2))
            ' When a direction is collapsed, its loop runs once and the record header carries the
            ' coarse range instead of a single index.
            For nPos = k To id
                For nd2 = i To ig
                    For nb2 = ios To iarrayv
                        zWord = If(ios = iarrayv, iboxLVOID(0).ToString & ":" & iboxUVOID(0).ToString, nb2.ToString)
                        zName1 = If(i = ig, iboxLVOID(1).ToString & ":" & iboxUVOID(1).ToString, nd2.ToString)
                        zWordDep = If(k = id, iboxLVOID(2).ToString & ":" & iboxUVOID(2).ToString, nPos.ToString)
                        zToken = zTran6
                        zToken = zToken & zWord & " " & zName1 & " " & zWordDep & " *ALL" & vbNewLine

                        ' The fine loops use entry 0 because this branch only runs under uniform
                        ' division. Values are written with x varying fastest, then y, then z.
                        For kk = 0 To nzfin(0) - 1

                            For jj = 0 To nyfin(0) - 1
                                For ii = 0 To nxfin(0) - 1
                                    ' Get the cell property
                                    val = tArrayData_AG(iSetE - 1).sArray(0)

                                    ' Set to 1 if the cell lies outside the box
                                    If (nb2 = ios And ii + 1 < iboxL(0)) Or
                                        (nb2 = iarrayv And ii + 1 > iboxU(0)) Or
                                        (nd2 = i And jj + 1 < iboxL(1)) Or
                                        (nd2 = ig And jj + 1 > iboxU(1)) Or
                                        (nPos = k And kk + 1 < iboxL(2)) Or
                                        (nPos = id And kk + 1 > iboxU(2)) Then
                                        ' Only the first or last coarse cell in a direction can
                                        ' hold fine cells outside the box. Those cells get 1, a
                                        ' neutral factor, while the rest get the constant value.
                                        val = 1

                                    End If

                                    zToken = zToken & val & " "
                                Next ii

                            Next jj
                        Next kk

                        ' One record is passed per coarse cell or collapsed range, each holding
                        ' all nxfin*nyfin*nzfin fine values.
                        Call TransLateToken(0, 0, 0, zToken, zname, ip, zspaces, 7, nd, nb, OK)

                    Next nb2
                Next nd2
            Next nPos

        Else
            ' The elements are not equal over the fine subdivision so cellproperty is spitted in the separate fine grid
            izOff = 0
            ' The izOff, iyOff and ixOff offsets count how many fine cells earlier coarse cells
            ' used along each axis. This lets the box-relative sArray be split across coarse
            ' cells.
            For kc = 0 To iboxUVOID(2) - iboxLVOID(2)
                iyOff = 0
                For jc = 0 To iboxUVOID(1) - iboxLVOID(1)
                    ixOff = 0
                    For ic = 0 To iboxUVOID(0) - iboxLVOID(0)
                        zToken = zTran6
                        If qIJK Then
                            zToken = zToken & (ic + iboxLVOID(0)) & " " & (jc + iboxLVOID(1)) & " " & (kc + iboxLVOID(2)) & " *IJK"
                            zToken = zToken & vbNewLine
                        Else
                            zToken = zToken & (ic + iboxLVOID(0)) & " " & (jc + iboxLVOID(1)) & " " & (kc + iboxLVOID(2)) & " *ALL"
                            zToken = zToken & vbNewLine
                        End If

                        ' Find the coarse blocks that is involved
                        iboxLP(0) = Math.Max(iOffX(ic), iboxXL_G - 1)
                        iboxLP(1) = Math.Max(iOffy(jc), iboxYL_G - 1)
                        iboxLP(2) = Math.Max(iOffZ(kc), iboxZL_G - 1)
                        iboxUP(0) = Math.Min(nxfin(ic) + iOffX(ic) - 1, iboxXU_G - 1)
                        iboxUP(1) = Math.Min(nyfin(jc) + iOffy(jc) - 1, iboxYU_G - 1)
                        iboxUP(2) = Math.Min(nzfin(kc) + iOffZ(kc) - 1, iboxZU_G - 1)

                        ' Translate the coarse for all the combination
                        For kb = 0 To iboxUP(2) - iboxLP(2)
                            For jb = 0 To iboxUP(1) - iboxLP(1)
                                For ib = 0 To iboxUP(0) - iboxLP(0)
                                    If qIJK Then
                                        ' The fine index is local and 1-based within the coarse
                                        ' cell. In the example above, 4-3+0+1=2 and 4-3+1+1=3.
                                        zToken = zToken & (iboxLP(0) - iOffX(ic) + ib + 1) & " " & (iboxLP(1) - iOffy(jc) + jb + 1) & " " & (iboxLP(2) - iOffZ(kc) + kb + 1) & " "
                                    End If

                                    ' The refine coarse block that have multiple fine subdivision
                                    zToken = zToken & tArrayData_AG(iSetE - 1).sArray((iboxXU_G - iboxXL_G + 1) * (iboxYU_G - iboxYL_G + 1) * (kb + izOff) + (iboxXU_G - iboxXL_G + 1) * (jb + iyOff) + ib + ixOff)

                                    ' In the I J K form each value ends its own line. In the *ALL
                                    ' form values are separated by spaces.
                                    If qIJK Then
                                        zToken = zToken & vbNewLine
                                    Else
                                        zToken = zToken & " "
                                    End If
                                Next ib
                            Next jb
                        Next kb
                        Call TransLateToken(0, 0, 0, zToken, zname, ip, zspaces, 7, nd, nb, OK)
                        ' ixOff advances by the fine columns just written and is reset for each
                        ' jc. iyOff and izOff may use the last iboxUP/iboxLP because those y and z
                        ' extents depend only on jc and kc.
                        ixOff = ixOff + iboxUP(0) - iboxLP(0) + 1
                    Next ic
                    iyOff = iyOff + iboxUP(1) - iboxLP(1) + 1
                Next jc
                izOff = izOff + iboxUP(2) - iboxLP(2) + 1
            Next kc
        End If

        qOK = True

ExitHandler:
        Exit Sub

ErrorHandler:

        ' The handler logs the error and exits with qOK False. Partial output already passed to
        ' TransLateToken is not undone.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysMULTXYZ",
                           OK)
        Resume ExitHandler
    End Sub

    ' REFINE keyword
    ' The box in the keyword is irrelvant since the box is taken from the fine grid refinement
    Public Sub TranslateEclipseREFINEBLOCKS(ByRef qOK As Boolean)

        Dim i As Integer
        Dim nCar() As Integer
        Dim nxrefine As Integer
        Dim nyrefine As Integer
        Dim nzrefine As Integer
        Dim zGridNew As String
        Dim qOK1 As Boolean
        Dim zToken As String
        Dim zDataLine() As String
        Dim zGridOld As String
        Dim ip As Integer
        Dim nj As Integer

        qOK = False
        On Error GoTo ErrorHandler

        zGridOld = ""
        ' Each grid in zRefineList gets one block. With an empty list nothing is written and qOK
        ' still ends True.
        For i = 1 To nRefineList
            zGridOld = zRefineList(i - 1)

            nCar = xLGRDef_G(zGridOld).iCarfin

            ' Each ratio is fine count over coarse span, for example nCar(0)=2, nCar(1)=3,
            ' nCar(6)=6 gives 3. CInt rounds uneven quotients.
            nxrefine = CInt(nCar(6) / (nCar(1) - nCar(0) + 1))
            nyrefine = CInt(nCar(7) / (nCar(3) - nCar(2) + 1))
            nzrefine = CInt(nCar(8) / (nCar(5) - nCar(4) + 1))

            zGridNew = "'" & zGridOld & "'"

            ' Slots 0 to 28 give 29 pieces. With spans 2:3 2:3 1:1 and counts 6 6 3 the text reads
            ' "*SBLOCKGROUP 'G' 6 6 3", then "2:3 2:3 1:1 / 1:3 1:3 1:3", then "*END_SBLOCKGROUP".
            ReDim zDataLine(28)

            zDataLine(0) = "*SBLOCKGROUP "
            zDataLine(1) = zGridNew
            zDataLine(2) = " "
            zDataLine(3) = nCar(6).ToString()
            zDataLine(4) = " "
            zDataLine(5) = nCar(7).ToString()
            zDataLine(6) = " "
            zDataLine(7) = nCar(8).ToString()
            zDataLine(8) = Environment.NewLine
            zDataLine(9) = "     "
            zDataLine(10) = nCar(0).ToString()
            zDataLine(11) = ":"
            zDataLine(12) = nCar(1).ToString()
            zDataLine(13) = " "
            zDataLine(14) = nCar(2).ToString()
            zDataLine(15) = ":"
            zDataLine(16) = nCar(3).ToString()
            zDataLine(17) = " "
            zDataLine(18) = nCar(4).ToString()
            zDataLine(19) = ":"
            zDataLine(20) = nCar(5).ToString()
            zDataLine(21) = " / 1:"
            zDataLine(22) = nxrefine.ToString()
            zDataLine(23) = " 1:"
            zDataLine(24) = nyrefine.ToString()
            zDataLine(25) = " 1:"
            zDataLine(26) = nzrefine.ToString()
            zDataLine(27) = Environment.NewLine
            zDataLine(28) = "*END_SBLOCKGROUP"

            zToken = String.Concat(zDataLine)
            ' The status goes into qOK1 and is not checked, so one grid's result does not stop the
            ' loop.
            Call TransLateToken(0, 0, 0, zToken, "", 0, "", 2, ip, nj, qOK1)
        Next i

        ' The flag is cleared only after every grid has been written. An error skips this step and
        ' leaves the list pending.
        qRefineList = False
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TranslateEclipseREFINEBLOCKS",
                           qOK1)
        Resume ExitHandler

    End Sub

    ''' <summary>
    ''' Writes the direction keyword with a constant 1, then a *MOD over the current box that
    ''' applies the stored array. The "-" keys map to the *TRANL forms.
    ''' </summary>
    Public Sub TransLateEclipseKeysMULTSCHEDULE(ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim Btran As Integer
        Dim ivalue As Integer
        Dim i As Integer
        Dim fvalue As Integer
        Dim ip As Integer
        Dim BBegin As Integer
        Dim BEnd As Integer
        Dim zMultix As String
        Dim iSetE As Integer
        Dim zname As String
        Dim zName1 As String
        Dim zToken As String
        Dim zWordDep As String
        Dim zWord As String
        Dim zArray As String
        Dim OK As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        zToken = ""
        zWordDep = ""
        zname = ""
        zName1 = ""
        zWord = ""
        zMultix = ""

        ' This shares qMULTXYZ_S with TransLateEclipseKeysMULTXYZ, so the header appears once
        ' across both routines.
        If Not qMULTXYZ_S Then
            zToken = "*TRANSMULT *ACCUMULATE"
            Call TransLateToken(0, 0, 0, zToken, zname, Btran, zName1, 7, i, ip, OK)
            qMULTXYZ_S = True
        End If

        Select Case zKey
            Case "MULTX"
                zArray = "S_MULTX"
                zToken = "*TRANSI *CON 1"
            Case "MULTX-"
                zArray = "S_MULTX-"
                zToken = "*TRANLI *CON 1"
            Case "MULTY"
                zArray = "S_MULTY"
                zToken = "*TRANSJ *CON 1 "
            Case "MULTY-"
                zArray = "S_MULTY-"
                zToken = "*TRANLJ *CON 1 "
            Case "MULTZ"
                zArray = "S_MULTZ"
                zToken = "*TRANSK *CON 1 "
            Case "MULTZ-"
                zArray = "S_MULTZ-"
                zToken = "*TRANLK *CON 1 "
            Case Else
                Exit Sub
        End Select

        ' The order matters: the constant line comes first, then the *MOD line, then the array
        ' values.
        Call TransLateToken(0, 0, 0, zToken, zname, Btran, zName1, 7, i, ip, OK)

        Dim iZL As Integer = iboxZL_G, iZU As Integer = iboxZU_G
        If QDPORO_G Then
            Dim iadd As Integer
            ' Integer division, e.g. NDIVIZ_G=10 gives 5: Z bound 7 becomes 2, bound 3 stays 3.
            ' Copies are shifted, so the box keeps its bounds for the keywords after this one.
            iadd = NDIVIZ_G \ 2
            If iZL > iadd Then iZL = iZL - iadd
            If iZU > iadd Then iZU = iZU - iadd
        End If
        ' X and Y come straight from the box globals, while Z uses the local copies, which may
        ' have been shifted above.
        zMultix = "*MOD " & iboxXL_G & ":" & iboxXU_G & " " & iboxYL_G & ":" & iboxYU_G & " " & iZL & ":" &
             iZU & " *ARRAY"

        Call TransLateToken(0, 0, 0, zMultix, zname, Btran, zName1, 7, i, ip, OK)

        ' Only ivalue is used, as the key that finds the stored multiplier array for zArray.
        Call getEclipseKeywordLimits(iPos, ivalue, fvalue, BBegin, BEnd, OK)

        iSetE = ArrayIndex(zArray, ivalue, zGrid_G, tArrayData_AG, nArrayData_G)
        ' The whole stored array is written in its stored order with nArray as its count, so it
        ' must match the *MOD box written just above.
        Call TransLateArray(tArrayData_AG(iSetE - 1).sArray, tArrayData_AG(iSetE - 1).nArray, 7, OK)

        qOK = True

ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysMULTSCHEDULE",
                           OK)
        Resume ExitHandler
    End Sub

End Module
