' Converts the Eclipse keywords EQUIL, TITLE, OPERATER and PVTW into IMEX keyword lines. Each
' routine calls getEclipseKeywordLimits for its keyword, walks zEclipse_AG from iR to iF, and
' sends comment lines to TransLateCommentsToImex. Data lines are split by
' processEclipseArgumentLine, and the results are written either at once through
' TransLateTokenToImex or TransLateTokenToImexOffset, or gathered into arrays and handed to
' InsertLines after the loop. The routines share module globals such as nPhase_G, zUnits_G,
' NTEQUL_G, NTPVT_G, QE300_G, qTITLE_G and AQUIFERUW. EQUIL must run with nPhase_G already set,
' and it finishes by passing its per-region columns to TransLateEclipseKeysDEPTH.
Imports System.Array

Partial Module ECLipse2Imex


    ''' <summary>
    ''' Reads one EQUIL record per equilibration region. The first record alone sets the *VERTICAL
    ''' initialization line. Every record adds *REFDEPTH, *REFPRES and contact or capillary-pressure
    ''' lines to separate arrays, and each array is inserted as a block after the loop, so all
    ''' REFDEPTH lines come before all REFPRES lines, and so on.
    ''' </summary>
    Public Sub TransLateEclipseKeyEQUIL(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        'PURPOSE: Translate Eclipse EQUIL keyword

        Dim iL As Integer = 0
        Dim iR As Integer = 0
        Dim [iF] As Integer = 0
        Dim iA As Integer = 0
        Dim j As Integer = 0
        Dim iStat As Integer = 0
        Dim jCount As Integer = 0
        Dim nResult As Integer = 0
        Dim nEquil As Integer = 0
        Dim nInit As Integer = 0
        Dim nPbub As Integer = 0
        Dim nWocPc As Integer = 0
        Dim nDgoc As Integer = 0
        Dim nGocPc As Integer = 0
        Dim nDwgc As Integer = 0
        Dim n As Integer = 0
        Dim kIntg As Integer = 0
        Dim qFirst As Boolean = False
        Dim qKeyTranslated As Boolean
        ' Scratch value for the METRIC and LAB pressure conversions; it is reused by every
        ' converted field.
        Dim DegToEclipseKeyEQUIL_AG As New Double
        Dim zValue As String = ""
        Dim zArg(0) As String
        Dim zTemp As String = ""
        Dim zNew As String = ""
        Dim zMNE As String = ""
        Dim zUnit As String = ""
        Dim zEquil As String = ""
        Dim zType As String = ""
        Dim zDumValue As String = ""
        Dim zLine As String = ""
        ' These arrays start with one element and are grown to NTEQUL_G or to the real record
        ' count. The region, requirement and pressure arrays still reach TransLateEclipseKeysDEPTH
        ' at one element when no records are read.
        Dim Equil_Reg(0) As Integer
        Dim Req_Var(0) As Integer
        Dim Pres_Bas(0) As String
        Dim DWO_LOC(0) As String
        Dim Init_Pres_DWO(0) As Double
        Dim Pc_WOC(0) As String
        Dim WOCPC_LOC(0) As String
        Dim DGO_LOC(0) As String
        Dim DWG_LOC(0) As String
        Dim Pc_GOC(0) As String

        ' qOK is cleared first so that any early return or error through l_Error reports failure.
        qOK = False

        ' Any runtime error below, such as CDbl or an Integer assignment getting non-numeric text,
        ' jumps to l_Error and leaves qOK False.
        On Error GoTo l_Error

        'check for multi-phase system
        If nPhase_G = 1 Or nPhase_G = 2 Or nPhase_G = 3 Then

            ' Phase codes 1 to 3 and 5 give water-oil, 4 and 6 give water-gas, and 7 or above
            ' gives water-oil-gas; zero or below leaves zEquil empty, and the block below is then
            ' skipped.
            zEquil = "*WATER_OIL"

        ElseIf nPhase_G = 4 Then

            zEquil = "*WATER_GAS"

        ElseIf nPhase_G = 5 Then

            zEquil = "*WATER_OIL"

        ElseIf nPhase_G = 6 Then

            zEquil = "*WATER_GAS"

        ElseIf nPhase_G >= 7 Then

            zEquil = "*WATER_OIL_GAS"

        End If

        ' With no phase count nothing is read, but TransLateEclipseKeysDEPTH is still called below
        ' with the default one-element arrays.
        If nPhase_G > 0 Then

            getEclipseKeywordLimits(iPos, iL, iR, [iF], iA, qKeyTranslated)

            If iA > 0 Then

                zDumValue = ""
                j = 0
                qFirst = True

                ' The expected record count comes from NTEQUL_G; at 0 or 1 the one-element arrays
                ' are kept and grow on demand inside the loop.
                nResult = NTEQUL_G

                If nResult > 1 Then

                    ReDim Equil_Reg(nResult - 1)
                    ReDim Req_Var(nResult - 1)
                    ReDim Pres_Bas(nResult - 1)
                    ReDim Init_Pres_DWO(nResult - 1)
                    ReDim DWO_LOC(nResult - 1)
                    ReDim Pc_WOC(nResult - 1)
                    ReDim DGO_LOC(nResult - 1)
                    ReDim DWG_LOC(nResult - 1)
                    ReDim WOCPC_LOC(nResult - 1)
                    ReDim Pc_GOC(nResult - 1)

                End If

                n = 0

                For i = iR To [iF]

                    ' i runs over positions that start at one, while zEclipse_AG starts at zero,
                    ' hence i - 1.
                    zTemp = zEclipse_AG(i - 1)

                    ' A lone "/" ends the keyword data and is not counted as a record.
                    If zTemp <> "/" Then

                        ' Comment lines go to the initial-section output and do not advance the
                        ' record count n.
                        If checkIfCommentLine(zTemp) Then

                            TransLateCommentsToImex(qComments, i + 1, i, zImexInitial_AG, nImexInitial_G, mImexInitial_G, nTrans, qKeyTranslated)

                        Else

                            n = n + 1

                            ' Extra records grow every array and raise the global NTEQUL_G as
                            ' well; with NTEQUL_G = 1 and three records, n reaches 3, each array
                            ' gets three elements and NTEQUL_G becomes 3.
                            If n > nResult Then

                                nResult = n
                                NTEQUL_G = nResult

                                ReDim Preserve Equil_Reg(nResult - 1)
                                ReDim Preserve Req_Var(nResult - 1)
                                ReDim Preserve Pres_Bas(nResult - 1)
                                ReDim Preserve Init_Pres_DWO(nResult - 1)
                                ReDim Preserve DWO_LOC(nResult - 1)
                                ReDim Preserve Pc_WOC(nResult - 1)
                                ReDim Preserve DGO_LOC(nResult - 1)
                                ReDim Preserve DWG_LOC(nResult - 1)
                                ReDim Preserve WOCPC_LOC(nResult - 1)
                                ReDim Preserve Pc_GOC(nResult - 1)

                            End If

                            processEclipseArgumentLine(zTemp, zArg, jCount, qKeyTranslated)

                            ' Region and requirement default to 0 when absent or "*". iStat = -5
                            ' marks a missing ninth field, which counts as non-block-center, so
                            ' the WOC_PC and GOC_PC columns below are still read.
                            Equil_Reg(n - 1) = 0
                            Req_Var(n - 1) = 0
                            iStat = -5

                            If jCount >= 7 Then

                                If zArg(6) <> "*" Then
                                    ' The text field is assigned to an Integer by implicit
                                    ' conversion, so non-numeric text ends the translation through
                                    ' l_Error.
                                    Equil_Reg(n - 1) = zArg(6)
                                End If

                            End If

                            If jCount >= 8 Then

                                If zArg(7) <> "*" Then
                                    Req_Var(n - 1) = zArg(7)
                                End If
                            End If

                            If jCount >= 9 Then
                                If zArg(8) <> "*" Then
                                    iStat = zArg(8)
                                End If

                            End If

                            ' Only the first data record builds the *VERTICAL line. With iStat 0
                            ' and phase 1 it is "*VERTICAL *BLOCK_CENTER *WATER_OIL"; with iStat 3
                            ' and phase 4 it is "*VERTICAL *DEPTH_AVE *WATER_GAS *TRANZONE
                            ' *FINE_INTG"; with -5 FINE_INTG is left off.
                            If qFirst = True Then

                                zLine = "*VERTICAL "

                                If iStat = 0 Then

                                    zType = "*BLOCK_CENTER "

                                    zLine = zLine + zType + zEquil
                                    ' Each branch also appends one initialization note to
                                    ' zModelInfo, growing it by one element.
                                    nModelInfo_G = nModelInfo_G + 1
                                    ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                    zModelInfo(nModelInfo_G - 1) = "INITIALIZATION: BLOCK_CENTER"

                                Else

                                    If Not zEquil = "*WATER_GAS" Then

                                        zType = "*DEPTH_AVE "
                                        zLine = zLine + zType + zEquil
                                        nModelInfo_G = nModelInfo_G + 1
                                        ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                        zModelInfo(nModelInfo_G - 1) = "INITIALIZATION: DEPTH_AVE"
                                    Else
                                        zType = "*DEPTH_AVE "
                                        zLine = zLine + zType + zEquil + " *TRANZONE "
                                        nModelInfo_G = nModelInfo_G + 1
                                        ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                        zModelInfo(nModelInfo_G - 1) = "INITIALIZATION: DEPTH_AVE"

                                    End If

                                    If iStat > 0 Then
                                        zType = " *FINE_INTG"
                                        zLine = zLine + zType
                                    End If

                                End If

                                ' The *VERTICAL line is written once through
                                ' TransLateTokenToImexOffset with kIntg 2, using iPos and iL;
                                ' qFirst then blocks a second write.
                                zDumValue = ""
                                j = 0
                                kIntg = 2

                                TransLateTokenToImexOffset(iPos, iL, 0, zLine, zDumValue, j, zNew, kIntg, zImexInitialKeys_AG, nImexInitialKeys_G, mImexInitialKeys_G, zImexInitial_AG, nImexInitial_G, mImexInitial_G, nTrans, nTransKey, qKeyTranslated)
                                qFirst = False

                            End If

                            If jCount >= 1 Then
                                ' The datum depth is copied as text with no unit conversion;
                                ' nEquil counts only records that have this field.
                                zLine = "*REFDEPTH " + zArg(0)
                                nEquil = nEquil + 1
                                Pres_Bas(nEquil - 1) = zLine
                            End If


                            If jCount >= 2 Then

                                ' Pressure is scaled for METRIC and LAB before formatting: under
                                ' METRIC 250 becomes 25000, under LAB 2 becomes 202.65, and other
                                ' unit systems keep the original text.
                                zValue = zArg(1)
                                If zUnits_G = "METRIC" Then
                                    DegToEclipseKeyEQUIL_AG = CDbl(zValue)
                                    DegToEclipseKeyEQUIL_AG = DegToEclipseKeyEQUIL_AG * 100
                                    zValue = TableFormat(DegToEclipseKeyEQUIL_AG)

                                ElseIf zUnits_G = "LAB" Then
                                    DegToEclipseKeyEQUIL_AG = CDbl(zValue)
                                    DegToEclipseKeyEQUIL_AG = DegToEclipseKeyEQUIL_AG * 101.325
                                    zValue = TableFormat(DegToEclipseKeyEQUIL_AG)
                                End If

                                zLine = "*REFPRES " + zValue
                                nInit = nInit + 1
                                DWO_LOC(nInit - 1) = zLine
                                ' The formatted text is stored into a Double array by implicit
                                ' conversion; TransLateEclipseKeysDEPTH later receives these
                                ' reference pressures.
                                Init_Pres_DWO(nInit - 1) = zValue

                            End If

                            ' Without gas-water systems, the third field is the water-oil contact;
                            ' for phases 4 and 6 the same field is written as *DWGC instead.
                            If nPhase_G <> 4 And nPhase_G <> 6 Then

                                If jCount >= 3 Then

                                    If zArg(2) <> "*" Then
                                        zLine = "*DWOC " + zArg(2)
                                        nPbub = nPbub + 1
                                        Pc_WOC(nPbub - 1) = zLine
                                    End If

                                End If

                                ' The WOC capillary pressure is read only when iStat is not 0,
                                ' which includes the -5 default, and it gets the same METRIC and
                                ' LAB scaling as the datum pressure.
                                If jCount >= 4 And iStat <> 0 Then

                                    If zArg(3) <> "*" Then

                                        zValue = zArg(3)
                                        If zUnits_G = "METRIC" Then
                                            DegToEclipseKeyEQUIL_AG = CDbl(zValue)
                                            DegToEclipseKeyEQUIL_AG = DegToEclipseKeyEQUIL_AG * 100
                                            zValue = TableFormat(DegToEclipseKeyEQUIL_AG)

                                        ElseIf zUnits_G = "LAB" Then
                                            DegToEclipseKeyEQUIL_AG = CDbl(zValue)
                                            DegToEclipseKeyEQUIL_AG = DegToEclipseKeyEQUIL_AG * 101.325
                                            zValue = TableFormat(DegToEclipseKeyEQUIL_AG)
                                        End If

                                        zLine = "*WOC_PC " + zValue
                                        nWocPc = nWocPc + 1
                                        WOCPC_LOC(nWocPc - 1) = zLine
                                    End If

                                End If

                            Else

                                If nPhase_G = 4 Or nPhase_G = 6 Then

                                    If jCount >= 3 Then

                                        If zArg(2) <> "*" Then
                                            zLine = "*DWGC " + zArg(2)
                                            nDwgc = nDwgc + 1
                                            DWG_LOC(nDwgc - 1) = zLine
                                        End If

                                    End If

                                End If

                            End If

                            ' The gas-oil contact and its capillary pressure are read only for
                            ' phase codes 4 and 7, not for 5, 6 or values above 7.
                            If nPhase_G = 4 Or nPhase_G = 7 Then

                                If jCount >= 5 Then

                                    If zArg(4) <> "*" Then
                                        zLine = "*DGOC " + zArg(4)
                                        nDgoc = nDgoc + 1
                                        DGO_LOC(nDgoc - 1) = zLine
                                    End If

                                End If

                                If jCount >= 6 And iStat <> 0 Then

                                    ' An empty sixth field is skipped before the "*" test, so
                                    ' neither case writes a GOC_PC line.
                                    If Not String.IsNullOrEmpty(zArg(5)) Then

                                        zValue = zArg(5)

                                        If zValue <> "*" Then

                                            If zUnits_G = "METRIC" Then
                                                DegToEclipseKeyEQUIL_AG = CDbl(zValue)
                                                DegToEclipseKeyEQUIL_AG = DegToEclipseKeyEQUIL_AG * 100

                                                zValue = TableFormat(DegToEclipseKeyEQUIL_AG)

                                            ElseIf zUnits_G = "LAB" Then
                                                DegToEclipseKeyEQUIL_AG = CDbl(zValue)
                                                DegToEclipseKeyEQUIL_AG = DegToEclipseKeyEQUIL_AG * 101.325
                                                zValue = TableFormat(DegToEclipseKeyEQUIL_AG)
                                            End If

                                            zLine = "*GOC_PC " + zValue
                                            nGocPc = nGocPc + 1
                                            Pc_GOC(nGocPc - 1) = zLine

                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If

                Next i


                ' The blocks are inserted in a fixed order: REFDEPTH, REFPRES, DWOC, WOC_PC, DGOC,
                ' GOC_PC, DWGC. Each block passes its own count rather than the array length,
                ' because the arrays can be longer than the entries filled.
                If nEquil > 0 Then
                    InsertLines(Pres_Bas, nEquil, 5, qKeyTranslated)
                End If


                If nInit > 0 Then
                    InsertLines(DWO_LOC, nInit, 5, qKeyTranslated)
                End If

                If nPbub > 0 Then
                    InsertLines(Pc_WOC, nPbub, 5, qKeyTranslated)
                End If

                If nWocPc > 0 Then
                    InsertLines(WOCPC_LOC, nWocPc, 5, qKeyTranslated)
                End If

                If nDgoc > 0 Then
                    InsertLines(DGO_LOC, nDgoc, 5, qKeyTranslated)
                End If

                If nGocPc > 0 Then
                    InsertLines(Pc_GOC, nGocPc, 5, qKeyTranslated)
                End If

                If nDwgc > 0 Then
                    InsertLines(DWG_LOC, nDwgc, 5, qKeyTranslated)
                End If

            End If
        End If

        ' This call runs on every path that reaches it, including when no phase count or no data
        ' was present.
        TransLateEclipseKeysDEPTH(qComments, Equil_Reg, Req_Var, Init_Pres_DWO, nTrans, nTransKey, qKeyTranslated)

        qOK = True

l_Exit:
        Exit Sub

l_Error:

        ' The error text is logged, and Resume l_Exit clears the error and returns with qOK still
        ' False.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyEQUIL", qKeyTranslated)
        Resume l_Exit

    End Sub


    ''' <summary>
    ''' Only the first TITLE keyword is translated. Each non-empty data line, after the Remove calls
    ''' for "/" and "'", is cut to 40 characters and written as a *TITLE1 keyword followed by the
    ''' quoted text.
    ''' </summary>
    Public Sub TransLateEclipseKeyTITLE(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        'PURPOSE: Translate Eclipse TITLE keyword

        Dim n As Integer
        Dim iL As Integer = 0
        Dim iR As Integer = 0
        Dim [iF] As Integer = 0
        Dim iA As Integer = 0
        Dim j As Integer = 0
        Dim jCount As Integer = 0
        Dim iRec As Integer = 0
        Dim iCol As Integer = 0
        Dim qFound As Integer = 0
        Dim qKeyTranslated As Boolean
        Dim zValue As String = ""
        Dim zNewKey1 As String = ""
        Dim zNewKey2 As String = ""
        Dim zTemp As String = ""
        Dim zMNE As String = ""
        Dim zStr As String = ""

        qOK = False

        On Error GoTo l_Error

        ' A second TITLE returns at once and leaves qOK False.
        If qTITLE_G Then Exit Sub

        getEclipseKeywordLimits(iPos, iL, iR, [iF], iA, qKeyTranslated)

        If iA > 0 Then

            For i = iR To [iF]

                zTemp = zEclipse_AG(i - 1)

                If zTemp <> "/" Then

                    If checkIfCommentLine(zTemp) Then
                        TransLateCommentsToImex(qComments, i + 1, i, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, qKeyTranslated)
                    Else

                        zStr = zTemp

                        zStr = Remove(zStr, "/")
                        zStr = Remove(zStr, "'")

                        If Not String.IsNullOrEmpty(zStr) Then
                            ' A 55-character title keeps its first 40 characters.
                            If zStr.Length > 40 Then zStr = zStr.Substring(0, 40)
                            zNewKey1 = "*TITLE1"
                            zNewKey2 = ""
                            j = 0

                            ' The first call carries iPos, iL, nTrans and nTransKey, so the
                            ' keyword is tied to the source line and the counters are updated.
                            TransLateTokenToImex(iPos, iL, 0, zNewKey1, zNewKey2, j, zMNE, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, nTransKey, qKeyTranslated)

                            zNewKey1 = "'" & zStr & "'"
                            zNewKey2 = ""
                            j = 0
                            ' The quoted text is written with zero positions, and local iRec and
                            ' iCol take the places of nTrans and nTransKey, so anything written
                            ' back to them stays local.
                            TransLateTokenToImex(0, 0, 0, zNewKey1, zNewKey2, j, zMNE, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, iRec, iCol, qKeyTranslated)

                        End If
                        ' The line is flagged even when stripping left it empty and nothing was
                        ' written.
                        FlagLineAsTransLated(i, nTrans, qKeyTranslated)

                    End If
                End If
            Next i
        End If

        ' The flag is set even when the keyword had no data lines, which blocks any later TITLE.
        qTITLE_G = True
        qOK = True

l_Exit:
        Exit Sub

l_Error:

        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyTITLE", qKeyTranslated)
        Resume l_Exit

    End Sub

    Public Sub TransLateEclipseKeyOPERATER(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim n As Integer
        Dim iL As Integer = 0
        Dim iR As Integer = 0
        Dim [iF] As Integer = 0
        Dim iA As Integer = 0
        Dim zEclLine As String = ""

        Dim qKeyTranslated As Boolean

        qOK = False

        On Error GoTo l_Error

        ' Nothing in OPERATER is converted: the keyword is flagged as translated, and every line
        ' in its range is then passed to TransLateCommentsToImex for the grid section.
        Call getEclipseKeywordLimits(iPos, iL, iR, [iF], iA, qKeyTranslated)

        'Mark the TRANSLATED flag

        Call FlagKeywordAsTransLated(iPos, iL, nTrans, nTransKey, qKeyTranslated)


        If iA > 0 Then

            ' Data lines go through the comment routine too, not only lines that
            ' checkIfCommentLine accepts.
            For i = iR To [iF]

                zEclLine = zEclipse_AG(i - 1)

                Call TransLateCommentsToImex(qComments, i + 1, i, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qKeyTranslated)

            Next i

        End If

        qOK = True

l_Exit:
        Exit Sub

l_Error:

        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyOPERATER", qKeyTranslated)
        Resume l_Exit

    End Sub


    ''' <summary>
    ''' Reads one PVTW record per PVT region into five parallel arrays: reference pressure,
    ''' formation volume factor, compressibility, viscosity and viscosibility times viscosity. It
    ''' converts pressure and compressibility units, builds the IMEX lines, and either stores them
    ''' in the zAPI* globals or inserts them as five blocks.
    ''' </summary>
    Public Sub TransLateEclipseKeyPVTW(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim zNewkey1 As String = ""
        Dim zNewkey2 As String = ""

        Dim n As Integer
        Dim [iF] As Integer = 0
        Dim iL As Integer = 0
        Dim iR As Integer = 0
        Dim iA As Integer = 0
        Dim j As Integer = 0
        Dim j1 As Integer = 0
        Dim jEndPVT As Integer = 0
        Dim jTabd As Integer = 0
        Dim jTEMP As Integer = 0
        Dim jACTNUM As Integer = 0
        Dim jPREssure As Integer = 0
        Dim jCompr As Integer = 0
        Dim jVisc As Integer = 0
        Dim jCOMPV As Integer = 0
        Dim PVTMAX As Integer = 0
        Dim nument As Integer = 0

        Dim qKeyTranslated As Boolean
        Dim qOK1 As Boolean

        Dim prs As Double = 0.0
        Dim bw As Double = 0.0
        Dim cw As Double = 0.0
        Dim vw As Double = 0.0
        Dim cvw As Double = 0.0

        Dim mry() As Double = {}
        Dim nmry() As Double = {}
        Dim mtry() As Double = {}
        Dim mtrby() As Double = {}
        Dim mtrvby() As Double = {}

        Dim narg() As String = {}
        Dim zNew() As String = {}
        Dim zbw() As String = {}
        Dim zCW() As String = {}
        Dim zVis() As String = {}
        Dim zVcw() As String = {}

        Dim _mAct() As Integer = {}

        Dim zTemp As String = ""
        Dim zNewm As String = ""
        Dim zNewn As String = ""
        Dim zline As String = ""

        qOK = False

        On Error GoTo l_Error

        ' narg gets one element before the first parse.
        ReDim narg(0)

        getEclipseKeywordLimits(iPos, iL, iR, [iF], iA, qKeyTranslated)

        'Mark the TRANSLATED flag

        FlagKeywordAsTransLated(iPos, iL, nTrans, nTransKey, qKeyTranslated)

        If iA > 0 Then

            ' The region count comes from NTPVT_G; at zero the routine returns with qOK False
            ' after the keyword was already flagged. AQUIFERUW is resized here to one entry per
            ' region.
            Dim nPVT As Integer = NTPVT_G

            If nPVT > 0 Then
                ReDim mry(nPVT - 1)
                ReDim nmry(nPVT - 1)
                ReDim mtry(nPVT - 1)
                ReDim mtrby(nPVT - 1)
                ReDim mtrvby(nPVT - 1)
                ReDim AQUIFERUW(nPVT - 1)
            Else
                Exit Sub
            End If

            j = 0

            For i = iR To [iF]

                zline = zEclipse_AG(i - 1)

                If checkIfCommentLine(zline) Then
                    TransLateCommentsToImex(qComments, i + 1, i, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, qKeyTranslated)
                Else
                    ' A bare "/" record copies all five values from the previous region. For the
                    ' first region nothing is copied, so its values stay 0 from the ReDim. For
                    ' example, "3000 1.02 3E-6 0.5 0 /" followed by "/" gives region 2 the same
                    ' five values.
                    If zline = "/" Then

                        If j < nPVT Then
                            j = j + 1
                            If j > 1 Then
                                j1 = j - 1
                                mry(j - 1) = mry(j1 - 1)
                                nmry(j - 1) = nmry(j1 - 1)
                                mtry(j - 1) = mtry(j1 - 1)
                                mtrby(j - 1) = mtrby(j1 - 1)
                                mtrvby(j - 1) = mtrvby(j1 - 1)
                            End If
                        End If

                    Else
                        processEclipseArgumentLine(zline, narg, jTEMP, qKeyTranslated)

                        ' Records beyond nPVT are reported, shown in a message box unless
                        ' qSilent_G is set, and otherwise ignored, so j never exceeds nPVT.
                        If j < nPVT Then
                            j = j + 1
                            If jTEMP >= 1 Then
                                If narg(0) = "*" Then
                                    ' A "*" reference pressure defaults to 14.7 for LAB units or
                                    ' when QE300_G is set, and to 1 otherwise. A missing column
                                    ' gives 0, not the default.
                                    If zUnits_G = "LAB" Or QE300_G Then
                                        mry(j - 1) = 14.7
                                    Else
                                        mry(j - 1) = 1
                                    End If
                                Else
                                    mry(j - 1) = CDbl(narg(0))
                                End If
                            Else
                                mry(j - 1) = CDbl("0")
                            End If

                            If jTEMP >= 2 Then
                                If narg(1) = "*" Then
                                    ' The defaults apply only to "*" entries: Bw 1,
                                    ' compressibility by unit system, viscosity 0.3 and
                                    ' viscosibility 0; columns absent from a short record become
                                    ' 0.
                                    nmry(j - 1) = 1
                                Else
                                    nmry(j - 1) = CDbl(narg(1))
                                End If
                            Else
                                nmry(j - 1) = CDbl("0")
                            End If

                            If jTEMP >= 3 Then
                                If narg(2) = "*" Then
                                    If zUnits_G = "LAB" Then
                                        mtry(j - 1) = 0.000002721 'Lb/bbl/psi
                                    Else
                                        mtry(j - 1) = 0.00004  'cum.m/sm3/kpa
                                    End If
                                Else
                                    mtry(j - 1) = CDbl(narg(2))
                                End If
                            Else
                                mtry(j - 1) = CDbl("0")
                            End If

                            If jTEMP >= 4 Then
                                If narg(3) = "*" Then
                                    mtrby(j - 1) = 0.3
                                Else
                                    mtrby(j - 1) = CDbl(narg(3))
                                End If
                            Else
                                mtrby(j - 1) = CDbl("0")
                            End If

                            If jTEMP >= 5 Then
                                If narg(4) = "*" Then
                                    mtrvby(j - 1) = 0.0
                                Else
                                    ' The stored value is viscosity times the fifth field; with
                                    ' viscosity 0.5 and 2E-6 it is 1E-6, and this product is what
                                    ' *CVW receives.
                                    mtrvby(j - 1) = mtrby(j - 1) * CDbl(narg(4))
                                End If
                            Else
                                mtrvby(j - 1) = CDbl("0")
                            End If
                        Else
                            zline = "ERROR: PVTW records are more than NTPVT defined in the TABDIMS keyword. Please check."
                            If Not qSilent_G Then MsgBox(zline)
                            DataImporterDebug("DEBUG", zline, qKeyTranslated)
                        End If
                    End If

                    ' Every non-comment line is flagged, including "/" lines and surplus records.
                    FlagLineAsTransLated(i, nTrans, qKeyTranslated)

                End If

            Next

            ' The output arrays are sized to the records actually read; with none, ReDim to -1
            ' makes them empty and the loops below do nothing.
            ReDim zbw(j - 1)
            ReDim zCW(j - 1)
            ReDim zVis(j - 1)
            ReDim zVcw(j - 1)
            ReDim zNew(j - 1)

            For n = 1 To j

                prs = mry(n - 1)
                bw = nmry(n - 1)
                cw = mtry(n - 1)
                vw = mtrby(n - 1)
                cvw = mtrvby(n - 1)

                zNewm = "PRES"
                zNewn = ""
                ' Reference pressure and compressibility go through convertValue with the current
                ' unit system; Bw and viscosity are written unchanged.
                prs = convertValue(zNewm, zNewn, zUnits_G, prs)
                zLine = "*REFPW " & prs.ToString
                zNew(n - 1) = zLine

                ' In QE300_G mode *BWI and *CVW are not built, so those array entries stay unset.
                If Not QE300_G Then
                    zLine = "*BWI " & bw.ToString
                    zbw(n - 1) = zLine
                End If

                zNewm = "COMPRESSIBILITY"
                zNewn = ""
                cw = convertValue(zNewm, zNewn, zUnits_G, cw)
                zLine = "*CW " & cw.ToString
                zCW(n - 1) = zLine

                ' The same viscosity value is written as *VISW in QE300_G mode and as *VWI
                ' otherwise.
                If QE300_G Then
                    zLine = "*VISW " & vw.ToString
                Else
                    zLine = "*VWI " & vw.ToString
                End If

                zVis(n - 1) = zLine

                'cvw converted through the pressure unit
                If Not cvw = 0.0 Then
                    ' Viscosibility has units of inverse pressure, so it is inverted, converted as
                    ' a pressure and inverted back; 1E-6 becomes 1E6, is converted, and then
                    ' becomes its reciprocal. A zero value skips this to avoid dividing by zero.
                    prs = 1.0 / cvw
                    zNewm = "PRES"
                    zNewn = ""
                    prs = convertValue(zNewm, zNewn, zUnits_G, prs)
                    cvw = 1 / prs
                End If

                If Not QE300_G Then
                    zLine = "*CVW " & cvw.ToString
                    zVcw(n - 1) = zLine

                End If

                ' AQUIFERUW receives each region's viscosity before any conversion, as text.
                AQUIFERUW(n - 1) = mtrby(n - 1).ToString

            Next

            ' When QAPITRACK_G is set, the lines are copied into the zAPI* globals instead of
            ' being inserted. Otherwise they are inserted as five blocks in the order REFPW, BWI,
            ' CW, VWI or VISW, then CVW.
            If QAPITRACK_G Then
                ReDim zAPIREFPW(j - 1)
                ReDim zAPIBWI(j - 1)
                ReDim zAPICW(j - 1)
                ReDim zAPIVWI(j - 1)
                ReDim zAPICVW(j - 1)

                For n = 1 To j
                    zAPIREFPW(n - 1) = zNew(n - 1)
                    zAPIBWI(n - 1) = zbw(n - 1)
                    zAPICW(n - 1) = zCW(n - 1)
                    zAPIVWI(n - 1) = zVis(n - 1)
                    zAPICVW(n - 1) = zVcw(n - 1)
                Next n
            Else

                InsertLines(zNew, j, 3, qKeyTranslated)
                InsertLines(zbw, j, 3, qKeyTranslated)
                InsertLines(zCW, j, 3, qKeyTranslated)
                InsertLines(zVis, j, 3, qKeyTranslated)
                InsertLines(zVcw, j, 3, qKeyTranslated)

            End If

        End If

        qOK = True

l_Exit:
        Exit Sub

l_Error:

        ' The error is logged and the routine returns with qOK False; arrays and globals that were
        ' already resized keep their new sizes.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyPVTW", qKeyTranslated)
        Resume l_Exit

    End Sub


End Module
