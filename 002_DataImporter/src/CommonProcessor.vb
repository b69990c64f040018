''' <summary>
''' Translates the keyword arrays of one input section, driven by the shared keyword list zKWords_AG
''' and the modify-record table vModify_AG. For each keyword the section claims, a stop position
''' comes from the latest GET, COPY, region or limit record, a grid-sized 3D array is built, and
''' dual-porosity, property and default adjustments run in a fixed order before translation; a
''' second pass erases erasable keywords. Helpers copy boxes between 3D arrays, turn modify records
''' into MOD text or apply the first one directly, and count or replace undefined cells. Every
''' routine traps errors, logs them through DataImporterDebug and returns what it had set so far.
''' </summary>
Module CommonProcessor
    ''' <summary>
    ''' Modify-record table, one record per second index (record n is column set n - 1). The code
    ''' reads column 0 as the keyword, 1 as the value, 2 as the operation, 3 to 8 as lower/upper
    ''' bounds for x, y and z, and 9 as the record's position in the input; higher columns are
    ''' reached through the named constants below.
    ''' </summary>
    Public vModify_AG(,) As Object
    ''' <summary>
    ''' Number of records in use in vModify_AG; every scan runs 1 To nModify_G and indexes record i
    ''' - 1.
    ''' </summary>
    Public nModify_G As Integer
    Public mModify_G As Integer
    ''' <summary>
    ''' Column numbers used to index the first dimension of vModify_AG; nMods_CG equals the largest
    ''' of them, 22.
    ''' </summary>
    Public Const imagEclKey_CG = 1
    Public Const imagVal_CG = 2
    Public Const imagOp_CG = 3
    Public Const imagXL_CG = 4
    Public Const imagXU_CG = 5
    Public Const imagYL_CG = 6
    Public Const imagYU_CG = 7
    Public Const imagZL_CG = 8
    Public Const imagZU_CG = 9
    Public Const imagPos_CG = 10
    Public Const imagRegion_CG = 11
    Public Const imagiRec_CG = 12
    Public Const imagGrid_CG = 13
    Public Const imagFault_CG = 14
    Public Const imagSect_CG = 15
    Public Const imagXL2_CG = 16
    Public Const imagXU2_CG = 17
    Public Const imagYL2_CG = 18
    Public Const imagYU2_CG = 19
    Public Const imagZL2_CG = 20
    Public Const imagZU2_CG = 21
    Public Const imagRegOp_CG = 22
    Public Const nMods_CG = 22

    ''' <summary>
    ''' Keywords found in the input, read zero-based as zKWords_AG(i - 1) for i = 1 To nKWords_G by
    ''' both translation passes.
    ''' </summary>
    Public zKWords_AG() As String
    Public nKWords_G As Integer
    Public iboxXL_G As Integer
    Public iboxYL_G As Integer
    Public iboxXU_G As Integer
    Public iboxYU_G As Integer
    Public iboxZL_G As Integer
    Public iboxZU_G As Integer
    Public iOpboxXL_G As Integer
    Public iOpboxYL_G As Integer
    Public iOpboxXU_G As Integer
    Public iOpboxYU_G As Integer
    Public iOpboxZL_G As Integer
    Public iOpboxZU_G As Integer
    Public nBoxes_G As Integer
    Public iBoxes_AG(,) As Integer

    Public Const iUndefined_CG = -99999
    ''' <summary>
    ''' Fill value for cells no data has set; the processing steps test for exact equality with it,
    ''' so a cell counts as undefined only while it still holds exactly this value.
    ''' </summary>
    Public Const sUnDefGridValue_CG As Single = -99999.0F

    Public Function checkifSectionArray(ByRef iSect As Integer, ByRef zKey As String) As Boolean

        ' Errors jump to L1, which logs and resumes at L0, so a failure returns False.
        On Error GoTo L1
        checkifSectionArray = False

        ' Section numbers 2, 3, 4, 5, 6 and 8 each have their own membership test; any other
        ' number, such as 7, returns False.
        If iSect = 2 Then
            checkifSectionArray = checkIfGRIDArray(zKey)
        ElseIf iSect = 3 Then
            checkifSectionArray = checkIfEDITArray(zKey)
        ElseIf iSect = 4 Then
            checkifSectionArray = checkifPROPSArray(zKey)
        ElseIf iSect = 5 Then
            checkifSectionArray = checkifREGIONSArray(zKey)
        ElseIf iSect = 6 Then
            checkifSectionArray = checkifSOLUTIONArray(zKey)
        ElseIf iSect = 8 Then
            checkifSectionArray = checkifSCHEDULEArray(zKey)
        End If

L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkifSectionArray", False)
        Resume L0
    End Function
    Public Function CheckIfSpecialArray(ByRef zKey As String, ByRef iSect As Integer) As Boolean

        On Error GoTo L1
        Dim nChars As Integer
        Dim zShort As String = ""
        Dim zShort4 As String = ""
        Dim zShort6 As String = ""
        CheckIfSpecialArray = False
        ' An empty or Nothing key gets length 0 so the prefix steps below never call Substring on
        ' it.
        If String.IsNullOrEmpty(zKey) Then
            nChars = 0
        Else
            nChars = zKey.Length
        End If
        ' A key shorter than the prefix length is compared whole, so "MUL" never equals "MULT" and
        ' a short key can only match a prefix test if it equals the whole prefix string.
        If nChars > 2 Then zShort = zKey.Substring(0, 3) Else zShort = zKey
        If nChars > 3 Then zShort4 = zKey.Substring(0, 4) Else zShort4 = zKey
        If nChars > 5 Then zShort6 = zKey.Substring(0, 6) Else zShort6 = zKey

        ' In section 2 any key beginning with MULT matches (MULTX gives zShort4 "MULT"), while
        ' NTG, ACTNUM, FLUXNUM, MULTNUM and OPERNUM must match exactly.
        If iSect = 2 Then
            If zShort4 = "MULT" Or zKey = "NTG" Or zKey = "ACTNUM" Or zKey = "FLUXNUM" Or zKey = "MULTNUM" Or zKey = "OPERNUM" Then
                CheckIfSpecialArray = True
            End If
        ElseIf iSect = 3 Then
            If zShort4 = "TRAN" Then
                CheckIfSpecialArray = True
            ElseIf zShort4 = "PORV" Then
                CheckIfSpecialArray = True
            ElseIf zShort4 = "MULT" Then
                CheckIfSpecialArray = True
            End If
        ElseIf iSect = 5 Then
            ' Section 5 matches the listed region-number keys by their first six characters, so
            ' SATNUMX also matches; any key starting with FIP matches through the three-character
            ' test below.
            If zShort6 = "SATNUM" Or zShort6 = "PVTNUM" Or zShort6 = "IMBNUM" Or zShort6 = "EQLNUM" Or zShort6 = "FIPNUM" Or zShort6 = "ENDNUM" Or zShort6 = "EOSNUM" Then
                CheckIfSpecialArray = True
            ElseIf zShort = "FIP" Then
                CheckIfSpecialArray = True
            End If
        End If

L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - CheckIfSpecialArray", Nothing)
        Resume L0
    End Function
    Public Sub TransLateEclipseDataArray(ByRef zGrid As String, ByRef iSect As Integer, ByRef qOK As Boolean)

        ' qOK stays False unless the whole routine finishes; an error jumps to L1 and skips the
        ' assignment at the end.
        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim iSearchPos As Integer
        Dim iStopPos As Integer
        Dim iPos As Integer

        Dim j As Integer
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        Dim qArrayFlag As Boolean
        Dim qIsRegArray As Boolean
        Dim sarr(,,) As Single
        Dim ZGLOBAL As String
        Dim zImexToken As String
        Dim zRegion As String
        Dim qRegQual As Boolean
        Dim zKey As String
        Dim zCurrentGrid As String = ""
        Dim iStartGrid As Integer
        Dim iStartSect As Integer
        zRegion = ""
        zImexToken = ""
        zKey = ""
        ZGLOBAL = ""
        ReDim sarr(0, 0, 0)
        qHaveGrid = False
        qIsRegArray = False
        ' nx, ny and nz size every array built below; qHaveGrid is then reused as the OK flag of
        ' each later call, so each call overwrites it.
        Call getGridDimensions(zGrid, zCurrentGrid, nx, ny, nz, qHaveGrid)

        ' First pass: each keyword the section claims is read, adjusted and translated. Erasing
        ' waits for the second pass, so data still needed here, such as PORO read while scaling
        ' PERMX/Y/Z, is still present.
        For i = 1 To nKWords_G
            zKey = zKWords_AG(i - 1)
            If checkifSectionArray(iSect, zKey) Then
                iStopPos = getProcessArrayStopPos(iSect, zKey)
                ' The array is re-allocated for every keyword with sUnDefGridValue_CG as the fill
                ' argument, so no values carry over from the previous keyword.
                Call allocate3DSingleArray(nx, ny, nz, True, sUnDefGridValue_CG, sarr, qHaveGrid)
                Call getProcessedArray(zKey, zGrid, iSect, iStopPos, sarr, qArrayFlag, qHaveGrid)
                ' Adjustments and translation run only when getProcessedArray reports success
                ' through qHaveGrid.
                If qHaveGrid Then
                    ' Permeabilities are scaled by porosity only in dual-porosity mode and only
                    ' when QNODPPM_G is off.
                    If QDPORO_G Or QDPERM_G Then
                        If Not (QNODPPM_G) Then
                            If zKey = "PERMX" Or zKey = "PERMY" Or zKey = "PERMZ" Then
                                Call processDPEFFECTIVEperm(zGrid, iSect, sarr, qHaveGrid)
                            End If
                        End If
                    End If

                    ' Order matters: processDPGRIDArray fills only cells still holding the
                    ' undefined value, so it must run before CreateArrayDefaultValue turns
                    ' undefined NTG and ACTNUM cells into 1.
                    Call processDPGRIDArray(zKey, iSect, sarr, qHaveGrid)
                    ' DPNUM is applied only to ACTNUM, after the dual-porosity copy has filled its
                    ' lower half.
                    If qDPNUM_G Then
                        If zKey = "ACTNUM" Then
                            Call ProcessDPNUMArray(zKey, iSect, sarr, qHaveGrid)
                        End If
                    End If
                    Call processSpeicalPROPArray(zKey, zGrid, iSect, sarr, qHaveGrid)
                    Call CreateArrayDefaultValue(zKey, iSect, sarr, qHaveGrid)
                    ' The GLOBAL grid goes through TranslateKeywordArray with stop position and
                    ' flags; any other grid name is treated as a refined grid.
                    If zGrid = "GLOBAL" Then
                        If iSearchPos < 0 Then
                            qRegQual = True
                        Else
                            qRegQual = False
                        End If
                        Call TranslateKeywordArray(zKey, zGrid, iSect, iStopPos, sarr, True, qRegQual, qHaveGrid)
                    Else
                        Call TranslateRefinedArray(zKey, zGrid, iSect, sarr, qHaveGrid)
                    End If
                    ' Seeing any of these region-number arrays triggers the inter-region step
                    ' after the loop.
                    If (zKey = "MULTNUM" Or zKey = "FLUXNUM" Or zKey = "OPERNUM") Then
                        qIsRegArray = True
                    End If
                End If
            End If
        Next

        ' The pending inter-region list is translated once and then reset to an empty list with
        ' count 0, so a later call does not repeat those entries.
        If qIsRegArray Then
            If nInterRegion > 0 Then
                For j = 1 To nInterRegion
                    zRegion = zInterRegion(j - 1)
                    Call TransLateTokenToImex(0, 0, 0, zRegion, zImexToken, iPos, ZGLOBAL, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iStartGrid, iStartSect, qHaveGrid)
                Next
                nInterRegion = 0
                ReDim zInterRegion(nInterRegion)
            End If
        End If

        ' Section 2 adds further grid data only when NIDIMS_G is below 3.
        If iSect = 2 Then
            If NIDIMS_G < 3 Then
                Call TransLateAdditionalGridData(qHaveGrid)
            End If
        End If

        ' Second pass, after all translation: section keywords that are erasable are removed
        ' through their keyword position; a position of 0 or below means nothing is erased.
        For i = 1 To nKWords_G
            zKey = zKWords_AG(i - 1)
            If checkifSectionArray(iSect, zKey) Then
                If checkIfEraseableArray(iSect, zKey) Then
                    iSearchPos = getKwordPos(zKey, zGrid)
                    If iSearchPos > 0 Then Call eraseEclipseData(iSearchPos, qHaveGrid)
                End If
            End If
        Next

        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - TransLateEclipseDataArray", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Multiplies the lower-half layers of sarr by the PORO array of the same section. Layers run
    ''' from CInt(nz / 2 + 1) to nz; CInt rounds halves to even, so nz = 9 gives 5.5 → 6 (layers 6
    ''' to 9) and nz = 7 gives 4.5 → 4 (layers 4 to 7).
    ''' </summary>
    Public Sub processDPEFFECTIVEperm(ByRef zGrid As String, ByRef iSect As Integer, ByRef sarr(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iStopPos As Integer
        Dim l As Integer
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        Dim qArrayFlag As Boolean
        Dim sArr2(,,) As Single
        Dim zKey As String = ""
        Dim zCurrentGrid As String = ""
        ReDim sArr2(0, 0, 0)

        ' Local qHaveGrid is separate from the caller's flag, which arrives here as qOK.
        Call getGridDimensions(zGrid, zCurrentGrid, nx, ny, nz, qHaveGrid)

        For j = 1 To nKWords_G
            zKey = zKWords_AG(j - 1)
            ' If PORO is not in the keyword list, or the section does not claim it, sarr is left
            ' unchanged; each PORO entry in the list multiplies again.
            If zKey = "PORO" Then
                If checkifSectionArray(iSect, zKey) Then
                    iStopPos = getProcessArrayStopPos(iSect, zKey)
                    Call allocate3DSingleArray(nx, ny, nz, True, sUnDefGridValue_CG, sArr2, qHaveGrid)
                    Call getProcessedArray(zKey, zGrid, iSect, iStopPos, sArr2, qArrayFlag, qHaveGrid)
                    ' Cell (l, k, i) of sarr is multiplied by the same cell of PORO, so both
                    ' arrays must have the nx × ny × nz size from getGridDimensions.
                    For i = CInt(nz / 2 + 1) To nz
                        For k = 1 To ny
                            For l = 1 To nx
                                sarr(l - 1, k - 1, i - 1) = sarr(l - 1, k - 1, i - 1) * sArr2(l - 1, k - 1, i - 1)
                            Next
                        Next
                    Next
                End If
            End If
        Next

        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - processDPEFFECTIVEperm", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Translates the section's special arrays (multipliers and similar) only when they differ from
    ''' 1 somewhere; MULTPV gets its own position rules and path.
    ''' </summary>
    Public Sub TransLateSpecialDataArray(ByRef zGrid As String, ByRef iSect As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim iMult As Integer
        Dim ij As Integer
        Dim iStopPos As Integer

        Dim j As Integer
        Dim k As Integer
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        Dim qArrayFlag As Boolean
        Dim qProcess As Boolean
        Dim qDiffMult As Boolean
        Dim qIsSpecialArray As Boolean
        Dim qmultbyHTotal As Boolean
        Dim sarr(,,) As Single


        Dim zKey As String = ""
        Dim zCurrentGrid As String = ""
        ReDim sarr(0, 0, 0)
        qDiffMult = False
        Dim zTemp As String
        Call getGridDimensions(zGrid, zCurrentGrid, nx, ny, nz, qHaveGrid)

        ' qProcess persists across the whole keyword loop, so once a MULTPV has been accepted in
        ' section 3, later MULTPV entries are skipped.
        qProcess = True

        For i = 1 To nKWords_G
            zKey = zKWords_AG(i - 1)
            If checkifSectionSpecialArray(iSect, zKey) Then
                ' Reset for each special keyword; only the MULTPV checks below can clear it.
                qIsSpecialArray = True
                iStopPos = getProcessArrayStopPos(iSect, zKey)


                ' With qMULTPV_G set, iMult is the recorded MULTPV position. In section 2 the
                ' array is kept only if that position is before the stop position; in section 3 it
                ' must also be the first one accepted.
                If zKey = "MULTPV" Then
                    If qMULTPV_G Then
                        iMult = iMULTPVKey_G
                        If iSect = 2 Then
                            If iMult < iStopPos Then
                                qProcess = False
                            Else
                                qIsSpecialArray = False
                            End If
                        ElseIf iSect = 3 Then
                            If iMult < iStopPos And qProcess Then
                                qProcess = False
                            Else
                                qIsSpecialArray = False
                            End If
                        End If
                    End If
                End If

                If qIsSpecialArray Then
                    If zKey = "MULTPV" Then
                        If iSect = 3 Then
                            ' A warning is raised when |iMult| lies between iSections_AG(2, 2) and
                            ' iSections_AG(3, 2) inclusive; in silent mode it goes only to the
                            ' debug log.
                            If iSections_AG(2, 2) <= Math.Abs(iMult) And Math.Abs(iMult) <= iSections_AG(3, 2) Then
                                zTemp = "WARNING: MULTPV keyword is used in the EDIT section. Examination may be necessary"
                                If Not ECLipse2Imex.qSilent_G Then MsgBox(zTemp)
                                DataImporterDebug("DEBUG", zTemp, qHaveGrid)
                            End If
                            ' A negative MULTPV position selects the multiply-by-total mode passed
                            ' to TranslateKeywordArray.
                            If iMult < 0 Then
                                qmultbyHTotal = True
                            Else
                                qmultbyHTotal = False
                            End If
                            Call allocate3DSingleArray(nx, ny, nz, True, sUnDefGridValue_CG, sarr, qHaveGrid)
                            Call getProcessedArray(zKey, zGrid, iSect, iStopPos, sarr, qArrayFlag, qHaveGrid)
                            Call TranslateKeywordArray(zKey, zGrid, iSect, iStopPos, sarr, True, qmultbyHTotal, qHaveGrid)
                            ' Section-3 MULTPV is fully handled here, so the generic all-ones test
                            ' below is skipped.
                            Continue For
                        End If
                    End If

                    ' A section-3 keyword with stop position 0 falls back to iSections_AG(1, 1).
                    If iStopPos = 0 And iSect = 3 Then iStopPos = iSections_AG(1, 1)


                    Call allocate3DSingleArray(nx, ny, nz, True, sUnDefGridValue_CG, sarr, qHaveGrid)
                    Call getProcessedArray(zKey, zGrid, iSect, iStopPos, sarr, qArrayFlag, qHaveGrid)


                    If qHaveGrid Then
                        ' The array is translated only if some cell is not exactly 1; undefined
                        ' cells (-99999) also count as different. Example: values [1, 1] are
                        ' skipped, [1, 0.5] are translated.
                        qDiffMult = False

                        For ij = 1 To nx
                            For j = 1 To ny
                                For k = 1 To nz

                                    If sarr(ij - 1, j - 1, k - 1) <> 1 Then
                                        qDiffMult = True
                                    End If
                                Next
                            Next
                        Next
                        If qDiffMult = True Then
                            Call TranslateSpecialKeywordArray(zKey, zGrid, iSect, sarr, qHaveGrid)
                        End If
                    End If
                End If

            End If
        Next
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - TransLateSpecialDataArray", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Same dispatch by section number as checkifSectionArray, using the special-array tests; other
    ''' section numbers return False.
    ''' </summary>
    Public Function checkifSectionSpecialArray(ByRef iSect As Integer, ByRef zKey As String) As Boolean

        On Error GoTo L1
        checkifSectionSpecialArray = False

        If iSect = 2 Then
            checkifSectionSpecialArray = checkIfGRIDSpecialArray(zKey)
        ElseIf iSect = 3 Then
            checkifSectionSpecialArray = checkIfEDITSpecialArray(zKey)
        ElseIf iSect = 4 Then
            checkifSectionSpecialArray = checkifPROPSSpecialArray(zKey)
        ElseIf iSect = 5 Then
            checkifSectionSpecialArray = checkifREGIONSSpecialArray(zKey)
        ElseIf iSect = 6 Then
            checkifSectionSpecialArray = checkifSOLUTIONSpecialArray(zKey)
        ElseIf iSect = 8 Then
            checkifSectionSpecialArray = checkifSCHEDULESpecialArray(zKey)
        End If

L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkifSectionSpecialArray", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Same dispatch by section number, choosing which section keywords the second pass of
    ''' TransLateEclipseDataArray erases; other section numbers return False.
    ''' </summary>
    Public Function checkIfEraseableArray(ByRef iSect As Integer, ByRef zKey As String) As Boolean

        On Error GoTo L1
        checkIfEraseableArray = False

        If iSect = 2 Then
            checkIfEraseableArray = checkifEraseableGRIDArray(zKey)
        ElseIf iSect = 3 Then
            checkIfEraseableArray = checkifEraseableEDITArray(zKey)
        ElseIf iSect = 4 Then
            checkIfEraseableArray = checkIfEraseablePROPSArray(zKey)
        ElseIf iSect = 5 Then
            checkIfEraseableArray = checkIfEraseableREGIONSArray(zKey)
        ElseIf iSect = 6 Then
            checkIfEraseableArray = checkIfEraseableSOLUTIONArray(zKey)
        ElseIf iSect = 8 Then
            checkIfEraseableArray = checkIfEraseableSCHEDULEArray(zKey)
        End If

L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkifErasableArray", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Copies box iL..iU, jL..jU, kL..kU (1-based, inclusive) of sarr into sOut, starting at iPos,
    ''' jPos, kPos. Example: i 2..4 placed at iPos 5 writes sOut columns 5 to 7, which fits when
    ''' sOut has 7 columns (5 + 2 &lt;= 7).
    ''' </summary>
    Public Sub copy3DArrayBox(ByRef sarr(,,) As Single, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef iPos As Integer, ByRef jPos As Integer, ByRef kPos As Integer, ByRef sOut(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ii As Integer
        Dim ji As Integer
        Dim ki As Integer
        Dim n1 As Integer
        Dim m1 As Integer
        Dim l1 As Integer
        Dim n2 As Integer
        Dim m2 As Integer
        Dim l2 As Integer
        ' Array extents are UBound + 1 because the bounds arguments are 1-based and the arrays are
        ' 0-based.
        n1 = UBound(sarr, 1) + 1
        m1 = UBound(sarr, 2) + 1
        l1 = UBound(sarr, 3) + 1
        n2 = UBound(sOut, 1) + 1
        m2 = UBound(sOut, 2) + 1
        l2 = UBound(sOut, 3) + 1
        Dim qp As Boolean
        qp = False
        ' The source box must lie inside sarr and the shifted box must end inside sOut; otherwise
        ' nothing is copied.
        If iL > 0 And iU <= n1 And jL > 0 And jU <= m1 And kL > 0 And kU <= l1 Then
            If iPos + (iU - iL) <= n2 And jPos + (jU - jL) <= m2 And kPos + (kU - kL) <= l2 Then
                qp = True
            End If
        End If
        If qp Then
            For k = kL To kU
                ki = kPos + k - kL
                For j = jL To jU
                    ji = jPos + j - jL
                    For i = iL To iU
                        ii = iPos + i - iL
                        sOut(ii - 1, ji - 1, ki - 1) = sarr(i - 1, j - 1, k - 1)
                    Next
                Next
            Next

        End If

        ' qOK only reports that no runtime error occurred, not whether the box passed the checks
        ' and was copied.
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - copy3DArrayBox", qp)
        Resume L0
    End Sub
    ''' <summary>
    ''' Applies one copy record to 3D arrays, with iModify as the 1-based record number. COPYBOX
    ''' writes from sArr3d into sCopy3d shifted to the second box; COPYREG and any other operation
    ''' write from sCopy3d into sArr3d, COPYREG only where sRegnum equals the record's region.
    ''' </summary>
    Public Sub Copy3dBox(ByRef iModify As Integer, ByRef sRegnum(,,) As Single, ByRef sCopy3d(,,) As Single, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim xl As Integer
        Dim yl As Integer
        Dim zl As Integer
        Dim xu As Integer
        Dim yu As Integer
        Dim zu As Integer
        Dim xl2 As Integer
        Dim yl2 As Integer
        Dim zl2 As Integer
        Dim xu2 As Integer
        Dim yu2 As Integer
        Dim zu2 As Integer
        Dim ReGion As Integer
        Dim zKey As String = ""
        zKey = vModify_AG(2, iModify - 1)
        ' A COPYREG whose region column holds 0 takes the plain box-copy path below.
        If zKey = "COPYREG" Then
            ReGion = vModify_AG(imagPos_CG, iModify - 1)
        Else : ReGion = 0
        End If

        ' Second-box corners for COPYBOX come from columns imagSect_CG, imagXU2_CG and imagYU2_CG;
        ' only the lower corners xl2, yl2 and zl2 are used, as offsets.
        If zKey = "COPYBOX" Then
            xl2 = vModify_AG(imagSect_CG, iModify - 1)
            xu2 = vModify_AG(imagXL2_CG, iModify - 1)
            yl2 = vModify_AG(imagXU2_CG, iModify - 1)
            yu2 = vModify_AG(imagYL2_CG, iModify - 1)
            zl2 = vModify_AG(imagYU2_CG, iModify - 1)
            zu2 = vModify_AG(imagZL2_CG, iModify - 1)
        End If
        xl = vModify_AG(3, iModify - 1)
        xu = vModify_AG(4, iModify - 1)
        yl = vModify_AG(5, iModify - 1)
        yu = vModify_AG(6, iModify - 1)
        zl = vModify_AG(7, iModify - 1)
        zu = vModify_AG(8, iModify - 1)
        Dim qp As Boolean
        Dim n1 As Integer
        Dim m1 As Integer
        Dim l1 As Integer

        n1 = UBound(sCopy3d, 1) + 1
        m1 = UBound(sCopy3d, 2) + 1
        l1 = UBound(sCopy3d, 3) + 1
        ' Box bounds are checked against sCopy3d only, so sArr3d is assumed to be at least as
        ' large.
        If xl > 0 And xu <= n1 And yl > 0 And yu <= m1 And zl > 0 And zu <= l1 Then
            If ReGion = 0 Then
                If zKey = "COPYBOX" Then
                    Dim lx As Integer
                    ' Offsets move the box to the second corner: xl = 2 and xl2 = 5 give lx = 3,
                    ' so source column 2 lands in column 5.
                    lx = xl2 - xl
                    Dim ly As Integer
                    ly = yl2 - yl
                    Dim lz As Integer
                    lz = zl2 - zl
                    For k = zl To zu
                        For j = yl To yu
                            For i = xl To xu
                                sCopy3d(i + lx - 1, j + ly - 1, k + lz - 1) = sArr3d(i - 1, j - 1, k - 1)
                            Next

                        Next
                    Next
                Else
                    For k = zl To zu
                        For j = yl To yu
                            For i = xl To xu
                                sArr3d(i - 1, j - 1, k - 1) = sCopy3d(i - 1, j - 1, k - 1)
                            Next

                        Next
                    Next
                End If
            Else : For k = zl To zu
                    For j = yl To yu
                        For i = xl To xu
                            ' sRegnum holds Single region numbers, compared here with the Integer
                            ' region from the record.
                            If ReGion = sRegnum(i - 1, j - 1, k - 1) Then
                                sArr3d(i - 1, j - 1, k - 1) = sCopy3d(i - 1, j - 1, k - 1)
                            End If

                        Next
                    Next
                Next
            End If

        End If

        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - Copy3DBox", qp)
        Resume L0
    End Sub
    ''' <summary>
    ''' Like copy3DArrayBox, but a destination cell is written only while it still holds the
    ''' undefined value, so values already set are kept.
    ''' </summary>
    Public Sub conditionalcopy3DArrayBox(ByRef zKey As String, ByRef sarr(,,) As Single, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef iPos As Integer, ByRef jPos As Integer, ByRef kPos As Integer, ByRef sCond As Single, ByRef sOut(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ii As Integer
        Dim ji As Integer
        Dim ki As Integer
        Dim n1 As Integer
        Dim m1 As Integer
        Dim l1 As Integer
        Dim n2 As Integer
        Dim m2 As Integer
        Dim l2 As Integer
        n1 = UBound(sarr, 1) + 1
        m1 = UBound(sarr, 2) + 1
        l1 = UBound(sarr, 3) + 1
        n2 = UBound(sOut, 1) + 1
        m2 = UBound(sOut, 2) + 1
        l2 = UBound(sOut, 3) + 1
        Dim qp As Boolean
        qp = False
        If iL > 0 And iU <= n1 And jL > 0 And jU <= m1 And kL > 0 And kU <= l1 Then
            If iPos + (iU - iL) <= n2 And jPos + (jU - jL) <= m2 And kPos + (kU - kL) <= l2 Then
                qp = True
            End If
        End If
        If qp Then
            For k = kL To kU
                ki = kPos + k - kL
                For j = jL To jU
                    ji = jPos + j - jL
                    For i = iL To iU
                        ii = iPos + i - iL
                        If sOut(ii - 1, ji - 1, ki - 1) = sUnDefGridValue_CG Then
                            sOut(ii - 1, ji - 1, ki - 1) = sarr(i - 1, j - 1, k - 1)
                        End If

                    Next
                Next
            Next
        End If

        ' For ACTNUM each box cell that differs between the two arrays is set in both to the
        ' product of the two values; with 0/1 flags, an inactive cell on either side makes both
        ' inactive (1 and 0 give 0).
        If zKey = "ACTNUM" Then
            For k = kL To kU
                ki = kPos + k - kL
                For j = jL To jU
                    ji = jPos + j - jL
                    For i = iL To iU
                        ii = iPos + i - iL
                        If Not sOut(ii - 1, ji - 1, ki - 1) = sarr(i - 1, j - 1, k - 1) Then
                            sOut(ii - 1, ji - 1, ki - 1) = sOut(ii - 1, ji - 1, ki - 1) * sarr(i - 1, j - 1, k - 1)
                            sarr(i - 1, j - 1, k - 1) = sOut(ii - 1, ji - 1, ki - 1)

                        End If
                    Next
                Next
            Next

        End If

        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - conditionalcopy3DArrayBox", qp)
        Resume L0
    End Sub
    ''' <summary>
    ''' Builds one MOD text line from record iPos (1-based): bounds as "xl:xu yl:yu zl:zu" and then
    ''' the operator and value. Example: bounds 1,10,1,5,2,2 with EQUALS 0.3 give "1:10 1:5 2:2 =
    ''' 0.3" and a line break.
    ''' </summary>
    Public Function Create1ModLine(ByRef iPos As Integer) As String
        On Error GoTo L1
        Dim zString As String = ""
        Dim zMod As String
        zMod = ""

        ' Trim is called late-bound on the bounds columns, so they must hold strings; anything
        ' else raises an error and the function returns Nothing, which concatenates as empty text.
        zMod = vModify_AG(3, iPos - 1).Trim & ":" & vModify_AG(4, iPos - 1).Trim & " " & vModify_AG(5, iPos - 1).Trim & ":" & vModify_AG(6, iPos - 1).Trim & " " & vModify_AG(7, iPos - 1).Trim & ":" & vModify_AG(8, iPos - 1).Trim

        If vModify_AG(2, iPos - 1) = "EQUALS" Then
            zMod = zMod & " = " & vModify_AG(1, iPos - 1)
        ElseIf vModify_AG(2, iPos - 1) = "ADD" Then
            zMod = zMod & " + " & vModify_AG(1, iPos - 1)
        ElseIf vModify_AG(2, iPos - 1) = "MULTIPLY" Then
            zMod = zMod & " * " & vModify_AG(1, iPos - 1)
        Else
            zMod = ""
        End If

        If Not String.IsNullOrEmpty(zMod) Then
            zString = zMod & System.Environment.NewLine
        End If
        Create1ModLine = zString
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - create1ModLine", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Handles the keyword's EQUALS, ADD and MULTIPLY records after |iLastCopyPos| for grid zGrid.
    ''' When iLastCopyPos is 0 or less, the first such record is applied straight into sArr3d and
    ''' every later one becomes a line; otherwise every one becomes a line. The result is "MOD" plus
    ''' the lines, or empty.
    ''' </summary>
    Public Function CreateArrayStarModLines(zEclipse As String, zGrid As String, ByRef iLastCopyPos As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean) As String
        qOK = False
        ' L0 is the error handler here; it resumes at L2, so lines gathered before an error are
        ' still returned while qOK stays False.
        On Error GoTo L0
        Dim i As Integer
        Dim zString As String = ""
        Dim zLine As String
        zLine = ""
        Dim qCreated As Boolean
        qCreated = False
        zEclipse = zEclipse.ToUpper
        Dim qChangeSgu As Boolean
        For i = 1 To nModify_G

            ' zGrid is compared with an upper-cased column without being upper-cased itself, so
            ' callers must pass it in upper case; And evaluates all three tests.
            If vModify_AG(0, i - 1).ToUpper = zEclipse.ToUpper _
                And vModify_AG(9, i - 1) > Math.Abs(iLastCopyPos) _
                And vModify_AG(imagiRec_CG, i - 1).ToUpper = zGrid Then
                If vModify_AG(2, i - 1) = "EQUALS" Then

                    ' Once one record has been written as text, every later one must also be text
                    ' so the operations keep their input order.
                    If qCreated Or (Not qCreated And iLastCopyPos > 0) Then
                        zLine = zLine & Create1ModLine(i)
                        qCreated = True
                    Else
                        ' qChangeSgu receives the OK flag of the direct application and is used
                        ' only for the debug log.
                        Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sArr3d, qChangeSgu)
                        qCreated = True
                    End If
                ElseIf vModify_AG(2, i - 1) = "ADD" Or vModify_AG(2, i - 1) = "MULTIPLY" Then
                    If qCreated Or iLastCopyPos > 0 Then
                        zLine = zLine & Create1ModLine(i)

                    Else
                        Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sArr3d, qChangeSgu)
                        qCreated = True
                    End If

                End If
            End If
        Next
        qOK = True
        GoTo L2
L0:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - CreateArrayStarModLines", qChangeSgu)
        Resume L2
L2:
        If Not String.IsNullOrEmpty(zLine) Then

            zString = "MOD" & System.Environment.NewLine & zLine

        End If

        Return zString

    End Function
    ''' <summary>
    ''' Collects lines for every record of the keyword positioned after |iLastCopyPos|, with no grid
    ''' or operation filter; Create1ModLine drops any operation it cannot format.
    ''' </summary>
    Public Function CreateStarModLine(ByRef zEclipse As String, ByRef iLastCopyPos As Integer) As String
        On Error GoTo L1
        Dim i As Integer
        Dim zString As String = ""
        Dim zLine As String
        zLine = ""
        For i = 1 To nModify_G
            If vModify_AG(0, i - 1).ToUpper = zEclipse.ToUpper _
                And vModify_AG(9, i - 1) > Math.Abs(iLastCopyPos) Then

                zLine = zLine & Create1ModLine(i)

            End If
        Next
        If Not String.IsNullOrEmpty(zLine) Then
            ' The header differs from CreateArrayStarModLines: "*MOD" here, "MOD" there.
            zString = "*MOD" & System.Environment.NewLine & zLine
        End If
        CreateStarModLine = zString
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkstarModLine", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' For NTG and ACTNUM, replaces each cell still holding the undefined value with 1; other keys
    ''' are left as they are. Sizes come from the array's own bounds, not the grid.
    ''' </summary>
    Public Sub CreateArrayDefaultValue(ByRef zKey As String, ByRef iSect As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        Dim sdef As Single
        sdef = 1.0
        nx = UBound(sArr3d, 1) + 1
        ny = UBound(sArr3d, 2) + 1
        nz = UBound(sArr3d, 3) + 1

        If zKey = "NTG" Or zKey = "ACTNUM" Then
            For k = 1 To nz
                For j = 1 To ny
                    For i = 1 To nx
                        If sArr3d(i - 1, j - 1, k - 1) = sUnDefGridValue_CG Then
                            sArr3d(i - 1, j - 1, k - 1) = sdef
                        End If
                    Next
                Next
            Next
        End If
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - CreateArrayDefaultValue", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Applies modify record iModify (1-based) to sArr3d by operation: box operations and limits go
    ''' to set3DSingleArray, region operations to set3DRegionArray with the region from column
    ''' imagPos_CG.
    ''' </summary>
    Public Sub SetUpArrayFromZMODIFY(ByRef iModify As Integer, ByRef sRegnum(,,) As Single, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim qChangeSgu As Boolean
        Dim zKey As String = ""
        zKey = vModify_AG(2, iModify - 1)
        Dim zOp As String
        Dim x As Single
        Dim xl As Integer
        Dim yl As Integer
        Dim zl As Integer
        Dim xu As Integer
        Dim yu As Integer
        Dim zu As Integer
        Dim ReGion As Integer
        If zKey = "ADD" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Then
            zOp = vModify_AG(2, iModify - 1)
            ' The value column is converted to Single; a non-numeric entry raises an error that is
            ' logged, and qOK stays False.
            x = vModify_AG(1, iModify - 1)
            xl = vModify_AG(3, iModify - 1)
            xu = vModify_AG(4, iModify - 1)
            yl = vModify_AG(5, iModify - 1)
            yu = vModify_AG(6, iModify - 1)
            zl = vModify_AG(7, iModify - 1)
            zu = vModify_AG(8, iModify - 1)
            Call set3DSingleArray(zOp, x, xl, xu, yl, yu, zl, zu, sArr3d, qChangeSgu)
        ElseIf zKey = "ADDREG" Or zKey = "EQUALREG" Or zKey = "MULTIREG" Then
            zOp = vModify_AG(2, iModify - 1)
            x = vModify_AG(1, iModify - 1)
            ReGion = vModify_AG(imagPos_CG, iModify - 1)
            Call set3DRegionArray(zOp, x, ReGion, sRegnum, sArr3d, qChangeSgu)
        ElseIf zKey = "MULTFLT" And Not qIncFaults_G Then
            zOp = vModify_AG(2, iModify - 1)
            x = vModify_AG(1, iModify - 1)
            xl = vModify_AG(3, iModify - 1)
            xu = vModify_AG(4, iModify - 1)
            yl = vModify_AG(5, iModify - 1)
            yu = vModify_AG(6, iModify - 1)
            zl = vModify_AG(7, iModify - 1)
            zu = vModify_AG(8, iModify - 1)
            Call set3DSingleArray(zOp, x, xl, xu, yl, yu, zl, zu, sArr3d, qChangeSgu)
        ElseIf zKey = "MAXVALUE" Or zKey = "MINVALUE" Then
            zOp = vModify_AG(2, iModify - 1)
            x = vModify_AG(1, iModify - 1)
            xl = vModify_AG(3, iModify - 1)
            xu = vModify_AG(4, iModify - 1)
            yl = vModify_AG(5, iModify - 1)
            yu = vModify_AG(6, iModify - 1)
            zl = vModify_AG(7, iModify - 1)
            zu = vModify_AG(8, iModify - 1)
            Call set3DSingleArray(zOp, x, xl, xu, yl, yu, zl, zu, sArr3d, qChangeSgu)
        End If
        ' qOK mirrors the callee's flag; an operation that matches no branch leaves qChangeSgu
        ' False, so qOK is False.
        qOK = qChangeSgu
L0:
        Exit Sub
L1:
        zOp = "DEBUG"
        DataImporterDebug(zOp, ErrorToString & " in CommonProcessor - SetUpArrayFromZMODIFY", qChangeSgu)
        Resume L0
    End Sub
    ''' <summary>
    ''' Fills the record's box with values read at the record's position (column 9). The box volume
    ''' sets how many are read; example: x 1..2, y 1..3, z 1..1 gives k = 6.
    ''' </summary>
    Public Sub setUpArrayFromZMODIFYGET(ByVal iModify As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim j As Integer
        Dim qChangeSgu As Boolean
        Dim iPos As Integer
        Dim xl As Integer
        Dim yl As Integer
        Dim zl As Integer
        Dim xu As Integer
        Dim yu As Integer
        Dim zu As Integer
        Dim i As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim searchPos As Integer
        Dim arr() As Single
        ReDim arr(0)
        xl = vModify_AG(3, iModify - 1)
        xu = vModify_AG(4, iModify - 1)
        yl = vModify_AG(5, iModify - 1)
        yu = vModify_AG(6, iModify - 1)
        zl = vModify_AG(7, iModify - 1)
        zu = vModify_AG(8, iModify - 1)
        searchPos = vModify_AG(9, iModify - 1)
        i = xu - xl + 1
        l = yu - yl + 1
        m = zu - zl + 1
        k = i * l * m
        ReDim arr(k - 1)
        ' Values are placed with x varying fastest, then y, then z: arr(0) → (1,1,1), arr(1) →
        ' (2,1,1), arr(2) → (1,2,1).
        Call getEclipseArray(searchPos, k, arr, iPos, qChangeSgu)
        j = 0
        ' l and m are reused as loop counters here after giving the box extents for k.
        For n = zl To zu
            For m = yl To yu
                For l = xl To xu
                    j = j + 1
                    If j > k Then
                        sArr3d(l - 1, m - 1, n - 1) = 0
                    Else : sArr3d(l - 1, m - 1, n - 1) = arr(j - 1)
                    End If

                Next
            Next
        Next
        qOK = qChangeSgu

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - setUpArrayFromZMODIFYGET", qChangeSgu)
        Resume L0
    End Sub
    ''' <summary>
    ''' For a special keyword, fills the whole grid with its default value and sets qSpecial; for
    ''' any other key the array is left as is and qOK stays False, so callers should test qSpecial.
    ''' </summary>
    Public Sub CheckforSpecials(ByRef zGrid As String, ByRef zKey As String, ByRef iSect As Integer, ByRef sarr(,,) As Single, ByRef qSpecial As Boolean, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim sDefault As Single
        Dim Sopt As String = ""
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        qSpecial = False
        If CheckIfSpecialArray(zKey, iSect) Then
            sDefault = DefaultArrayValue(zKey, iSect)
            Call getGridDimensions(zGrid, Sopt, nx, ny, nz, qHaveGrid)
            ' With dual porosity on both porosity and grid, NTG fills only the upper half of
            ' layers; integer division makes 7 layers give 3.
            If QDPORO_G And QDPGRD_G Then
                If zKey = "NTG" Then nz = nz \ 2
            End If

            Call set3DSingleArray("EQUALS", sDefault, 1, nx, 1, ny, 1, nz, sarr, qHaveGrid)
            qSpecial = True
        End If
        ' qOK is the flag returned by set3DSingleArray.
        qOK = qHaveGrid
L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkforSpecials", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Returns the fill value for a special array by section and key prefix, or the undefined value
    ''' when no rule matches. EDIT keys beginning with TRAN get -1; the other listed cases get 1.
    ''' </summary>
    Public Function DefaultArrayValue(ByRef zKey As String, ByRef iSect As Integer) As Single

        On Error GoTo L0
        Dim nChars As Integer
        Dim zShort As String = ""
        Dim zShort2 As String = ""
        Dim sdef As Single
        sdef = sUnDefGridValue_CG
        If String.IsNullOrEmpty(zKey) Then
            nChars = 0
        Else
            nChars = zKey.Length
        End If
        ' Keys shorter than the prefix are compared whole, as in CheckIfSpecialArray.
        If nChars > 3 Then zShort = zKey.Substring(0, 4) Else zShort = zKey
        If nChars > 5 Then zShort2 = zKey.Substring(0, 6) Else zShort2 = zKey


        If iSect = 2 Then
            If zShort = "MULT" Or zKey = "FLUXNUM" Or zKey = "MULTNUM" Or zKey = "OPERNUM" Then
                sdef = 1
            End If
        ElseIf iSect = 3 Then
            If zShort = "TRAN" Then
                sdef = -1
            ElseIf zShort = "PORV" Then
                sdef = 1
            ElseIf zShort = "MULT" Then
                sdef = 1
            End If
        ElseIf iSect = 5 Then
            If zShort2 = "SATNUM" Or zShort2 = "PVTNUM" Or zShort2 = "IMBNUM" Or zShort2 = "EQLNUM" Or zShort2 = "FIPNUM" Or zShort2 = "EOSNUM" Then
                sdef = 1
            End If
        End If

        DefaultArrayValue = sdef
        Exit Function
L0:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - DefaultArrayValue", Nothing)
        ' On error the value set so far is returned, normally the undefined value.
        Resume L2
L2:
        DefaultArrayValue = sdef
    End Function

    ''' <summary>
    ''' Scans records from the last to the first and returns column 9 of the last ADDREG, EQUALREG,
    ''' MULTIREG or COPYREG record for the keyword, or 0 if there is none. Column 0 is upper-cased
    ''' but zEclipse is not, so it must already be upper case.
    ''' </summary>
    Public Function getLastREGpos(ByRef zEclipse As String) As Integer
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        j = 0
        For i = nModify_G To 1 Step -1
            If vModify_AG(0, i - 1).ToUpper = zEclipse _
                And (vModify_AG(2, i - 1).ToUpper = "ADDREG" _
                Or vModify_AG(2, i - 1).ToUpper = "EQUALREG" _
                Or vModify_AG(2, i - 1).ToUpper = "MULTIREG" _
                Or vModify_AG(2, i - 1).ToUpper = "COPYREG") Then
                j = vModify_AG(9, i - 1)
                Exit For
            End If
        Next
        getLastREGpos = j
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - getLastREGPos", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Returns column 9 of the last COPY or COPYBOX record whose column 1 names the keyword, or 0.
    ''' Unlike the other scans it matches column 1, not column 0, and skips records with an empty
    ''' column 1 or 2.
    ''' </summary>
    Public Function getLastCOPYpos(ByRef zEclipse As String) As Integer
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        j = 0
        For i = nModify_G To 1 Step -1
            If Not String.IsNullOrEmpty(vModify_AG(1, i - 1)) And Not String.IsNullOrEmpty(vModify_AG(2, i - 1)) Then
                If vModify_AG(1, i - 1).ToString.ToUpper = zEclipse _
                    And (vModify_AG(2, i - 1).ToUpper = "COPY" _
                    Or vModify_AG(2, i - 1).ToUpper = "COPYBOX") Then

                    j = vModify_AG(9, i - 1)
                    Exit For
                End If
            End If
        Next
        getLastCOPYpos = j
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - getLastCOPYPos", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Returns column 9 of the last GET record for the keyword, or 0 if there is none; zEclipse
    ''' must be upper case.
    ''' </summary>
    Public Function getLastGETpos(ByRef zEclipse As String) As Integer
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        j = 0
        For i = nModify_G To 1 Step -1
            If vModify_AG(0, i - 1).ToUpper = zEclipse _
                And vModify_AG(2, i - 1).ToUpper = "GET" Then
                j = vModify_AG(9, i - 1)
                Exit For

            End If
        Next
        getLastGETpos = j
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - getLastGETPos", Nothing)
        Resume L0
    End Function

    ''' <summary>
    ''' Returns the position of the last non-COPY record for this keyword and grid lying strictly
    ''' before iSearchPos in absolute value; example: records at 40, 55 and 70 with iSearchPos 60
    ''' give 55. If none qualifies, the keyword's own position from getKwordPos is used.
    ''' </summary>
    Public Function getLastKRecPos(ByRef zEclipse As String, ByRef zGrid As String, ByRef iSearchPos As Integer) As Integer

        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        j = 0
        For i = nModify_G To 1 Step -1
            If vModify_AG(0, i - 1).ToUpper = zEclipse _
                And vModify_AG(2, i - 1).ToUpper <> "COPY" _
                And Math.Abs(vModify_AG(9, i - 1)) < Math.Abs(iSearchPos) _
                And vModify_AG(imagiRec_CG, i - 1).ToUpper = zGrid Then

                j = vModify_AG(9, i - 1)
                Exit For

            End If
        Next
        If j = 0 Then
            j = getKwordPos(zEclipse, zGrid)
        End If

        getLastKRecPos = j
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - getLastKRecPos", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Returns column 9 of the last MINVALUE or MAXVALUE record for the keyword, or 0.
    ''' </summary>
    Private Function getLastLIMITpos(ByRef zEclipse As String) As Integer
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        j = 0
        For i = nModify_G To 1 Step -1
            If (vModify_AG(0, i - 1).ToUpper = zEclipse) _
                    And (vModify_AG(2, i - 1).ToUpper = "MINVALUE" Or vModify_AG(2, i - 1).ToUpper = "MAXVALUE") Then
                j = vModify_AG(9, i - 1)
                Exit For
            End If
        Next
        getLastLIMITpos = j
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in getLastLimitPos", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Chooses where array processing for a keyword stops: the largest of its last GET, COPY,
    ''' region and limit positions. Example: GET 120, COPY 0, REG 150, LIMIT 90 give 150; if all are
    ''' 0, the value from iSections_AG(1, iSect - 1) is used.
    ''' </summary>
    Public Function getProcessArrayStopPos(ByRef iSect As Integer, ByRef zKey As String) As Integer
        On Error GoTo L1
        Dim iStopPos As Integer
        Dim iGetPos As Integer
        Dim iRegPos As Integer
        Dim iLimitPos As Integer
        If QDPORO_G Then
            ' In dual-porosity mode the modify records are not consulted and the value from
            ' iSections_AG is always used.
            iStopPos = iSections_AG(1, iSect - 1)
        Else
            iGetPos = getLastGETpos(zKey)
            iStopPos = getLastCOPYpos(zKey)
            iRegPos = getLastREGpos(zKey)
            iLimitPos = getLastLIMITpos(zKey)

            If iGetPos > iStopPos Then iStopPos = iGetPos
            If iRegPos > iStopPos Then iStopPos = iRegPos
            If iLimitPos > iStopPos Then iStopPos = iLimitPos
            If iStopPos = 0 Then iStopPos = iSections_AG(1, iSect - 1)
        End If
        getProcessArrayStopPos = iStopPos
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - getProcessArrayStopPos", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Counts, or when zModify is not empty replaces with 1, the undefined cells in a flat array.
    ''' The element count is nx × ny × nz, or nx × ny when zKey is empty.
    ''' </summary>
    Public Sub checkArrayValues(ByRef zKey As String, ByRef zGrid As String, ByRef sarr() As Single,
                                ByRef zModify As String, ByRef qOK As Boolean,
                                Optional ByRef qDualPoro As Boolean = False)

        qOK = False
        On Error GoTo L1
        Dim ii As Integer
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        Dim n As Integer
        Dim sValUnDef As Single
        Dim sVar As Single
        Dim qModifyArray As Boolean
        Dim zError As String = ""
        Call getGridDimensions(zGrid, zError, nx, ny, nz, qHaveGrid)
        If Not String.IsNullOrEmpty(zModify) Then qModifyArray = True Else qModifyArray = False
        ' Dual porosity halves the layer count, keeping at least 1 layer.
        If QDPORO_G Then
            nz = nz \ 2
            If nz < 1 Then nz = 1

        End If

        If String.IsNullOrEmpty(zKey) Then
            n = nx * ny
            ' An empty key means a single-layer array; ReDim Preserve resizes it to nx × ny,
            ' dropping elements beyond that.
            ReDim Preserve sarr(n - 1)
        Else
            n = nx * ny * nz
        End If

        If qModifyArray Then
            sValUnDef = sUnDefGridValue_CG
            sVar = 1
            Call ModifyArray(n, sValUnDef, sVar, sarr, ii, qHaveGrid)
        Else
            ii = checkArray(sarr, n, sUnDefGridValue_CG)
        End If
        If String.IsNullOrEmpty(zModify) Then
            ' The warning appears only when some but not all cells are undefined: with n = 100, ii
            ' = 5 warns and ii = 100 does not; in silent mode the text goes to the debug log
            ' instead.
            If ii > 0 And ii < n Then
                zError = "WARNING: Missing data for array " & zKey & System.Environment.NewLine & ii.ToString & " values are not defined." & System.Environment.NewLine & "Please check the original Eclipse data"
                If Not ECLipse2Imex.qSilent_G Then MsgBox(zError) Else DataImporterDebug("DEBUG", zError & " in CommonProcessor - checkArrayValues", qHaveGrid)
            End If
        End If
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkArrayValues", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' In section 2 for dual-porosity grid keywords, copies layers 1 to CInt(NDIVIZ_G / 2) onto the
    ''' layers after them wherever those are still undefined; example: NDIVIZ_G = 10 gives k3 = 5,
    ''' so layer 3 fills layer 8.
    ''' </summary>
    Public Sub processDPGRIDArray(ByRef zKey As String, ByRef iSect As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim i1 As Integer
        Dim j1 As Integer
        Dim i2 As Integer
        Dim j2 As Integer
        Dim k2 As Integer
        Dim k3 As Integer
        Dim ix As Integer
        Dim iy As Integer
        Dim iz As Integer
        Dim sarr3(,,) As Single
        Dim qBox As Boolean
        Dim sUndef As Single
        If iSect = 2 Then
            If checkIfDPGRIDArray(zKey) Then
                i1 = 1
                j1 = NDIVIX_G
                k = 1
                k2 = NDIVIY_G
                i = 1
                k3 = CInt(NDIVIZ_G / 2)
                i2 = 1
                j2 = 1
                j = k3 + 1
                ' A snapshot is the source because the destination is sArr3d itself; for ACTNUM
                ' the write-back into the source lands in this discarded copy, so only the lower
                ' half of sArr3d changes.
                ReDim sarr3(NDIVIX_G - 1, NDIVIY_G - 1, NDIVIZ_G - 1)
                For ix = 1 To NDIVIX_G
                    For iy = 1 To NDIVIY_G
                        For iz = 1 To NDIVIZ_G
                            sarr3(ix - 1, iy - 1, iz - 1) = sArr3d(ix - 1, iy - 1, iz - 1)
                        Next
                    Next
                Next
                sUndef = sUnDefGridValue_CG
                ' Arguments map to source box x 1..NDIVIX_G, y 1..NDIVIY_G, z 1..k3, placed at (1,
                ' 1, k3 + 1); sArr3d must be at least NDIVIX_G × NDIVIY_G × NDIVIZ_G.
                Call conditionalcopy3DArrayBox(zKey, sarr3, i1, j1, k, k2, i, k3, i2, j2, j, sUndef, sArr3d, qBox)


            End If
        End If
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - processDPGRIDArray", qBox)
        Resume L0
    End Sub
    Public Sub processSpeicalPROPArray(ByRef zKey As String, ByRef zGrid As String, ByRef iSect As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim qHaveGrid As Boolean
        Dim zGridname As String
        Dim ztemp As String


        zGridname = ""
        Call getGridDimensions(zGrid, zGridname, nx, ny, nz, qHaveGrid)
        ' And binds tighter than Or, so this matches SWU in any section but SGU only in section 4;
        ' each defined value v becomes 1 - v (0.8 becomes 0.2).
        If zKey = "SWU" Or zKey = "SGU" And iSect = 4 Then
            If nx > 0 And ny > 0 And nz > 0 Then
                For k = 1 To nz
                    For j = 1 To ny
                        For i = 1 To nx
                            If sArr3d(i - 1, j - 1, k - 1) <> sUnDefGridValue_CG Then
                                sArr3d(i - 1, j - 1, k - 1) = 1 - sArr3d(i - 1, j - 1, k - 1)
                            End If
                        Next
                    Next
                Next
            End If
        End If
        ' Same precedence: PCW in any section, PCG only in section 4; defined values are converted
        ' as pressures using zUnits_G.
        If zKey = "PCW" Or zKey = "PCG" And iSect = 4 Then

            For k = 1 To nz
                For j = 1 To ny
                    For i = 1 To nx
                        If sArr3d(i - 1, j - 1, k - 1) <> sUnDefGridValue_CG Then
                            sArr3d(i - 1, j - 1, k - 1) = convertValue("PRES", "", zUnits_G, sArr3d(i - 1, j - 1, k - 1))
                        End If
                    Next
                Next
            Next
        End If

        ' Negative values become -1 for these saturation keys, including cells still holding the
        ' undefined value; SWU was flipped above, so an input of 1.2 becomes -0.2 and then -1.
        If zKey = "SWATINIT" Or zKey = "SWCR" Or zKey = "SOGCR" Or zKey = "SOWCR" Or zKey = "SGCR" Or zKey = "SWL" Or zKey = "SGL" Or zKey = "SWU" Then
            For k = 1 To nz
                For j = 1 To ny
                    For i = 1 To nx
                        If sArr3d(i - 1, j - 1, k - 1) < 0 Then
                            sArr3d(i - 1, j - 1, k - 1) = -1
                        End If
                    Next
                Next
            Next
        End If
        If zKey = "SGU" Or zKey = "KRW" Or zKey = "KRO" Or zKey = "KRG" Or zKey = "KRWR" Or zKey = "KRGR" Or zKey = "KRORW" Or zKey = "KRORG" Then
            For k = 1 To nz
                For j = 1 To ny
                    For i = 1 To nx
                        If sArr3d(i - 1, j - 1, k - 1) < 0 Then
                            sArr3d(i - 1, j - 1, k - 1) = -1
                        End If
                    Next
                Next
            Next
        End If
        qOK = True

L0:
        Exit Sub
L1:
        ztemp = "DEBUG"
        DataImporterDebug(ztemp, ErrorToString & " in CommonProcessor - processSpeicalPROPArray", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Same dispatch by section number, using the dual-porosity tests; other section numbers return
    ''' False.
    ''' </summary>
    Public Function checkIfDualPoroArray(ByRef iSect As Integer, ByRef zKey As String) As Boolean

        On Error GoTo L1
        checkIfDualPoroArray = False

        If iSect = 2 Then
            checkIfDualPoroArray = checkIfDualPoroGRIDArray(zKey)
        ElseIf iSect = 3 Then
            checkIfDualPoroArray = checkIfDualPoroEDITArray(zKey)
        ElseIf iSect = 4 Then
            checkIfDualPoroArray = checkifDualPoroPROPSArray(zKey)
        ElseIf iSect = 5 Then
            checkIfDualPoroArray = checkIfDualPoroREGIONSArray(zKey)
        ElseIf iSect = 6 Then
            checkIfDualPoroArray = checkIfDualPoroSOLUTIONArray(zKey)
        ElseIf iSect = 8 Then
            checkIfDualPoroArray = checkIfDualPoroSCHEDULEArray(zKey)
        End If

L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkifDualPoroArray", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' For ACTNUM in section 2, reads the GLOBAL DPNUM array, which defaults to 1 where not given.
    ''' Where DPNUM is 0 and the upper-half cell is active, the matching lower-half cell k + k3 is
    ''' made inactive; example: k3 = 5 and DPNUM(3,4,2) = 0 set ACTNUM(3,4,7) to 0.
    ''' </summary>
    Public Sub ProcessDPNUMArray(ByRef zKey As String, ByRef iSect As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim i1 As Integer
        Dim j1 As Integer
        Dim k2 As Integer
        Dim k3 As Integer

        Dim nx As Integer
        Dim ny As Integer
        Dim nz As Integer
        Dim iStopPos As Integer
        Dim zGridName As String = ""
        Dim qHaveGrid As Boolean
        Dim qArrayFlag As Boolean
        Dim sarr(,,) As Single
        Dim zNewKey As String
        Dim zGlobal As String

        If iSect = 2 Then
            i1 = 1
            j1 = NDIVIX_G
            k = 1
            k2 = NDIVIY_G
            i = 1
            k3 = CInt(NDIVIZ_G / 2)
            iStopPos = getProcessArrayStopPos(iSect, zKey)
            ' nx and ny come from the GLOBAL grid while the layer split k3 comes from NDIVIZ_G, so
            ' both must describe the same grid.
            Call recordEclipseKeys.getGridDimensions("GLOBAL", zGridName, nx, ny, nz, qHaveGrid)
            Call reDimArrays.allocate3DSingleArray(nx, ny, nz, True, 1.0, sarr, qHaveGrid)
            zNewKey = "DPNUM"
            zGlobal = "GLOBAL"
            Call ArrayProcessor.getProcessedArray(zNewKey, zGlobal, iSect, iStopPos, sarr, qArrayFlag, qHaveGrid)
            For i = 1 To nx
                For j = 1 To ny
                    For k = 1 To k3
                        If sarr(i - 1, j - 1, k - 1) = 0 Then

                            If sArr3d(i - 1, j - 1, k - 1) = 1 Then
                                sArr3d(i - 1, j - 1, k + k3 - 1) = 0
                            End If
                        End If
                    Next
                Next
            Next

        End If

        qOK = True

L0:
        Exit Sub
L1:
        zGlobal = "DEBUG"
        DataImporterDebug(zGlobal, ErrorToString & " in CommonProcessor - processDPNUMArray", qHaveGrid)
        Resume L0
    End Sub
    ''' <summary>
    ''' Returns how many of the first nArr elements hold exactly the undefined value
    ''' sUnDefGridValue_CG.
    ''' </summary>
    Public Function checkArray(ByRef sarr() As Single, ByRef nArr As Integer, ByRef sUndef As Single) As Integer
        checkArray = 0
        On Error GoTo L1
        Dim i As Integer
        Dim n As Integer
        n = 0
        For i = 1 To nArr
            If sarr(i - 1) = sUnDefGridValue_CG Then
                n = n + 1
            End If
        Next
        checkArray = n
L0:
        Exit Function
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - checkArray", Nothing)
        Resume L0
    End Function
    ''' <summary>
    ''' Replaces each of the first nArr elements holding the undefined value with sVar and returns
    ''' the number replaced in nCount.
    ''' </summary>
    Public Sub ModifyArray(ByRef nArr As Integer, ByRef sUndef As Single, ByRef sVar As Single, ByRef sarr() As Single, ByRef nCount As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1
        Dim i As Integer

        nCount = 0
        For i = 1 To nArr
            If sarr(i - 1) = sUnDefGridValue_CG Then
                nCount = nCount + 1
                sarr(i - 1) = sVar
            End If
        Next
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString & " in CommonProcessor - ModifyArray", Nothing)
        Resume L0
    End Sub

End Module
