' Drives the translation of parsed Eclipse keyword sections into IMEX output and holds helpers for
' individual keywords. TransLateToImex runs three stages in order: direct translation, tidying,
' then writing the file. TransLateDirectToImex walks the nine sections and sends each keyword down
' a fallback chain: direct, null, indirect, then unknown. The helpers read and write module-level
' `_G` and `_AG` globals, such as the box limits, the target list and the ROCKOPTS options, and
' flag the source lines they consume as translated. Each routine catches runtime errors with On
' Error, reports them through DataImporterDebug and returns with its qOK flag still False.
Option Strict Off
Option Explicit On

Partial Module ECLipse2Imex

    ''' <summary>
    ''' For each of the NANAQU analytic aquifers, every AQUANCON, AQUCT, AQUFETP and AQUFLUX
    ''' occurrence is translated again with that aquifer index kk. An *AQLEAK *ON token is emitted
    ''' after each aquifer's keywords. AQUFET occurrences are handled once, after the aquifer loop.
    ''' qOK becomes True only when execution reaches the end without an error.
    ''' </summary>
    Public Sub TransLateEclipseKeysAQUIFERS(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo L1

        Dim i, ialloc, n, j, l, kk, ISet, nn, NANAQU, nAQUANCON, nAQUCT, nAQUFET, nAQUFETP, nAQUFLUX As Integer, qAllNan, qTauught As Boolean
        Dim zKey, zKeyIn As String, zKeyOut As String

        zKey = ""
        zKeyIn = ""
        zKeyOut = ""

        ' The counts are copied from the globals once, so the loop bounds stay fixed for the whole
        ' pass.
        NANAQU = NANAQU_G
        nAQUANCON = nAQUANCON_G
        nAQUCT = nAQUCT_G
        nAQUFET = nAQUFET_G
        nAQUFETP = nAQUFETP_G
        nAQUFLUX = nAQUFLUX_G

        For kk = 1 To NANAQU
            qAllNan = True

            For i = 1 To nAQUANCON
                ' The occurrence tables are zero-based in their second index, while the loops
                ' count from 1. Row 0 supplies the value passed on as l.
                l = iAQUANCON_AG(0, i - 1)

                TransLateEclipseKeyAQUANCON(qComments, l, kk, nTrans, nTransKey, qAllNan, qTauught)
            Next i
            For i = 1 To nAQUCT
                l = iAQUCT_AG(0, i - 1)
                TransLateEclipseKeyAQUCT(qComments, l, kk, nTrans, nTransKey, qOK)
            Next i
            For j = 1 To nAQUFETP
                l = iAQUFETP_AG(0, j - 1)

                TransLateEclipseKeyAQUFETP(qComments, l, kk, nTrans, nTransKey, qTauught)
            Next j
            For n = 1 To nAQUFLUX
                l = iAQUFLUX_AG(0, n - 1)

                TransLateEclipseKeyAQUFLUX(qComments, l, kk, nTrans, nTransKey, qTauught)
            Next n

            ' The leak switch is written once per aquifer, after all of that aquifer's connection
            ' and property keywords, into the IMEX grid key buffers.
            zKey = "*AQLEAK *ON"
            zKeyOut = ""
            ISet = 0
            TransLateTokenToImex(0, 0, 0, zKey, zKeyOut, ISet, zKeyIn, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, ialloc, nn, qTauught)
        Next kk
        ' kk holds the value the finished For loop left behind: NANAQU + 1, or 1 when NANAQU is 0.
        For j = 1 To nAQUFET
            l = iAQUFET_AG(0, j - 1)

            TransLateEclipseKeyAQUFET(qComments, l, kk, nTrans, nTransKey, qTauught)
        Next j


        qOK = True
L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysAQUIFERS", qTauught)
        Resume L0
    End Sub

    ''' <summary>
    ''' Puts prompt, key and a newline in front of the existing text, so the newest message is
    ''' always on top. For example, a box holding 1200 characters is first cut to its first 100
    ''' characters, and the new line is then added in front of those.
    ''' </summary>
    Public Sub UpdateMessage(ByRef iText As Windows.Forms.TextBox, ByRef zPrompt As String, ByRef zKey As String)
        On Error GoTo L1

        Dim nn As Integer
        Dim qTauught As Boolean
        Dim zString As String = iText.Text

        ' Nothing or empty text counts as length 0, so no truncation takes place.
        If (String.IsNullOrEmpty(zString)) Then
            nn = 0
        Else
            nn = zString.Length
        End If

        If (nn > 1000) Then
            zString = zString.Substring(0, 100)
        End If

        zString = zPrompt & zKey & Environment.NewLine & zString

        iText.Text = zString

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - UpdateMessage", qTauught)
        Resume L0
    End Sub

    ''' <summary>
    ''' Walks the i/j/k box with i varying fastest, which matches the flat layout of sarr, and
    ''' builds a multiplier array satr of the same length. A cell is scaled only when its block
    ''' value from getBlockCV is nonzero and its magnitude is below sarr. The output, a *VOLMOD
    ''' header and the array, is written only if at least one cell was scaled.
    ''' </summary>
    Public Sub UpDatePoreVolume(ByRef sarr As Single(), ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef SBGName As String, ByRef qok As Boolean)
        On Error GoTo L1

        Dim a As Double
        Dim qChange As Boolean = False
        Dim i, j, k, ss, ii, length As Integer
        Dim zKey, zKeyIn, zKeyOut As String
        Dim iAlloc_1, nVal, nTok As Integer, qTauught As Boolean
        Dim qOK_1 As Boolean

        ' satr has the same size as sarr. A box holding more cells than sarr raises an index
        ' error, which is handled at L1.
        length = UBound(sarr) + 1
        Dim satr(length - 1) As Single

        ss = 0
        For k = kL To kU
            For j = jL To jU
                For i = iL To iU
                    ss = ss + 1
                    a = getBlockCV(i, j, k)
                    If a <> 0 Then
                        ' A negative block value is compared by its magnitude.
                        If a < 0 Then a = Math.Abs(a)

                        If sarr(ss - 1) > 0 Then
                            sarr(ss - 1) = sarr(ss - 1)
                        End If

                        ' Worked example: sarr = 2.0 and a = 1.0 give 2.0 / 0.9999 ≈ 2.0002. With
                        ' a = 3.0 the multiplier is 1, because the block already exceeds the
                        ' value.
                        If a < sarr(ss - 1) Then
                            satr(ss - 1) = sarr(ss - 1) / (a * 0.9999)
                            qChange = True
                        Else
                            satr(ss - 1) = 1
                        End If
                    Else
                        satr(ss - 1) = 1
                    End If
                Next i
            Next j
        Next k

        ' When no cell needed scaling, nothing is emitted.
        If qChange Then
            If QDPORO_G Then 'DUAL POROSITY/PERM in Eclipse
                ' In dual porosity, a box starting in the upper half of the layers is treated as
                ' fracture. For example, NDIVIZ_G = 20 with kL = 11 gives *FRACTURE, while kL = 10
                ' gives *MATRIX.
                If kL > NDIVIZ_G / 2 Then
                    zKey = "*VOLMOD *FRACTURE " & "*SBG " & SBGName & "    " & "*ALL"
                Else
                    zKey = "*VOLMOD *MATRIX " & "*SBG " & SBGName & "    " & "*ALL"
                End If
            Else
                zKey = "*VOLMOD *SBG " & SBGName & "    " & "*ALL"
            End If

            zKeyIn = ""
            zKeyOut = ""
            nVal = 2
            ' The keyword line is emitted first, then the whole multiplier array with its element
            ' count. The order matters because the array follows its header in the output.
            TransLateToken(0, 0, 0, zKey, zKeyOut, 0, zKeyIn, nVal, iAlloc_1, nTok, qok)

            nVal = UBound(satr) + 1
            iAlloc_1 = 2
            TransLateArray(satr, nVal, iAlloc_1, qOK_1)
        End If

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - UpDatePoreVolume", qOK_1)
        Resume L0
    End Sub

    ''' <summary>
    ''' Maintains a two-column list of target and well pairs in zWellTargList_AG; nWellTargList_G is
    ''' the row count and mWellTargList_G the capacity. An empty zWell blanks every row whose target
    ''' matches. Otherwise the pair goes into the first row with a blank target, or is appended at
    ''' the end. Existing pairs are not searched, so the same pair can be stored more than once.
    ''' </summary>
    Public Sub UpdateTargList(ByRef zTarg As String, ByRef zWell As String)
        On Error GoTo L2

        Dim zbuffer As String = ""

        Dim n, ns, i, nh As Integer
        Dim qTauught As Boolean

        n = 0 ' default to saved state not found
        ns = 0 ' default to reserved state not found
        nh = nWellTargList_G ' total number of saved states in list

        If zWell = "" Then ' removal of target with no wells!!!
            If (nh > 0) Then
                For i = 1 To nh
                    zbuffer = zWellTargList_AG(i - 1, 0) ' first check saved state list
                    If (zTarg = zbuffer) Then ' you are plurrged
                        ' Blanked rows are still counted in nWellTargList_G and can be reused by a
                        ' later call that supplies a well.
                        zWellTargList_AG(i - 1, 0) = ""
                        zWellTargList_AG(i - 1, 1) = ""
                    End If
                Next
            End If
        Else
            If (nh > 0) Then
                For i = 1 To nh
                    zbuffer = zWellTargList_AG(i - 1, 0) ' first check saved state list
                    If (n = 0) Then ' see if re-use can be reinstated
                        ' The first blank target slot wins, and the search stops there.
                        If (zbuffer = "") Then
                            n = i
                            Exit For
                        End If
                    End If
                Next
            End If

            If (ns = 0) Then ' not a reserved state
                If (n = 0) Then
                    nh = nh + 1
                    ' When the list is full, capacity grows to the new count plus 9. For example,
                    ' a full list of 10 rows becomes 20 rows when the 11th pair arrives, and the
                    ' old rows are copied into the new array.
                    If (nh > mWellTargList_G) Then
                        mWellTargList_G = nh + 9
                        Dim zNewList(mWellTargList_G - 1, 1) As String
                        If zWellTargList_AG IsNot Nothing Then
                            ' Math.Min keeps the copy inside the bounds of both the old array and
                            ' the new one.
                            For i = 0 To Math.Min(zWellTargList_AG.GetUpperBound(0), mWellTargList_G - 1)
                                zNewList(i, 0) = zWellTargList_AG(i, 0)
                                zNewList(i, 1) = zWellTargList_AG(i, 1)
                            Next
                        End If
                        zWellTargList_AG = zNewList
                    End If
                    zWellTargList_AG(nh - 1, 0) = zTarg
                    zWellTargList_AG(nh - 1, 1) = zWell
                    nWellTargList_G = nh
                Else
                    zWellTargList_AG(n - 1, 0) = zTarg
                    zWellTargList_AG(n - 1, 1) = zWell
                End If
            End If
        End If

L1:
        Exit Sub
L2:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - updateTargList", qTauught)
        Resume L1
    End Sub

    ''' <summary>
    ''' Each stage runs only if the previous one reported success. qOK was set False first, so any
    ''' failed stage or error leaves it False.
    ''' </summary>
    Public Sub TransLateToImex(ByVal zOutFile As String, ByRef qNulls As Boolean, ByRef qComments As Boolean, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo L1

        Dim nTrans, nTransKeys As Integer, qTauught As Boolean

        ' The output directory, root name and file name are stored in globals before any stage
        ' runs.
        fromLibs.file_SplitPath(zOutFile, zFullPath_G, zRootName_G)
        zOutFile_G = zOutFile

        TransLateDirectToImex(qNulls, qComments, nTrans, nTransKeys, qTauught)
        If Not qTauught Then Exit Sub

        tidyTransLatedFile(qTauught)
        If Not qTauught Then Exit Sub

        OutputFile.WriteTransLatedFile(zOutFile, qTauught)
        If Not qTauught Then Exit Sub

        qOK = True
L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateToImex", qTauught)
        Resume L0
    End Sub

    ''' <summary>
    ''' Processes up to nine sections. Each section has iSections_AG entries giving its starting
    ''' keyword count (row 0), its first keyword position (row 2) and its last keyword position (row
    ''' 3). kk tracks how far the translated Eclipse lines have advanced, so comment lines lying
    ''' before a keyword's source line are emitted ahead of it. nTrans and nTransKeys accumulate
    ''' across all sections.
    ''' </summary>
    Public Sub TransLateDirectToImex(ByRef qNulls As Boolean, ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKeys As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo L2

        Dim i, nKey, iPos, nTransList, nss, kk, ll, j, nTransList_KW, nTransList_KEY As Integer, qTauught As Boolean, dt As TimeSpan
        Dim iDirect, iLine, Count, nKw, l, nTransInd, nTransKeyInd, nSkip As Integer
        Dim qNullDone, qIndirectDone As Boolean
        Dim zLine, zKey As String

        zLine = ""
        zKey = ""

        Dim t1 As DateTime

        nss = 9 'Number of Self Contained Sections
        kk = 1

        If Not qSilent_G Then
        End If

        For i = 1 To nss
            IsSect_G = i
            t1 = DateTime.Now
            If Not qSilent_G Then
                UpdatePercentBar(i, nss, False, frmECL, "")
            End If

            nKey = iSections_AG(0, i - 1)
            iPos = iSections_AG(2, i - 1)
            nTransList = iSections_AG(3, i - 1)
            If (iPos > 0 And nTransList > 0) Then
                zLine = zECLSections_AG(i - 1)
                kk = nKey 'Current aount of filled Self Contained Section array 
                nTransList_KW = 0
                nTransList_KEY = 0
                zGrid_G = "GLOBAL"
                resetEclipseBoxLimits(zGrid_G, qTauught)
                ' Box limits are reset to the global grid at the start of every section. From the
                ' second section on, the box size is also recomputed from the section's keyword
                ' count.
                If i > 1 Then setCurrentBoxSize(nKey, qTauught)

                For j = iPos To nTransList
                    zKey = zKeyWords_AG(j - 1)

                    ' Removes the 8-character "-- BREAK" suffix and stores the cleaned key back,
                    ' so later steps see the bare keyword.
                    If Right(zKey, 8) = "-- BREAK" Then
                        zKey = Left(zKey, Len(zKey) - 8)
                        zKeyWords_AG(j - 1) = zKey
                    End If

                    If Not qSilent_G Then
                        UpdateMessage(CType(frmECL.Controls("txtReport"), Windows.Forms.TextBox), "Processing: ", zKey)
                        Windows.Forms.Application.DoEvents()
                    End If

                    iLine = iKeyWords_AG(1, j - 1)
                    Count = 0
                    nKw = 0
                    l = 0
                    nTransInd = 0
                    nTransKeyInd = 0
                    nSkip = 0

                    If kk < iLine Then
                        TransLateComments(qComments, iLine, kk, i, Count, qTauught)
                    End If

                    ' Keywords already flagged in qKeyWords_AG skip translation and advance kk by
                    ' one line.
                    If Not qKeyWords_AG(j - 1) Then
                        checkDirectTransLateToImex(zKey, zLine, iDirect, ll, qTauught)

                        ' Fallback chain: a direct mapping is used first; then null handling; then
                        ' indirect translation; and only when none of these applies is the keyword
                        ' treated as unknown.
                        If iDirect > 0 Then
                            TransLateEclipseToImex(qComments, j, iDirect, i, ll, nKw, l, qTauught)
                        Else
                            TransLateNullKeyWords(qNulls, j, zKey, i, zLine, nKw, l, qNullDone, qTauught)
                            If Not qNullDone Then
                                TransLateIndirectToImex(qComments, zKey, zLine, j, nTransList, qIndirectDone, nTransInd, nTransKeyInd, qTauught)
                                If Not qIndirectDone Then
                                    TransLateUnknown(j, iLine, i, nSkip, qTauught)
                                End If
                            End If
                        End If

                        ' The lines consumed by this keyword (comments, direct or null
                        ' translation, indirect translation) set how far kk moves and add to the
                        ' running totals.
                        nTransList_KW = Count + nKw + nTransInd
                        nTrans = nTrans + nTransList_KW
                        nTransList_KEY = l + nTransKeyInd
                        nTransKeys = nTransKeys + nTransList_KEY
                    Else
                        nTransList_KW = 1
                    End If

                    ' nSkip is set only by the unknown-keyword path, so that lines which were not
                    ' translated are still stepped over.
                    kk = kk + nTransList_KW + nSkip
                    setEclipseGlobals(j, zKey, qTauught)
                    eraseDirect(zKey, j, qTauught)
                    ' A STOP or END keyword that is not the last keyword ends the run early. The
                    ' FHF and operate lists are written, and the method returns with qOK True
                    ' without post-processing the remaining sections. A STOP or END in the last
                    ' position follows the normal flow.
                    If j <> Number_KeyWords_G And (zKey = "STOP" Or zKey = "END") Then
                        OutputFHF(qTauught)
                        ' A failed output step jumps to the error report, so qOK stays False.
                        If Not qTauught Then GoTo L2

                        OutputOperateList(qTauught)
                        If Not qTauught Then GoTo L2

                        qOK = True

                        Dim t2 As DateTime = DateTime.Now
                        dt = t2.Subtract(t1)
                        Exit Sub
                    End If
                Next
            End If
            ' postProcessSection runs for every section, including those without keywords, and its
            ' counts are added to the totals.
            postProcessSection(qComments, i, nTransInd, nTransKeyInd, qTauught)
            nTrans = nTrans + nTransInd
            nTransKeys = nTransKeys + nTransKeyInd
            Dim t3 As DateTime = DateTime.Now
            dt = t3.Subtract(t1)
        Next
        qOK = True

L0:
        Exit Sub
L2:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateDirectToImex", qTauught)
        Resume L0
    End Sub

    ''' <summary>
    ''' Reads the ROCKOPTS argument lines into ZROPTM_G, ZROPTP_G and ZROPTT_G from their first
    ''' three tokens. A later non-comment line overwrites the values from an earlier one. Every line
    ''' in the range is flagged as translated, including "/" and comment lines.
    ''' </summary>
    Private Sub TransLateEclipseKeyROCKOPTS(ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo L1

        Dim j, n As Integer, qTauught As Boolean
        Dim ill, iul, kount, nTrans2, iuk, nTransKey2 As Integer

        Dim zLine As String = ""
        Dim ztmp(0) As String

        getEclipseKeywordLimits(iPos, ill, iul, iuk, kount, qTauught)

        FlagKeywordAsTransLated(iPos, ill, nTrans, nTransKey, qTauught)

        If kount > 0 Then
            For j = iul To iuk
                zLine = zEclipse_AG(j - 1)
                If zLine <> "/" Then
                    If Not checkIfCommentLine(zLine) Then
                        processEclipseArgumentLine(zLine, ztmp, n, qTauught)
                        If n > 0 Then
                            ZROPTM_G = ztmp(0)
                            If n > 1 Then
                                ZROPTP_G = ztmp(1)
                                If n > 2 Then
                                    ZROPTT_G = ztmp(2)
                                End If
                            End If
                        End If
                    End If
                End If

                FlagLineAsTransLated(j, nTrans, qTauught)
            Next j

            ' The comparison is case-insensitive because ZROPTM_G is upper-cased first. A STRESS
            ' option writes the warning block both into the translated output and into the debug
            ' log.
            If String.Compare(ZROPTM_G.ToUpper, "STRESS") = 0 Then
                Dim zWarning() = {"** WARNING UNSUPPORTED ARGUMENT FOR ROCKOPTS KEYWORD WARNING **", System.Environment.NewLine, "** STRESS option in ROCKOPTS not supported in IMEX. This option has been ignored and the table processed normally. **", System.Environment.NewLine, "** In the presence of ROCKOPTS STRESS and OVERBURD, a pressure is needed from OVERBURD table to calculate the effective overburden pressure for the *CROCKTAB table. **"}
                Dim zString As String = String.Concat(zWarning)
                Dim zKeyIn = String.Concat(System.Environment.NewLine, zString, System.Environment.NewLine)
                Dim zKeyOut = ""
                Dim zBuffer1 = ""
                TransLateToken(0, 0, 0, zKeyIn, zKeyOut, 0, zBuffer1, 3, nTrans2, nTransKey2, qTauught)
                DataImporterDebug("DEBUG", zString, qTauught)
            End If
        End If
        qOK = True
L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyROCKOPTS", qTauught)
        Resume L0
    End Sub

    ''' <summary>
    ''' Fills the global box limits pairwise from the BOX arguments: 2 tokens set X, 4 set X and Y,
    ''' 6 set X, Y and Z. A non-numeric pair leaves the previous limits in place. The box size is
    ''' recomputed after each argument line.
    ''' </summary>
    Public Sub TransLateEclipseKeyBOX(ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo L1

        Dim j, mm As Integer, qTauught As Boolean
        Dim ik, ill, iul, kount As Integer

        Dim zLine As String = ""
        Dim ztmp(0) As String

        getEclipseKeywordLimits(iPos, ill, iul, ik, kount, qTauught)
        FlagKeywordAsTransLated(iPos, ill, nTrans, nTransKey, qTauught)

        If kount > 0 Then
            For j = iul To ik
                zLine = zEclipse_AG(j - 1)

                If zLine <> "/" Then
                    If Not checkIfCommentLine(zLine) Then
                        getEclipseData.processEclipseArgumentLine(zLine, ztmp, mm, qTauught)

                        If mm >= 2 Then
                            ' And evaluates both operands, which is harmless here because mm >= 2
                            ' guarantees that both tokens exist.
                            If IsNumeric(ztmp(0)) And IsNumeric(ztmp(1)) Then
                                iboxXL_G = CInt(ztmp(0))
                                iboxXU_G = CInt(ztmp(1))
                            End If
                        End If

                        If mm >= 4 Then
                            If IsNumeric(ztmp(2)) And IsNumeric(ztmp(3)) Then
                                iboxYL_G = CInt(ztmp(2))
                                iboxYU_G = CInt(ztmp(3))
                            End If
                        End If

                        If mm >= 6 Then
                            If IsNumeric(ztmp(4)) And IsNumeric(ztmp(5)) Then
                                iboxZL_G = CInt(ztmp(4))
                                iboxZU_G = CInt(ztmp(5))
                            End If
                        End If
                        recordEclipseKeys.setCurrentBoxSize(j, qTauught)
                    End If
                End If

                FlagLineAsTransLated(j, nTrans, qTauught)
            Next j
        End If

        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyBOX", qTauught)
        Resume L0
    End Sub

    ''' <summary>
    ''' dGlobal changes only when a line holds exactly one numeric token, and the last such line
    ''' wins. A line with two tokens leaves dGlobal unchanged. Unlike the BOX and ROCKOPTS handlers,
    ''' comment lines here are not flagged as translated.
    ''' </summary>
    Public Sub TransLateRealGlobalKeyword(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef dGlobal As Double, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo L1

        Dim j, mm As Integer, qTauught As Boolean, ik, ill, iul, kount As Integer
        Dim zLine As String = ""
        Dim ztmp(0) As String

        getEclipseKeywordLimits(iPos, ill, iul, ik, kount, qTauught)
        FlagKeywordAsTransLated(iPos, ill, nTrans, nTransKey, qTauught)

        If kount > 0 Then
            For j = iul To ik
                zLine = zEclipse_AG(j - 1)
                If Not checkIfCommentLine(zLine) Then
                    getEclipseData.processEclipseArgumentLine(zLine, ztmp, mm, qTauught)
                    If mm = 1 And IsNumeric(ztmp(0)) Then dGlobal = CDbl(ztmp(0))
                    FlagLineAsTransLated(j, nTrans, qTauught)
                End If
            Next j
        End If
        qOK = True

L0:
        Exit Sub
L1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateRealGlobalKeyword", qTauught)
        Resume L0
    End Sub
End Module
