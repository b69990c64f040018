' Translates two ECLIPSE schedule keywords into IMEX input. The first is the well productivity
' multiplier, WPIMULT, or WPIMULTL for local-grid cells; the second is the WHISTCTL
' history-control mode. Both routines find the keyword's records with getEclipseKeywordLimits,
' mark the keyword and its lines as translated, pass comment lines on to the IMEX run and split
' each data record into arguments. A multiplier record is matched against the perforation table
' vWellPerfData_AG of each named well. Depending on the shared qNewWPIMULT flag, it then either
' rewrites the perforation's KH through UpdatePerfList or appends "*LAYER-CTRL ... *WIMULT" line
' pairs to zWPIMULT_AG. WHISTCTL writes no IMEX text; it only records its mode in module-level
' globals.
Imports DataImporter.getEclipseData
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.ECLipse2Imex
Imports DataImporter.Ecl2ImexGlobals


Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Handles one WPIMULT or WPIMULTL keyword found at iPos; zKey chooses which. For WPIMULTL,
    ''' argument 2 may name the local grid, so every location and lump field sits one place further
    ''' right than for WPIMULT.
    ''' </summary>
    Public Sub TransLateEclipseKeyNEWWPIMULT(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim kBegin As Integer

        Dim mWPIMULTLU As Integer()
        Dim mWPIMULTLUD As Integer()
        Dim mWPIMULTDD As Integer()
        Dim mPerfLocation As Integer()
        Dim mActiveWell As Integer
        Dim qLGRwellNameFlag As Boolean
        Dim qDPORORadius As Boolean
        Dim qFOUND_I As Boolean
        Dim qFOUND_J As Boolean
        Dim qFR As Boolean
        Dim zArguments As String()
        Dim zLGRNAMEPERF As String
        Dim zLGREFINEJ As String
        Dim zLGREFINEK As String
        Dim zLine As String
        Dim zPerforationString As String
        Dim zPERFI As String
        Dim zPERFJ As String
        Dim zPERFK As String
        Dim zPERFLOCATION As String
        Dim zPERFLOCATIONJ As String
        Dim zPERFLOCATIONK As String
        Dim zThisWell As String
        Dim zWellRoot As String
        Dim zWellDefinedName As String
        Dim zWellCURRENTLIST As String()
        Dim zWPIMULT As String()
        Dim zWPIMULTFROM As String
        Dim zWPIMULTINC As String
        Dim zWPIMULTLAYER As String
        Dim zWPIMULTLGR As String
        Dim zWPIMULTLUMPED As String()
        Dim zWPIMULTRESTART As String
        Dim zWPIMULTTO As String
        Dim zIS_PERFSTATUS As String
        Dim zIS_PERFKH As String
        Dim zIS_PERFRW As String
        Dim zIS_PERFDD As String
        Dim zIS_PERFDFACTOR As String
        Dim zIS_PERFPRESSURE As String
        Dim zIS_PERFCOMMENTS As String
        Dim zIS_PERFDIRECTION As String
        Dim zIS_PERFCONNLENGTH As String

        ' qOK is cleared first. The final assignment to True is reached only if no runtime error
        ' jumps to Err_Renamed.
        qOK = False

        On Error GoTo Err_Renamed

        Dim iStart As Integer
        Dim iEnd As Integer
        Dim nArgument As Integer
        Dim nArguments As Integer
        Dim nWellsinList As Integer
        Dim nLGRWellLength As Integer
        Dim iWPIMULTLUMP As Integer
        Dim iWPIMULTLUMPEND As Integer
        Dim qFound As Boolean
        Dim nWords As Integer
        Dim z As Double

        zWPIMULTINC = ""
        zPERFI = ""
        zPERFJ = ""
        zPERFK = ""
        zLGRNAMEPERF = ""
        zLGREFINEJ = ""
        zLGREFINEK = ""
        zPERFLOCATION = ""
        zPERFLOCATIONJ = ""
        zPERFLOCATIONK = ""
        zIS_PERFKH = ""
        zIS_PERFRW = ""
        zIS_PERFSTATUS = ""
        zIS_PERFDIRECTION = ""
        zIS_PERFDD = ""
        zLine = ""
        zWellDefinedName = ""
        zThisWell = ""
        zWellRoot = ""
        zIS_PERFDFACTOR = ""
        zIS_PERFPRESSURE = ""
        zIS_PERFCOMMENTS = ""
        zIS_PERFCONNLENGTH = ""
        zPerforationString = ""
        zWPIMULTLGR = ""
        zWPIMULTRESTART = ""
        zWPIMULTFROM = ""
        zWPIMULTTO = ""
        zWPIMULTLAYER = ""

        ReDim zWellCURRENTLIST(0)
        ReDim zArguments(1)
        ReDim zWPIMULT(1)
        ReDim zWPIMULTLUMPED(2)

        ReDim mPerfLocation(2)
        ReDim mWPIMULTLU(2)
        ReDim mWPIMULTDD(2)
        ReDim mWPIMULTLUD(2)

        ' iEnd to nArgument are the 1-based line numbers of the keyword's records in zEclipse_AG,
        ' hence the j - 1 index below. When nWords is zero, no record is read and only the keyword
        ' line is flagged.
        getEclipseKeywordLimits(iPos, iStart, iEnd, nArgument, nWords, qFound)

        Call FlagKeywordAsTransLated(iPos, iStart, nTrans, nTransKey, qFound)

        If nWords > 0 Then
            For j = iEnd To nArgument
                ' Comment lines inside the keyword are copied into the IMEX run and are not
                ' flagged by FlagLineAsTransLated further down.
                zLine = zEclipse_AG(j - 1)
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qFound)
                Else
                    ' After splitting, element 0 is the well name or well list and element 1 is
                    ' the multiplier; any optional location fields follow.
                    Call processEclipseArgumentLine(zLine, zArguments, nArguments, qFound)

                    If nArguments > 0 Then
                        If zKey = "WPIMULT" Then
                            'qCHECK NO DPORO 
                            qDPORORadius = False
                            kBegin = 0
                        ElseIf zKey = "WPIMULTL" Then
                            If nArguments > 2 Then
                                If IsNumeric(zArguments(2)) = False Then
                                    qDPORORadius = True
                                Else
                                    qDPORORadius = False
                                End If
                            Else
                                qDPORORadius = False
                            End If
                            kBegin = 1
                        Else
                            qDPORORadius = False
                            kBegin = 0
                        End If

                        ' qFOUND_J stays True only while every location and lump field is
                        ' defaulted, which marks a record for the whole well; each explicit field
                        ' clears it. A record with nothing past the multiplier keeps it True, so
                        ' location values left over from an earlier record are never consulted.
                        qFOUND_J = True
                        qFR = False

                        If nArguments > 2 + kBegin Then
                            If nArguments < 3 + kBegin Then
                                zWPIMULTFROM = "*"
                            Else
                                zWPIMULTFROM = zArguments(2 + kBegin)
                            End If
                            If Not zWPIMULTFROM = "*" Then qFOUND_J = False
                            If nArguments < 4 + kBegin Then
                                zWPIMULTTO = "*"
                            Else
                                zWPIMULTTO = zArguments(3 + kBegin)
                            End If
                            If Not zWPIMULTTO = "*" Then qFOUND_J = False
                            If nArguments < 5 + kBegin Then
                                zWPIMULTLAYER = "*"
                            Else
                                zWPIMULTLAYER = zArguments(4 + kBegin)
                            End If
                            ' Lump bounds go through CType to Integer, so a non-numeric bound
                            ' raises an error that abandons the keyword through the handler. A "*"
                            ' or a missing bound becomes -1.
                            If nArguments >= 6 + kBegin Then
                                If Not zArguments(5 + kBegin) = "*" Then
                                    iWPIMULTLUMP = CType(zArguments(5 + kBegin), Integer)
                                Else
                                    iWPIMULTLUMP = -1
                                End If
                            Else
                                iWPIMULTLUMP = -1
                            End If
                            ' An explicit bound of 0 still clears qFOUND_J, but only a bound above
                            ' 0 switches on the lump filter further down.
                            If Not iWPIMULTLUMP = -1 Then qFOUND_J = False
                            If nArguments >= 7 + kBegin Then
                                If Not zArguments(6 + kBegin) = "*" Then
                                    iWPIMULTLUMPEND = CType(zArguments(6 + kBegin), Integer)
                                Else
                                    iWPIMULTLUMPEND = -1
                                End If
                            Else
                                iWPIMULTLUMPEND = -1
                            End If
                            If Not iWPIMULTLUMPEND = -1 Then qFOUND_J = False

                            'check if it needs to be wrapped around

                            If QDPORO_G And Not zWPIMULTLAYER = "*" Then
                                ' In dual porosity, layers in the second half of NDIVIZ_G are
                                ' folded back onto the first half and marked with qFR. With
                                ' NDIVIZ_G = 20, layer 15 becomes 5 with qFR True, while layer 10
                                ' stays 10 with qFR False. Int on a non-numeric layer raises an
                                ' error.
                                i = CType(Int(zWPIMULTLAYER), Integer)
                                If i > NDIVIZ_G \ 2 Then
                                    i -= NDIVIZ_G \ 2
                                    qFR = True
                                End If
                                zWPIMULTLAYER = i.ToString
                            End If

                            ' Checked after folding, so a folded layer still counts as an explicit
                            ' location.
                            If Not zWPIMULTLAYER = "*" Then qFOUND_J = False

                        End If

                        ' Expands the well field into nWellsinList names; each name is then
                        ' processed as if the record had named it alone.
                        Call checkWellList(zArguments(0), zWellCURRENTLIST, nWellsinList, qOK)
                        For n = 1 To nWellsinList
                            zArguments(0) = zWellCURRENTLIST(n - 1)
                            zThisWell = zArguments(0)

                            ' Returns the root compared against each defined well and whether the
                            ' name is flagged as a local-grid well name. getWellNames uses the
                            ' flag and nLGRWellLength to produce the defined name for well m.
                            qLGRwellNameFlag = WellNameRoot(zThisWell, zWellRoot, nLGRWellLength)

                            For m = 1 To nWellNames_G
                                Call getWellNames(m, qLGRwellNameFlag, nLGRWellLength, zThisWell, zWellDefinedName, qFound)
                                If zWellDefinedName = zWellRoot Then
                                    ' Each matched well appends a (well, current date) column to
                                    ' WPIMULTLIST through ReDim Preserve. Nothing checks for
                                    ' duplicates, so a well matched by two records is listed
                                    ' twice.
                                    nWPIMULTLIST_G += 1
                                    ReDim Preserve WPIMULTLIST(1, nWPIMULTLIST_G - 1)
                                    WPIMULTLIST(0, nWPIMULTLIST_G - 1) = zThisWell
                                    WPIMULTLIST(1, nWPIMULTLIST_G - 1) = zCurrentDate

                                    ' A whole-well record appends a header carrying the multiplier
                                    ' plus an empty second line, so zWPIMULT_AG grows in pairs in
                                    ' this branch as in the append path. The multiplier is not
                                    ' checked as numeric here, and qNewWPIMULT is not consulted.
                                    If qFOUND_J = True Then
                                        nWPIMULT_G += 2
                                        ReDim Preserve zWPIMULT_AG(nWPIMULT_G - 1)
                                        zWPIMULT(0) = "*LAYER-CTRL  " & setWellName(getActiveWellName(m)) & "  *WIMULT  " & zArguments(1)
                                        zWPIMULT(1) = ""
                                        zWPIMULT_AG(nWPIMULT_G - 2) = zWPIMULT(0)
                                        zWPIMULT_AG(nWPIMULT_G - 1) = zWPIMULT(1)
                                    Else

                                        ' Column 19 of vWellData_AG serves as the count of stored
                                        ' perforations of well m; each perforation l is tested
                                        ' separately.
                                        mActiveWell = CType(vWellData_AG(19, m - 1), Integer)

                                        For l = 1 To mActiveWell
                                            zPERFI = CType(vWellPerfData_AG(0, l - 1, m - 1), String)
                                            zPERFJ = CType(vWellPerfData_AG(1, l - 1, m - 1), String)
                                            zPERFK = CType(vWellPerfData_AG(2, l - 1, m - 1), String)
                                            zPERFLOCATION = zPERFI
                                            zPERFLOCATIONJ = zPERFJ
                                            zPERFLOCATIONK = zPERFK
                                            ' For WPIMULTL, columns 15 to 17 replace the global I,
                                            ' J, K for matching. zPERFI, zPERFJ and zPERFK keep
                                            ' the global indices, which are used when text is
                                            ' written.
                                            If kBegin = 1 Then
                                                zLGRNAMEPERF = CType(vWellPerfData_AG(15, l - 1, m - 1), String)
                                                zLGREFINEJ = CType(vWellPerfData_AG(16, l - 1, m - 1), String)
                                                zLGREFINEK = CType(vWellPerfData_AG(17, l - 1, m - 1), String)
                                                zPERFLOCATION = zLGRNAMEPERF
                                                zPERFLOCATIONJ = zLGREFINEJ
                                                zPERFLOCATIONK = zLGREFINEK
                                            End If
                                            ' A perforation passes when each of I, J and K equals
                                            ' its record field or that field is "*". The
                                            ' comparison is on text, so "05" does not match "5".
                                            qFOUND_I = False
                                            If zPERFLOCATION = zWPIMULTFROM Or zWPIMULTFROM = "*" Then
                                                If zPERFLOCATIONJ = zWPIMULTTO Or zWPIMULTTO = "*" Then
                                                    If zPERFLOCATIONK = zWPIMULTLAYER Or zWPIMULTLAYER = "*" Then

                                                        ' Only a positive lump bound applies the lump
                                                        ' filter; otherwise the location test alone selects
                                                        ' the perforation.
                                                        If iWPIMULTLUMP > 0 Or iWPIMULTLUMPEND > 0 Then

                                                            ' Resetting qFR here discards any flag set by the
                                                            ' layer folding. In the lump path, only the
                                                            ' perforation's own "FR" marker in column 21 can set
                                                            ' it again.
                                                            qFR = False 'reset fractional multiplier 
                                                            If nCompletion > 0 Then
                                                                For k = 1 To nCompletion
                                                                    If zThisWell = zWellLump_AG(IS_WELLLUMPNAME_CG - 1, k - 1) Then
                                                                        If CType(zWellLump_AG(IS_WELLLUMPNUM_CG - 1, k - 1), Integer) >= iWPIMULTLUMP And CType(zWellLump_AG(IS_WELLLUMPNUM_CG - 1, k - 1), Integer) <= iWPIMULTLUMPEND Then
                                                                            If zPERFLOCATION = zWellLump_AG(IS_WELLLUMPILOC_CG - 1, k - 1) Or zWellLump_AG(IS_WELLLUMPILOC_CG - 1, k - 1) = "0" Then
                                                                                If zPERFLOCATIONJ = zWellLump_AG(IS_WELLLUMPJLOC_CG - 1, k - 1) Or zWellLump_AG(IS_WELLLUMPJLOC_CG - 1, k - 1) = "0" Then
                                                                                    ' The perforation's K must lie between the row's
                                                                                    ' upper and lower K. A row with KU 3 and KL 7
                                                                                    ' accepts K = 5 but not K = 8. CType makes a
                                                                                    ' non-numeric K raise an error.
                                                                                    If CType(zPERFLOCATIONK, Integer) <= CType(zWellLump_AG(IS_WELLLUMPKLLOC_CG - 1, k - 1), Integer) And CType(zPERFLOCATIONK, Integer) >= CType(zWellLump_AG(IS_WELLLUMPKULOC_CG - 1, k - 1), Integer) Then
                                                                                        qFOUND_I = True
                                                                                        If vWellPerfData_AG(21, l - 1, m - 1) = "FR" Then
                                                                                            qFR = True
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Next
                                                            Else
                                                                ' Without a lump table the range is read as
                                                                ' perforation indices of this well: perforation l
                                                                ' matches when its location equals that of any
                                                                ' perforation numbered from iWPIMULTLUMP (1 when
                                                                ' defaulted) to iWPIMULTLUMPEND.
                                                                For k = Math.Max(iWPIMULTLUMP, 1) To iWPIMULTLUMPEND
                                                                    ' The k-th stored perforation of the same well
                                                                    ' supplies the compared location, using global or
                                                                    ' local-grid columns by the same kBegin rule. Lumps
                                                                    ' 2 to 3 thus select every perforation sharing the
                                                                    ' cell of perforation 2 or 3.
                                                                    zWPIMULTLUMPED(0) = CType(vWellPerfData_AG(0, k - 1, m - 1), String)
                                                                    zWPIMULTLUMPED(1) = CType(vWellPerfData_AG(1, k - 1, m - 1), String)
                                                                    zWPIMULTLUMPED(2) = CType(vWellPerfData_AG(2, k - 1, m - 1), String)
                                                                    If kBegin = 1 Then
                                                                        zWPIMULTLUMPED(0) = CType(vWellPerfData_AG(15, k - 1, m - 1), String)
                                                                        zWPIMULTLUMPED(1) = CType(vWellPerfData_AG(16, k - 1, m - 1), String)
                                                                        zWPIMULTLUMPED(2) = CType(vWellPerfData_AG(17, k - 1, m - 1), String)
                                                                    End If
                                                                    ' All three indices must match as text; a match also
                                                                    ' takes the FR marker of perforation l, not of
                                                                    ' perforation k.
                                                                    If zPERFLOCATION = zWPIMULTLUMPED(0) And zPERFLOCATIONJ = zWPIMULTLUMPED(1) And zPERFLOCATIONK = zWPIMULTLUMPED(2) Then
                                                                        qFOUND_I = True
                                                                        If vWellPerfData_AG(21, l - 1, m - 1) = "FR" Then
                                                                            qFR = True
                                                                        End If
                                                                    End If
                                                                Next
                                                            End If
                                                        Else
                                                            ' Without a lump filter, every perforation that
                                                            ' passed the location test is selected.
                                                            qFOUND_I = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' qNewWPIMULT chooses between rewriting perforations
                                            ' and appending WIMULT lines, and this routine never
                                            ' sets it back to False. With qCheckBox_G set,
                                            ' nNewWPIMULT lets only the first selected perforation
                                            ' switch it on; afterwards it keeps whatever value it
                                            ' already has.
                                            If qFOUND_I Then
                                                If qCheckBox_G = True Then
                                                    If nNewWPIMULT = 0 Then
                                                        qNewWPIMULT = True
                                                        nNewWPIMULT += 1
                                                    End If
                                                Else
                                                    qNewWPIMULT = True
                                                End If
                                            End If

                                            ' In the rewrite path, the multiplier is folded into
                                            ' the stored perforation's KH instead of being written
                                            ' as a separate keyword. Nothing happens when the
                                            ' multiplier is not numeric or the perforation was not
                                            ' selected.
                                            If qNewWPIMULT = False Then
                                                'replacing multiplyers

                                                If IsNumeric(zArguments(1)) = True And qFOUND_I Then
                                                    ' The well is registered and qNewPerf_G raised
                                                    ' before the stored perforation fields are read for
                                                    ' rewriting.
                                                    Call UpdateLocalWellList(zThisWell, zWellList_AG, iWellList_AG, nWellList_G)
                                                    qNewPerf_G = True
                                                    zIS_PERFSTATUS = CType(vWellPerfData_AG(4, l - 1, m - 1), String)
                                                    ' A defaulted or non-positive status is written as
                                                    ' "1". Any other non-numeric status fails the Double
                                                    ' conversion and ends the keyword through the
                                                    ' handler.
                                                    If zIS_PERFSTATUS = "*" Then
                                                        zIS_PERFSTATUS = "1"
                                                    ElseIf CType(zIS_PERFSTATUS, Double) <= 0 Then
                                                        zIS_PERFSTATUS = "1"
                                                    End If

                                                    zIS_PERFDIRECTION = CType(vWellPerfData_AG(3, l - 1, m - 1), String)
                                                    zIS_PERFKH = CType(vWellPerfData_AG(5, l - 1, m - 1), String)
                                                    zIS_PERFRW = CType(vWellPerfData_AG(9, l - 1, m - 1), String)
                                                    zIS_PERFDD = CType(vWellPerfData_AG(7, l - 1, m - 1), String)
                                                    zIS_PERFDFACTOR = CType(vWellPerfData_AG(12, l - 1, m - 1), String)
                                                    zIS_PERFPRESSURE = CType(vWellPerfData_AG(13, l - 1, m - 1), String)
                                                    zIS_PERFCOMMENTS = CType(vWellPerfData_AG(14, l - 1, m - 1), String)
                                                    zIS_PERFCONNLENGTH = CType(vWellPerfData_AG(21, l - 1, m - 1), String)

                                                    ' UpdatePerfList is reached only when KH is numeric;
                                                    ' a perforation with a non-numeric KH is left as
                                                    ' stored.
                                                    If IsNumeric(zIS_PERFKH) Then
                                                        ' A multiplier of exactly 1 leaves both KH and the
                                                        ' comment unchanged. Otherwise a positive KH is
                                                        ' scaled, so KH 250 with multiplier 0.5 gives 125; a
                                                        ' zero or negative KH is replaced by the multiplier
                                                        ' itself.
                                                        If Not Val(zArguments(1)) = 1.0# Then
                                                            z = Val(zIS_PERFKH)
                                                            If z < 0 Or z = 0 Then
                                                                zIS_PERFKH = zArguments(1)
                                                            Else
                                                                Dim z1 As Double = z * Val(zArguments(1))
                                                                zIS_PERFKH = z1.ToString
                                                            End If

                                                            ' The comment becomes a rebuilt perforation line: I
                                                            ' J K, the new KH, the status, rw only when numeric,
                                                            ' and then "*" followed by the direction.
                                                            zWPIMULTINC = " " & zPERFI & " " & zPERFJ & " " & zPERFK
                                                            zWPIMULTINC &= " " & zIS_PERFKH
                                                            zWPIMULTINC &= " " & zIS_PERFSTATUS
                                                            If IsNumeric(zIS_PERFRW) Then zWPIMULTINC &= " " & zIS_PERFRW
                                                            zWPIMULTINC &= " *" & zIS_PERFDIRECTION
                                                            zIS_PERFCOMMENTS = zWPIMULTINC
                                                        End If

                                                        ' All fields except KH, status and comment are
                                                        ' copied back from the stored perforation. "*K" and
                                                        ' the three empty strings are passed as constants.
                                                        Call UpdatePerfList(zThisWell, zPERFI, zPERFJ, zPERFK, zIS_PERFDIRECTION, zIS_PERFKH, zIS_PERFSTATUS, zIS_PERFDD, zIS_PERFRW, "*K", zIS_PERFDFACTOR, zIS_PERFPRESSURE, zIS_PERFCOMMENTS, zIS_PERFCONNLENGTH, "", "", "")

                                                    End If
                                                End If
                                            Else
                                                'adding new WPIMULT modifier
                                                If IsNumeric(zArguments(1)) = True And qFOUND_I Then

                                                    ' In the append path, each selected perforation adds
                                                    ' its own header and location pair, growing
                                                    ' zWPIMULT_AG by two.
                                                    nWPIMULT_G += 2
                                                    ReDim Preserve zWPIMULT_AG(nWPIMULT_G - 1)
                                                    zWPIMULT(0) = "*LAYER-CTRL  " & setWellName(getActiveWellName(m)) & "  *WIMULT  " & zArguments(1)

                                                    If kBegin = 1 Then
                                                        ' The grid name comes from argument 2 when the
                                                        ' record gives one; otherwise GetLGRNameFromWellName
                                                        ' derives it from the well name.
                                                        If qDPORORadius = True Then
                                                            zWPIMULTLGR = zArguments(2)
                                                        Else
                                                            zWPIMULTLGR = GetLGRNameFromWellName(zThisWell)
                                                        End If

                                                        ' Val turns a non-numeric index into 0 instead of
                                                        ' raising, unlike the CType conversions used
                                                        ' elsewhere.
                                                        mPerfLocation(0) = CType(Val(zLGRNAMEPERF), Integer)
                                                        mPerfLocation(1) = CType(Val(zLGREFINEJ), Integer)
                                                        mPerfLocation(2) = CType(Val(zLGREFINEK), Integer)

                                                        ' Fills mWPIMULTLU and mWPIMULTDD from the
                                                        ' local-grid cell of zWPIMULTLGR; each is written as
                                                        ' a triple, with the two separated by "/".
                                                        Call TransLateEclipseLGRLocation(zWPIMULTLGR, mPerfLocation, mWPIMULTLU, mWPIMULTDD)

                                                        ' "GLOBAL" gives "a b c / d e f". Any other result
                                                        ' is treated as an enclosing grid name and
                                                        ' translated once more, which puts a third triple in
                                                        ' front: "a b c / d e f / g h i".
                                                        zWPIMULTRESTART = checkNestRefineName(zWPIMULTLGR)
                                                        If zWPIMULTRESTART = "GLOBAL" Then
                                                            zWPIMULT(1) = mWPIMULTLU(0).ToString & " " & mWPIMULTLU(1).ToString & " " & mWPIMULTLU(2).ToString & " / " & mWPIMULTDD(0).ToString & " " & mWPIMULTDD(1).ToString & " " & mWPIMULTDD(2).ToString
                                                        Else
                                                            Call TransLateEclipseLGRLocation(zWPIMULTRESTART, mWPIMULTLU, mWPIMULTLUD, mWPIMULTLU)
                                                            zWPIMULT(1) = mWPIMULTLUD(0).ToString & " " & mWPIMULTLUD(1).ToString & " " & mWPIMULTLUD(2).ToString & " / " & mWPIMULTLU(0).ToString & " " & mWPIMULTLU(1).ToString & " " & mWPIMULTLU(2).ToString & " / " & mWPIMULTDD(0).ToString & " " & mWPIMULTDD(1).ToString & " " & mWPIMULTDD(2).ToString
                                                        End If
                                                    Else
                                                        ' Outside local grids, the location is the global "I
                                                        ' J K" of the perforation, for example "12 5 3".
                                                        zWPIMULT(1) = zPERFI & " " & zPERFJ & " " & zPERFK
                                                    End If
                                                    ' Dual-porosity locations end with " FR" when qFR is
                                                    ' set, either by a folded layer or by an FR
                                                    ' perforation in the lump path, and with " MT"
                                                    ' otherwise.
                                                    If QDPORO_G Then
                                                        If qFR = True Then
                                                            zWPIMULT(1) = zWPIMULT(1) & " FR"
                                                        Else
                                                            zWPIMULT(1) = zWPIMULT(1) & " MT"
                                                        End If
                                                    End If

                                                    ' Both lines are stored only after the location is
                                                    ' built, into the two slots just added.
                                                    zWPIMULT_AG(nWPIMULT_G - 2) = zWPIMULT(0)
                                                    zWPIMULT_AG(nWPIMULT_G - 1) = zWPIMULT(1)

                                                End If

                                            End If

                                        Next l

                                    End If
                                    ' A plain well name stops at the first defined well whose name
                                    ' matches the root. A local-grid name keeps searching, so
                                    ' every defined well sharing the root gets the record.
                                    If Not qLGRwellNameFlag Then Exit For
                                End If
                            Next m

                        Next n

                    End If

                    ' Every non-comment record is flagged as translated, whether or not any well
                    ' or perforation matched.
                    Call FlagLineAsTransLated(j, nTrans, qFound)
                End If
            Next j
        End If

        ' Reached only when all records were processed without a runtime error.
        qOK = True

Exit_Renamed:
        Exit Sub

Err_Renamed:

        ' Any runtime error, such as a failed number conversion, abandons the remaining records.
        ' It is logged with the routine name, and control returns without reaching qOK = True.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyNEWWPIMULT", qFound)
        Resume Exit_Renamed

    End Sub

    ''' <summary>
    ''' Reads the WHISTCTL keyword at iPos. The first argument of each record is the history-control
    ''' mode, and "NONE" is the default.
    ''' </summary>
    Public Sub TransLateEclipseKeyWHISTCTL(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim iEnd As Integer
        Dim i As Integer
        Dim iStart As Integer
        Dim j As Integer
        Dim nArgument As Integer
        Dim nArguments As Integer
        Dim nWords As Integer
        Dim qFound As Boolean

        Dim zArgument As String()
        Dim zArguments As String
        Dim zArguments2 As String
        Dim zArguments3 As String
        Dim zDefaultArg As String()
        Dim zReturnArg As String()
        Dim zLine As String

        ' qOK stays False unless the loop completes without an error jumping to Err_Renamed.
        qOK = False

        On Error GoTo Err_Renamed

        zLine = ""
        zArguments2 = ""
        zArguments3 = ""
        zArguments = ""

        ReDim zReturnArg(1)
        ReDim zArgument(1)
        ReDim zDefaultArg(1)

        ' These defaults and the count 2 are passed to upDateArguments, which fills zReturnArg for
        ' each record.
        zDefaultArg(0) = "NONE"
        zDefaultArg(1) = ""

        ' Records run from iEnd to nArgument and are read with a j - 1 index; a keyword with no
        ' words is only flagged.
        getEclipseKeywordLimits(iPos, iStart, iEnd, nArgument, nWords, qFound)
        Call FlagKeywordAsTransLated(iPos, iStart, nTrans, nTransKey, qFound)

        If nWords > 0 Then
            For j = iEnd To nArgument
                zLine = zEclipse_AG(j - 1)
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qFound)
                Else
                    ' A record must contain the "/" terminator. A line without it is reported as a
                    ' syntax error, shown in a message box unless qSilent_G is set, and always
                    ' logged; no arguments are read from it.
                    i = InStr(1, zLine, "/", CompareMethod.Binary)
                    If i > 0 Then
                        Call processEclipseArgumentLine(zLine, zArgument, nArguments, qFound)
                        If nArguments > 0 Then

                            Call upDateArguments(zArgument, nArguments, zDefaultArg, 2, zReturnArg, qFound)
                            ' In VB, a string compared with Nothing is also equal when it is
                            ' empty. An empty, "*" or "NONE" mode therefore leaves
                            ' qWHISTCTLOverride_G and zWHISTCTLMode_G as they were.
                            If zReturnArg(0) = Nothing Or zReturnArg(0) = "*" Or zReturnArg(0) = "NONE" Then
                                zArguments2 = "NONE"
                            Else
                                ' Any other mode sets the override flag and stores the mode as
                                ' written. With several records, the last non-default record wins.
                                qWHISTCTLOverride_G = True
                                zWHISTCTLMode_G = zReturnArg(0)
                            End If
                        End If
                    Else
                        zArguments = "Warning: Syntax Error in keyword" & zKeyWords_AG(iPos - 1)
                        If qSilent_G = False Then MsgBox(zArguments)
                        Call DataImporterDebug("DEBUG", zArguments, qFound)
                    End If
                End If
                ' Unlike the WPIMULT routine, this flags every line, including comment lines and
                ' lines with a syntax error.
                Call FlagLineAsTransLated(j, nTrans, qFound)
            Next j
        End If

        qOK = True

Exit_Renamed:
        Exit Sub

Err_Renamed:

        ' Any runtime error is logged with the routine name, and the routine returns with qOK
        ' still False.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWHISTCTL", qFound)
        Resume Exit_Renamed

    End Sub
End Module
