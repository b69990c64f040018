' Translates a group of Eclipse keywords into IMEX text, reading the parsed deck in zEclipse_AG
' and writing into the module's IMEX line arrays. setEclipseGlobals and checkEclipseKeyGlobals
' only classify keywords and record phase, option and unit flags in module-level globals. The
' grid, polymer and date translators then read those flags, so their output depends on what was
' recorded earlier in the run. Keyword translators first find the keyword's line range with
' getEclipseKeywordLimits and mark it translated before emitting IMEX lines. Every routine traps
' errors, logs them through DataImporterDebug and leaves qOK False.
Option Explicit On

Partial Module ECLipse2Imex
    ''' <summary>
    ''' Returns True for blank or null lines and for lines whose trimmed text starts with "--", "=="
    ''' or "**". For example, "   -- note" trims to "-- note" and is a comment, while a lone "/" is
    ''' not.
    ''' </summary>
    Function checkIfCommentLine(ByVal zLine As String) As Boolean
        On Error GoTo Err1
        Dim zKey As String = ""
        Dim qComment As Boolean = False
        Dim qOK As Boolean
        If String.IsNullOrEmpty(zLine) Then
            qComment = True
        Else
            zLine = zLine.Trim()
            ' One-character lines skip the prefix test because Substring(0, 2) would raise an
            ' error on them.
            If zLine.Length > 1 Then
                zKey = zLine.Substring(0, 2)

                If (zKey = "--" Or zKey = "==" Or zKey = "**" Or zKey = "----") Then qComment = True
            End If
        End If
        checkIfCommentLine = qComment
Exit1:
        Exit Function
Err1:
        ' When an error is trapped, the function result is never assigned, so the caller gets the
        ' default False.
        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - checkifCommentLine", qOK)
        Resume Exit1

    End Function

    ''' <summary>
    ''' Handles ENDBOX by marking the keyword as translated, resetting the box limits held on
    ''' zGrid_G and then setting the current box size from the keyword's start line. The limits call
    ''' must come first because it supplies iFrom.
    ''' </summary>
    Sub TransLateEclipseKeyENDBOX(ByRef iPos As Integer,
                                  ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim iFrom As Integer, iTo As Integer, jStart As Integer, jEnd As Integer, qComments As Boolean
        qOK = False
        On Error GoTo Err1
        Call getEclipseKeywordLimits(iPos, iFrom, iTo, jStart, jEnd, qComments)
        Call FlagKeywordAsTransLated(iPos, iFrom, nTrans, nTransKey, qComments)
        Call resetEclipseBoxLimits(zGrid_G, qComments)
        Call setCurrentBoxSize(iFrom, qComments)
        qOK = True
Exit1:
        Exit Sub
Err1:
        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - TransLateEclipseKeyENDBOX", qComments)
        Resume Exit1
    End Sub

    Function isGasWaterWithNoDisGasOrVapOil() As Boolean
        ' Indexes follow setEclipseGlobals: 0 is OIL, 1 is WATER and 2 is GAS. For example, a deck
        ' with only WATER and GAS gives True, but adding DISGAS or VAPOIL gives False.
        isGasWaterWithNoDisGasOrVapOil = (Not (QPHASE_AG(0) Or QDIGAS_G Or QGCOND_G) And QPHASE_AG(1) And QPHASE_AG(2))
    End Function

    ''' <summary>
    ''' Records one Eclipse runspec keyword in globals. For some keywords it also stores iPos, the
    ''' keyword's position, so later code can go back to that keyword. An empty or unrecognised key
    ''' changes nothing and still returns qOK True.
    ''' </summary>
    Sub setEclipseGlobals(ByRef iPos As Integer, ByRef zKey As String, ByRef qOK As Boolean)
        Dim qComments As Boolean

        qOK = False
        On Error GoTo Err1

        If zKey = "" Then
        ElseIf zKey = "BRINE" Then
            QBRINE_G = True
        ElseIf zKey = "COAL" Then
            QQCOAL_G = True
        ElseIf zKey = "COORD" Then
            ' COORD and ZCORN both set the corner-point flag, which makes TransLateEclipseKeysGRID
            ' write *GRID *CORNER.
            QCORNR_G = True
        ElseIf zKey = "DISGAS" Then
            QDIGAS_G = True
            iDIGAS_G = iPos
        ElseIf zKey = "DPGRID" Then
            QDPGRD_G = True
        ElseIf zKey = "FIELD" Or zKey = "LAB" Or zKey = "METRIC" Then
            ' The unit system name is stored verbatim and is later passed to convertValue, for
            ' example for NNC transmissibilities.
            zUnits_G = zKey
        ElseIf zKey = "FOAM" Then
            QQFOAM_G = True
        ElseIf zKey = "GAS" Then
            QPHASE_AG(2) = True
            iPHASE_AG(2) = iPos
        ElseIf zKey = "MISCIBLE" Then
            iMISCL_G = iPos
        ElseIf zKey = "OIL" Then
            QPHASE_AG(0) = True
            iPHASE_AG(0) = iPos

        ElseIf zKey = "POLYMER" Then
            QPOLYM_G = True
            iPOLYM_G = iPos

        ElseIf zKey = "RADIAL" Then
            QRDIAL_G = True
        ElseIf zKey = "SOLVENT" Then
            QSOLVT_G = True
            iSOLVT_G = iPos
        ElseIf zKey = "SURFANT" Then
            QSURFT_G = True
        ElseIf zKey = "VAPOIL" Then
            QGCOND_G = True
            iGCOND_G = iPos
        ElseIf zKey = "WATER" Then
            QPHASE_AG(1) = True
            iPHASE_AG(1) = iPos
        ElseIf zKey = "ZCORN" Then
            QCORNR_G = True
        ElseIf zKey = "NODPPM" Then
            QNODPPM_G = True

        End If
        qOK = True
Exit1:

        Exit Sub
Err1:
        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - setEclipseGlobals", qComments)
        Resume Exit1
    End Sub


    ''' <summary>
    ''' Reads the START data lines and writes an IMEX *DATE run keyword built from the words of the
    ''' last non-comment line.
    ''' </summary>
    Sub TransLateEclipseKeySTART(ByRef qComments As Boolean, ByRef iPos As Integer,
                                 ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim zKey As String = ""
        Dim zValue As String = ""
        Dim zUnit As String = ""
        Dim zItem As String = ""
        Dim zKnownKey As String = ""
        Dim iFrom As Integer, iTo As Integer, jStart As Integer, jEnd As Integer, nWords As Integer, qRecord As Boolean
        Dim iWords As Integer

        Dim iLine As Integer, iStart As Integer, iLast As Integer

        Dim zWords(0 To 0) As String

        qOK = False
        On Error GoTo Err1

        zKey = ""
        zValue = ""
        zUnit = ""
        zItem = ""

        Call getEclipseKeywordLimits(iPos, iFrom, iTo, jStart, jEnd, qRecord)
        Call FlagKeywordAsTransLated(iPos, iFrom, nTrans, nTransKey, qRecord)

        If jEnd > 0 Then
            ' zEclipse_AG is zero-based, so line number iLine is read from index iLine - 1.
            ' Comment lines are copied to IMEX as comments.
            For iLine = iTo To jStart
                zItem = zEclipse_AG(iLine - 1)
                ' seek if comments

                If checkIfCommentLine(zItem) Then
                    Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, qRecord)

                Else

                    Call processEclipseArgumentLine(zItem, zWords, nWords, qRecord)
                    If nWords > 0 Then
                        ' Each data line overwrites zDate_AG, so the last one wins. If jEnd is 0,
                        ' the loop is skipped and zDate_AG keeps any earlier values.
                        zDate_AG(0) = zWords(0)
                        zDate_AG(1) = zWords(1)
                        zDate_AG(2) = zWords(2)
                    End If
                    Call FlagLineAsTransLated(iLine, nTrans, qRecord)

                End If
            Next iLine

        End If

        zKey = "*DATE "
        ' The word order is reversed and the middle word goes through MonthIndex. Words A B C
        ' become "*DATE C <MonthIndex(B)> A".
        zValue = zDate_AG(2) + " " + MonthIndex(zDate_AG(1)).ToString() + " " + zDate_AG(0)
        zKey = zKey + zValue
        zKnownKey = ""
        iWords = 0
        Call TransLateTokenToImex(0, 0, 0, zKey, zKnownKey, iWords, zUnit, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G,
                zImexRun_AG, nImexRun_G, mImexRun_G, iStart, iLast, qRecord)

        qOK = True
Exit1:
        Exit Sub
Err1:
        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - TransLateEclipseKeySTART", qRecord)
        Resume Exit1
    End Sub

    ''' <summary>
    ''' Builds the IMEX *GRID header from the global cell counts and grid-type flags. It adds
    ''' *SUBDOMAIN when there is more than one matrix subdivision, then appends the dual-porosity
    ''' section if that flag is set.
    ''' </summary>
    Sub TransLateEclipseKeysGRID(ByRef qOK As Boolean)
        Dim NDIVIZ As Integer, nWords As Integer, qComments As Boolean

        Dim zKey As String = ""
        Dim zValue As String = ""
        Dim zUnits As String = ""

        Dim n As Integer, mIO As Integer


        qOK = False
        On Error GoTo Err1

        zKey = ""
        zValue = ""
        zUnits = ""

        Dim NDIVIX = NDIVIX_G
        Dim NDIVIY = NDIVIY_G

        ' With dual porosity, the Eclipse layer count holds both matrix and fracture layers, so
        ' IMEX gets half of it. Integer division turns 20 layers into 10.
        If QDPORO_G Then
            NDIVIZ = NDIVIZ_G \ 2
        Else
            NDIVIZ = NDIVIZ_G
        End If
        zValue = NDIVIX.ToString() + " " + NDIVIY.ToString() + " " + NDIVIZ.ToString()
        ' The order of the tests gives corner-point geometry priority over radial. A grid that is
        ' neither corner-point nor radial, with 10 by 10 by 5 cells, gives "*GRID *VARI 10 10 5".
        If QCORNR_G Then
            zKey = "*GRID"
            zValue = " *CORNER " + zValue
            nWords = 1
        ElseIf Not QRDIAL_G Then
            zKey = "*GRID"
            zValue = " *VARI " + zValue
            nWords = 1
        ElseIf QRDIAL_G Then
            zKey = "*GRID"
            ' The radial form also writes the inner radius after *RW.
            zValue = " *RADIAL " + zValue + " *RW " + DINRAD_G.ToString()
            nWords = 1
        End If

        Call TransLateTokenToImex(0, 0, 1, zKey, zValue, nWords, zUnits, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G,
             zImexGrid_AG, nImexGrid_G, mImexGrid_G, n, mIO, qComments)
        If NMATRIX_G > 1 Then
            zKey = "*SUBDOMAIN " + NMATRIX_G.ToString()

            zValue = ""
            ' Target 2 is the same destination the NNC warning line uses. The key already holds
            ' the full "*SUBDOMAIN n" text, so no separate value is passed.
            Call TransLateToken(0, 0, 0, zKey, zValue, 0, "", 2, n, mIO, qComments)
        End If


        If QDPORO_G Then
            Call TransLateEclipseKeysDUALPORO(qComments)

        End If
        qOK = True
Exit1:
        Exit Sub
Err1:
        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - TransLateEclipseKeysGRID", qComments)
        Resume Exit1
    End Sub

    ''' <summary>
    ''' Drives the polymer table translators for PLYVISC, PLYROCK and PLYADS when their flags are
    ''' set. It calls each table processor once for each region number from 1 to the table count:
    ''' NTPVT_G for viscosity, NTSFUN_G for rock and adsorption. A count of 0 or less runs no
    ''' tables.
    ''' </summary>
    Sub TransLateEclipseKeysPOLYMER(ByRef qComments As Boolean, ByRef nTrans As Integer,
                               ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim zMessage As String = ""
        Dim nRegn As Integer = 0
        Dim nScale As Integer = 0
        Dim zKnownKey As String = ""
        Dim zKnownValue As String = ""
        Dim zKnownUnit As String = ""
        Dim iWords As Integer = 0
        Dim iStart As Integer
        Dim iLast As Integer
        Dim qOK1 As Boolean
        qOK = False
        On Error GoTo Err1

        If qPLYVISC_G Then
            nScale = NTPVT_G
            If nScale > 1 Then
                ' The warning appears in a message box only when qSilent_G is off, but it is
                ' always written to the debug log.
                zMessage = "Eclipse keywords PLYVISC and PLYSHEAR are translated into IMEX for only PVT region 1."
                If Not qSilent_G Then
                    MsgBox(zMessage)
                End If
                Call DataImporterDebug("DEBUG", zMessage, qOK1)
            End If

            ' The shear-effect keyword is written only when both PLYVISC and PLYSHEAR were seen.
            ' It is emitted before any viscosity tables.
            If qPLYVISC_G And qPLYSHEAR_G Then
                zKnownKey = "*SHEAREFFEC *MWV"

                zKnownValue = ""
                iWords = 0
                zKnownUnit = ""
                Call TransLateToken(0, 0, 0, zKnownKey, zKnownValue, iWords, zKnownUnit,
                    3, iStart, iLast, qOK1)
            End If
            For nRegn = 1 To nScale
                'process a polymer viscosity table from Eclipse into IMEX POLY table
                If nRegn = 0 Then nRegn = 1
                Call processEclipsePLYVISCTable(nRegn, qOK1)
            Next nRegn
        End If

        If qPLYROCK_G Then
            nScale = NTSFUN_G
            If nScale > 1 Then
                zMessage = "Eclipse keywords PLYROCK are translated into IMEX for only Rock type 1."
                If Not qSilent_G Then
                    MsgBox(zMessage)
                End If
                Call DataImporterDebug("DEBUG", zMessage, qOK1)
            End If
            For nRegn = 1 To nScale
                If nRegn = 0 Then
                    nRegn = 1
                End If
                Call processEclipsePLYROCKTable(nRegn, qOK1)
            Next nRegn
        End If
        If qPLYADS_G Then
            nScale = NTSFUN_G
            If nScale > 1 Then
                zMessage = "Eclipse keywords PLYADS are translated into IMEX for only Rock type 1."
                If Not qSilent_G Then
                    MsgBox(zMessage)
                End If
                Call DataImporterDebug("DEBUG", zMessage, qOK1)
            End If
            For nRegn = 1 To nScale
                If nRegn = 0 Then
                    nRegn = 1
                End If
                Call processEclipsePLYADSTable(nRegn, qOK1)
            Next nRegn

        End If

        qOK = True
Exit1:
        Exit Sub
Err1:

        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - TransLateEclipseKeysPOLYMER", qOK1)
        Resume Exit1
    End Sub


    ''' <summary>
    ''' Sets qTrans True only for the keywords listed with an assignment. Keys such as EQLOPTS,
    ''' GRIDOPTS, MISCIBLE or TRACERS, which have empty branches, end with qTrans False, just like
    ''' keys not listed at all.
    ''' </summary>
    Sub checkEclipseKeyGlobals(ByRef zKey As String, ByRef qTrans As Boolean, ByRef qOK As Boolean)
        Dim qComments As Boolean
        qOK = False

        On Error GoTo Err1

        ' qTrans is cleared first so that a value left over from an earlier call cannot leak
        ' through.
        qTrans = False

        If zKey = "ACTDIMS" Then qTrans = True
        If zKey = "AQUDIMS" Then qTrans = True
        If zKey = "DIMENS" Then qTrans = True
        If zKey = "ENDSCALE" Then qTrans = True

        If zKey = "EQLDIMS" Then qTrans = True

        If zKey = "EQLOPTS" Then

        ElseIf zKey = "FAULTDIM" Then
            qTrans = True
        ElseIf zKey = "GRIDOPTS" Then
        ElseIf zKey = "MISCIBLE" Then
        ElseIf zKey = "PIMTDIMS" Then
        ElseIf zKey = "REGDIMS" Then
            qTrans = True
        ElseIf zKey = "ROCKCOMP" Then
            qTrans = True
        ElseIf zKey = "SATOPTS" Then
        ElseIf zKey = "TABDIMS" Then
            qTrans = True
        ElseIf zKey = "TRACERS" Then
        ElseIf zKey = "VFPIDIMS" Then
        ElseIf zKey = "VFPPDIMS" Then
            qTrans = True
        ElseIf zKey = "WELLDIMS" Then
            qTrans = True
        ElseIf zKey = "COMPS" Then
            qTrans = True
        End If
        qOK = True
Exit1:

        Exit Sub
Err1:
        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - checkEclipsekeyGlobals", qComments)
        Resume Exit1
    End Sub

    ''' <summary>
    ''' Converts each NNC data line into an IMEX connection line and collects the lines in znnc.
    ''' They are inserted into the SCONNECT arrays in one batch at the end. Every line in the range,
    ''' including "/" terminators and comments, is marked translated.
    ''' </summary>
    Sub TransLateEclipseKeyNNC(ByRef qComments As Boolean, ByRef iPos As Integer,
                               ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim iFrom As Integer, iTo As Integer, nWords As Integer, qRecord As Boolean
        Dim zKey As String = ""
        Dim zMessage As String
        Dim znnc() As String
        Dim i As Integer, j As Integer, jStart As Integer, jEnd As Integer
        Dim iLine As Integer, nI As Integer, nT As Integer, nWordLine As Integer
        Dim nwNNC As Integer
        Dim qLimt As Boolean
        Dim nNNC As Integer
        Dim zKeyNNC As String = ""
        Dim zValNNC As String = ""
        Dim factor As Double

        Dim zWords(0 To 0) As String
        qOK = False
        On Error GoTo Err1

        qLimt = False
        ' the NNC keyword is translated into the IMEX NNC keywords
        Call getEclipseKeywordLimits(iPos, iFrom, iTo, jStart, jEnd, qRecord)
        Call FlagKeywordAsTransLated(iPos, iFrom, nTrans, nTransKey, qRecord)
        nNNC = 0
        nWordLine = jEnd
        If nWordLine > 0 Then
            ' The buffer is sized from jEnd, the value the keyword-limit lookup returns, with at
            ' least one slot so the array is never empty.
            ReDim znnc(0 To nWordLine - 1)
        Else
            ReDim znnc(0 To 0)
        End If
        nT = 0
        For iLine = iTo To jStart
            zKey = zEclipse_AG(iLine - 1)

            If zKey = "/" Then
            ElseIf checkIfCommentLine(zKey) Then
                Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qRecord)
            Else

                Call processEclipseArgumentLine(zKey, zWords, nWords, qRecord)
                ' Only the first seven words are used: two cell triples and a transmissibility.
                ' Longer lines are counted so that a single warning can report them afterwards.
                If nWords > 7 Then
                    qLimt = True
                    nT = nT + 1
                End If

                zKeyNNC = ""
                If QDPORO_G Then
                    ' In dual porosity, Eclipse layers above half the total are fracture layers.
                    ' With NDIVIZ_G = 10, layer 3 becomes "3 *M" and layer 8 becomes "3 *F".
                    nwNNC = NDIVIZ_G / 2

                    nI = CInt(zWords(2))
                    If nI <= nwNNC Then
                        zKeyNNC = zWords(0) + " " + zWords(1) + " " & nI.ToString() + " *M"
                    Else
                        nI = nI - nwNNC
                        zKeyNNC = zWords(0) + " " + zWords(1) + " " & nI.ToString() + " *F"
                    End If
                    nI = CInt(zWords(5))
                    If nI <= nwNNC Then
                        zKeyNNC = zKeyNNC + " " + zWords(3) + " " + zWords(4) + " " & nI.ToString() + " *M"
                    Else
                        nI = nI - nwNNC
                        zKeyNNC = zKeyNNC + " " + zWords(3) + " " + zWords(4) + " " & nI.ToString() + " *F"
                    End If
                Else
                    zKeyNNC = zWords(0) + " " + zWords(1) + " " + zWords(2)
                    zKeyNNC = zKeyNNC + " " + zWords(3) + " " + zWords(4) + " " + zWords(5)
                End If
                If nWords > 6 Then
                    ' The transmissibility is converted for the deck's unit system. A line without
                    ' it gets "0.0".
                    factor = convertValue("TRANSMISSBILITY", "", zUnits_G, CDbl(zWords(6)))

                    zKeyNNC = zKeyNNC + " " + factor.ToString()
                Else
                    zKeyNNC = zKeyNNC + " " + "0.0"
                End If
                ' qSCONNECT_G is global, so only the very first connection in the run carries the
                ' *SCONNECT keyword. Later rows, including rows from later NNC keywords, are
                ' written as space-indented continuations.
                If Not qSCONNECT_G Then
                    zValNNC = "*SCONNECT " + zKeyNNC
                    qSCONNECT_G = True
                Else
                    zValNNC = "          " + zKeyNNC
                End If
                nNNC = nNNC + 1
                znnc(nNNC - 1) = zValNNC
            End If
            Call FlagLineAsTransLated(iLine, nTrans, qRecord)
        Next iLine
        ' When any line had extra arguments, one IMEX comment line marking the mismatch is
        ' written, and the user is warned unless running silently.
        If qLimt Then
            zValNNC = "**EXACT MATCH IMPOSSIBLE - ARGUMENTS ABOVE 7th IGNORED"
            zMessage = "WARNING: ECLIPSE KEYWORD - NNC, arguments after number 7 would not be translated." +
               "Totally " + CStr(nT) + " lines are detected."
            If Not qSilent_G Then
                MsgBox(zMessage)
            End If
            Call DataImporterDebug("DEBUG", zMessage, qRecord)
            Call TransLateToken(0, 0, 0, zValNNC, "", 0, "", 2, j, i, qRecord)
        End If

        If nNNC > 0 Then
            ' Nothing is inserted when the block held only comments or terminators.
            Call InsertLinesinIMEX(znnc, nNNC, zSCONNECT_AG, nSCONNECT_G, mSCONNECT_G, qRecord)
        End If

        qOK = True
Exit1:
        Exit Sub
Err1:

        Call DataImporterDebug("DEBUG", Err.Description & " in ECLipse2Imex - TranslateEclipsekeyNNC", qRecord)
        Resume Exit1
    End Sub


End Module
