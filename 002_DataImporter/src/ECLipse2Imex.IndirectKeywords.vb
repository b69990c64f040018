' Routes one deck keyword to the routine that translates or records it. The branch is chosen from
' the exact keyword, from its first three to six characters, and, for array and box-editing
' keywords, from the section name in zSect. Branches are tested top to bottom and the first match
' wins, so an earlier, more specific test shadows later ones. Results come back through ByRef
' arguments: qTrans says whether the keyword was recognised and qOK whether the dispatch finished,
' while iPos, nTrans and nTransKey are handed on to the handlers. Runtime errors are caught,
' logged through DataImporterDebug and turned into a plain return with qOK False.
Partial Module ECLipse2Imex
    ''' <summary>
    ''' Callers should read qOK and qTrans together: qTrans True with qOK False means the keyword
    ''' was recognised but its handler raised an error or signalled failure through qDebug. The
    ''' incoming value of qTrans is overwritten before any handler runs.
    ''' </summary>
    Public Sub TransLateIndirectToImex(ByRef qComments As Boolean, ByRef zKey As String, ByRef zSect As String, ByRef iPos As Integer, ByRef iKeyEnd As Integer, ByRef qTrans As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' Starts False and is handed to the handlers. In the SWL and RSCONST branches, a False
        ' value after the call ends the method before qOK is set.
        Dim qDebug As Boolean
        ' Cleared first so that the error path and both qDebug early exits report failure. Only
        ' falling through to the end sets it True.
        qOK = False
        ' Any runtime error here, including one raised by a handler that does not trap it itself,
        ' jumps to the logging block at the end.
        On Error GoTo ProcessErrorTranslateintoIMEX
        Dim nKey As Integer
        Dim zKey3 As String
        Dim zKey4 As String
        Dim zKey5 As String
        Dim zKey6 As String
        zKey3 = ""
        zKey4 = ""
        zKey5 = ""
        zKey6 = ""
        ' A Nothing or empty key gives length 0, so no prefix is filled and Substring is never
        ' asked for more characters than the key has.
        If String.IsNullOrEmpty(zKey) Then
            nKey = 0
        Else
            nKey = zKey.Length
        End If
        zKey3 = ""
        zKey4 = ""
        zKey5 = ""
        zKey6 = ""
        ' Each prefix is taken only when the key is long enough; otherwise it stays empty and
        ' matches none of the prefix tests. For "MULTX" (length 5), zKey3 is "MUL", zKey4 "MULT",
        ' zKey5 "MULTX", and zKey6 stays empty. These prefix tests let whole families such as
        ' MULTX or PERMY share one branch.
        If nKey > 2 Then
            zKey3 = zKey.Substring(0, 3)
        End If
        If nKey > 3 Then
            zKey4 = zKey.Substring(0, 4)
        End If
        If nKey > 4 Then
            zKey5 = zKey.Substring(0, 5)
        End If
        ' zKey6 needs at least six characters, so the REGIONS test zKey6 = "IMBNUM" matches IMBNUM
        ' itself and any longer key starting with it.
        If nKey > 5 Then
            zKey6 = zKey.Substring(0, 6)
        End If

        ' The keyword is assumed known, and only the final Else clears this. Keys caught by
        ' branches with no body, such as COMPORD, SCDPDIMS and WSCTAB, are therefore reported as
        ' recognised while nothing is called for them.
        qTrans = True
        ' Dimension and option keywords share one handler. Like the ACTION, COORDSYS and LGR
        ' handlers below, it is also passed qTrans, unlike most other handlers.
        If zKey = "ACTDIMS" Or zKey = "AQUDIMS" Or zKey = "ENDSCALE" Or zKey = "EQLDIMS" Or zKey = "EQLOPTS" Or zKey = "FAULTDIM" Or zKey = "GRIDOPTS" Or zKey = "MISCIBLE" Or zKey = "PIMTDIMS" Or zKey = "REGDIMS" Or
           zKey = "ROCKCOMP" Or zKey = "SATOPTS" Or zKey = "TABDIMS" Or zKey = "TRACERS" Or zKey = "VFPIDIMS" Or zKey = "VFPPDIMS" Or zKey = "WELLDIMS" Or zKey = "DIMENS" Or zKey = "COMPS" Or zKey = "GRAVDR" Then
            TransLateEclipseKeysGlobals(qComments, zKey, iPos, nTrans, nTransKey, qTrans, qDebug)
        ElseIf zKey = "ACTIONW" Or zKey = "ACTIONG" Then
            TransLateEclipseKeysACTION(qComments, zKey, iPos, nTrans, nTransKey, qTrans, qDebug)
        ElseIf zKey = "ACTIONX" Or zKey = "ACTIONR" Then
            TranslateEclipsekeyACTIONX(qComments, zKey, iPos, nTrans, nTransKey, qTrans, qDebug)
        ElseIf zKey = "AQUANCON" Or zKey = "AQUCT" Or zKey = "AQUTAB" Or zKey = "AQUFET" Or zKey = "AQUFETP" Then
            ' Aquifer keywords are passed only the key, position and qDebug, so nTrans and
            ' nTransKey are not handed along for them.
            recordEclipseKeysAQUIFERS(zKey, iPos, qDebug)
        ElseIf zKey = "APIGROUP" Then
            TransLateEclipseKeyAPIGROUP(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "COORDSYS" Then
            TransLateEclipseKeyCOORDSYS(qComments, iPos, qTrans, nTrans, nTransKey, qDebug)
        ElseIf zKey = "CARFIN" Or zKey = "RADFIN" Then
            TransLateEclipseKeysLGR(qComments, zKey, iPos, nTrans, nTransKey, qTrans, qDebug)
        ElseIf zKey = "NXFIN" Or zKey = "NYFIN" Or zKey = "NZFIN" Or zKey = "HXFIN" Or zKey = "HYFIN" Or zKey = "HZFIN" Then
            TransLateEclipseKeysLGRProps(qComments, zKey, iPos, nTrans, nTransKey, qTrans, qDebug)
        ElseIf zKey = "COMPDAT" Or zKey = "COMPDATL" Then
            ' The flag is set just before it is tested, so COMPDAT and COMPDATL go to the
            ' NEWCOMPDAT handler, and qCOMPDATNEW is left True afterwards.
            qCOMPDATNEW = True
            If qCOMPDATNEW = True Then
                TransLateEclipseKeyNEWCOMPDAT(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
            Else
                TransLateEclipseKeyCOMPDAT(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
            End If
        ElseIf zKey = "COMPRP" Or zKey = "COMPRPL" Then
            TransLateEclipseKeyCOMPRP(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "COMPLUMP" Then
            TransLateEclipseKeyCOMPLUMP(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "COMPORD" Then
        ElseIf zKey = "DATES" Then
            TransLateEclipseKeyDATES(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "DUALPORO" Or zKey = "DUALPERM" Then
            recordEclipseKeysRUNSPEC(zKey, iPos, qDebug)
        ElseIf zKey = "DZMTRX" Then
            ' The DZMTRX flag-and-value pair goes to the generic real-keyword helper. SIGMA and
            ' SIGMAGD further down use the same helper with their own pairs.
            recordRealGlobalKeyword(qComments, iPos, qDZMTRX_G, dDZMTRX_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "MULTREGT" Then
            ' Tested before the GRID, EDIT and SCHEDULE branches, whose zKey4 = "MULT" test would
            ' otherwise also catch MULTREGT and MULTREGP. The current section is passed on here.
            TransLateEclipseKeyMULTREGT(zSect, qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "MULTREGP" Then
            TransLateEclipseKeyMULTREGP(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "OPERATER" Then
            TransLateEclipseKeyOPERATER(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zSect = "GRID" And (zKey = "BOX" Or zKey = "COPY" Or zKey = "COPYBOX" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "TOPS" Or zKey = "MIDS" Or
                zKey4 = "MULT" Or zKey = "PORO" Or zKey4 = "PERM" Or zKey = "DPGRID" Or zKey = "MULTFLT" Or zKey = "DZ" Or zKey = "DY" Or zKey = "DX" Or zKey = "DTHETA" Or zKey = "DR" Or zKey = "NTG" Or zKey = "DZNET" Or
                zKey = "ACTNUM" Or zKey = "COORD" Or zKey = "ZCORN" Or zKey = "SIGMAV" Or zKey = "SIGMAGDV" Or zKey = "FLUXNUM" Or zKey = "DIFFMMF" Or zKey = "EQUALREG" Or zKey = "ADDREG" Or zKey = "MULTIREG" Or
                zKey = "ADDZCORN" Or zKey = "EQLZCORN" Or zKey = "MULTPV" Or zKey = "MULTNUM" Or zKey = "FLUXNUM" Or zKey = "DZMTRXV" Or zKey = "DPNUM" Or zKey = "OPERNUM") Then
            ' Reached only in the GRID section. Box and array operations such as EQUALS or COPY
            ' are tied to a section: the same key under RUNSPEC matches no branch and ends with
            ' qTrans False. The shared zGrid_G value is passed to the GRID, EDIT, SOLUTION, PROPS,
            ' E300 and SCHEDULE recorders.
            recordEclipseKeysGRID(qComments, zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "JFUNC" Or zKey = "JFUNCR" Then
            TransLateEclipseKeyJFUNC(zKey, qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "MAPAXES" Then
            TransLateEclipseKeyMAPAXES(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "MAPUNITS" Then
            TransLateEclipseKeyMAPUNITS(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GRIDUNIT" Then
            TransLateEclipseKeyGRIDUNIT(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zSect = "EDIT" And (zKey = "BOX" Or zKey = "COPY" Or zKey = "COPYBOX" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey4 = "MULT" Or zKey4 = "TRAN" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Or
                zKey = "MULTFLT" Or zKey = "MULTPV" Or zKey = "EQUALREG" Or zKey = "ADDREG" Or zKey = "MULTIREG") Then
            ' EDIT accepts the zKey4 prefix "TRAN" as well as "MULT", so any TRAN-prefixed array
            ' is recorded here. In GRID such keys match no branch.
            recordEclipseKeysEDIT(qComments, zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "PORV" Then
            TransLateEclipseKeyPORV(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "ENDBOX" Then
            TransLateEclipseKeyENDBOX(iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "ENDFIN" Then
            TransLateEclipseKeyENDFIN(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "FAULTS" Then
            TransLateEclipseKeyFAULTS(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "PINCH" Or zKey = "PINCHOUT" Then
            TransLateEclipseKeysPINCH(zKey, qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zSect = "SOLUTION" And (zKey = "ADD" Or zKey = "BOX" Or zKey = "COPY" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADDREG" Or zKey = "EQUALREG" Or zKey = "MULTIREG" Or zKey = "MAXVALUE" Or
                zKey = "MINVALUE" Or zKey = "EQUIL" Or zKey = "APIVD" Or zKey = "PBVD" Or zKey = "RSVD" Or zKey = "PDVD" Or zKey = "RVVD" Or zKey = "RS" Or zKey = "PBUB" Or zKey = "SGAS" Or zKey = "SWAT" Or
                zKey = "SOIL" Or zKey = "PRESSURE" Or zKey = "OILAPI" Or zKey = "DATUM" Or zKey = "PRVD" Or zKey = "RTEMPVD") Then
            ' RSVD and RVVD also reach this same recorder from PROPS through the next branch. In
            ' any other section they fall through to the Else.
            recordEclipseKeysSOLUTION(zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf zSect = "PROPS" And (zKey = "RSVD" Or zKey = "RVVD") Then
            recordEclipseKeysSOLUTION(zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GCONINJE" Then
            TransLateEclipseKeyGCONINJE(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GCONPROD" Then
            TransLateEclipseKeyGCONPROD(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GCONPRI" Then
            TransLateEclipseKeyGCONPRI(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "PRIORITY" Then
            TransLateEclipseKeyPRIORITY(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GECON" Then
            TransLateEclipseKeyGECON(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GLIFTOPT" Then
            TransLateEclipseKeyGLIFTOPT(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GRUPTARG" Then
            TransLateEclipseKeyGRUPTARG(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GRUPTREE" Then
            TransLateEclipseKeyGRUPTREE(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GPMAINT" Then
            TransLateEclipseKeyGPMAINT(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "INRAD" Then
            ' INRAD goes through TransLateRealGlobalKeyword with the single value DINRAD_G, not
            ' the flag-and-value pair that recordRealGlobalKeyword takes.
            TransLateRealGlobalKeyword(qComments, iPos, DINRAD_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "FIELDSEP" Then
            TransLateEclipseKeyFIELDSEP(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "MINPV" Or zKey = "MINPORV" Then
            TransLateEclipseKeyMINPV(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "NNC" Then
            TransLateEclipseKeyNNC(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "EDITNNC" Then
            TransLateEclipseKeyEDITNNC(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zSect = "PROPS" And (zKey = "ADD" Or zKey = "BOX" Or zKey = "COPY" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "EQUALREG" Or zKey = "ADDREG" Or zKey = "MULTIREG" Or zKey = "MAXVALUE" Or
                zKey = "MINVALUE" Or zKey4 = "SGCR" Or zKey3 = "SGL" Or zKey3 = "SGU" Or zKey5 = "SOGCR" Or zKey5 = "SOWCR" Or zKey4 = "SWCR" Or zKey3 = "SWU" Or zKey = "KRG" Or zKey = "KRO" Or zKey = "KRW" Or
                zKey = "PRCORR" Or zKey = "SWATINIT") Then
            ' PRCORR is listed here and in the E300 branch below. In PROPS this branch is reached
            ' first, so PRCORR goes to recordEclipseKeysE300Props only from other sections. The
            ' prefix tests take families; for example, "SWCRX" matches through zKey4 = "SWCR".
            recordEclipseKeysProps(zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf (zSect = "PROPS") AndAlso (zKey = "KRWR" Or zKey = "KRGR" Or zKey = "KRORW" Or zKey5 = "KRORG" Or zKey3 = "PCW" Or zKey3 = "PCG") Then
            ' zKey5 = "KRORG" and the zKey3 tests "PCW" and "PCG" accept any key starting with
            ' those letters, while KRWR, KRGR and KRORW must match exactly.
            recordEclipseKeysProps(zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf (zSect = "PROPS") AndAlso (zKey = "PLYVISC" Or zKey = "PLYSHEAR" Or zKey = "PLYROCK" Or zKey = "PLYADS" Or zKey = "TEMPVD" Or zKey = "PLYMAX") Then
            recordEclipseKeysProps(zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf (zSect = "PROPS") AndAlso (zKey3 = "SWL") Then
            ' SWL and every PROPS key starting with those three letters are recorded first, before
            ' the optional extra record below.
            recordEclipseKeysProps(zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
            ' A False qDebug after recording leaves here, skipping both the extra record and qOK =
            ' True.
            If qDebug = False Then
                Exit Sub
            End If
            ' When isGasWaterWithNoDisGasOrVapOil() returns True and qSGU_G is False, a second
            ' record is made under the fixed key below. And evaluates both operands, so the
            ' function is called whatever qSGU_G holds.
            If (isGasWaterWithNoDisGasOrVapOil()) And (Not qSGU_G) Then
                Dim zKeyToSend As String
                zKeyToSend = "DUMMY_CONNATE_LIQUID_KEY"
                recordEclipseKeysProps(zKeyToSend, iPos, zGrid_G, nTrans, nTransKey, qDebug)
                ' The same early exit applies after the extra record.
                If qDebug = False Then
                    Exit Sub
                End If
            End If
        ElseIf zKey = "EOS" Or zKey = "PRCORR" Or zKey = "CNAMES" Or zKey = "RTEMP" Or zKey = "PEDERSEN" Then
            recordEclipseKeysE300Props(qComments, zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf (zSect = "PROPS") AndAlso (zKey = "TCRIT" Or zKey = "PCRIT" Or zKey = "VCRIT" Or zKey = "ZCRIT" Or zKey = "MW" Or zKey = "ACF" Or zKey = "OMEGAB" Or zKey = "OMEGAA" Or zKey = "SSHIFT" Or
                zKey = "BIC" Or zKey = "PARACHOR" Or zKey = "TBOIL") Then
            ' Component property keys in PROPS are recorded through the propsRecording object and
            ' are not given the comment flag, counters or zGrid_G.
            propsRecording.recordEclipseKeysPropsComposition(zKey, iPos, qDebug)
        ElseIf zKey = "PVCO" Or zKey = "PVDG" Or zKey = "PVDO" Or zKey = "PVTG" Or zKey = "PVTO" Or zKey = "PVTW" Or zKey = "PVDS" Or zKey = "PVTWSALT" Or zKey = "PVZG" Or zKey = "PVCDO" Or
               zKey = "DENSITY" Or zKey = "DIFFC" Or zKey = "GRAVITY" Or zKey = "RSCONST" Or zKey = "RSCONSTT" Or zKey = "STOG" Or zKey = "STOW" Or zKey = "STVP" Or zKey = "TLMIXPAR" Then
            ' Every PVT-table key is recorded first. RSCONST then gets the extra
            ' TranslateEclipseKeyRSCONST step, and a False qDebug from that step returns before
            ' qOK is set. RSCONSTT gets only the record.
            recordEclipseKeysPVT(zKey, iPos, qDebug)
            If zKey = "RSCONST" Then
                TranslateEclipseKeyRSCONST(qDebug)
                If qDebug = False Then Return
            ElseIf zKey = "RSCONSTT" Then
            End If
        ElseIf zKey = "QDRILL" Then
            TransLateEclipseKeyQDRILL(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SALINITY" Then
            TransLateEclipseKeySALINITY(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SCALECRS" Then
            TransLateEclipseKeySCALECRS(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SGFN" Or zKey = "SGOF" Or zKey = "SLGOF" Or zKey = "SOF2" Or zKey = "SOF3" Or zKey = "SOF32D" Or zKey = "SWFN" Or zKey = "SWOF" Or zKey = "STONE1" Or zKey = "STONE2" Or zKey = "SGWFN" Then
            recordEclipseKeysRELPERM(zKey, iPos, qDebug)
        ElseIf zKey = "SCDPTAB" Or zKey = "SCDATAB" Then
            TransLateEclipseKeysSCDPTAB(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SCDPDIMS" Or zKey = "WSCTAB" Then
        ElseIf zKey = "ROCK" Or zKey = "ROCKTAB" Or zKey = "ROCKTABH" Or zKey = "OVERBURD" Then
            recordEclipseKeysROCK(zKey, iPos, qDebug)
        ElseIf zSect = "REGIONS" And (zKey = "ADD" Or zKey = "BOX" Or zKey = "COPY" Or zKey = "COPYBOX" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADDREG" Or zKey = "EQUALREG" Or zKey = "MULTIREG" Or
                zKey = "MINVALUE" Or zKey = "MAXVALUE" Or zKey = "PVTNUM" Or zKey = "ROCKNUM" Or zKey = "EQLNUM" Or zKey = "SATNUM" Or zKey = "EOSNUM" Or zKey = "FIPNUM" Or zKey = "MISCNUM" Or
                zKey5 = "KRNUM" Or zKey6 = "IMBNUM" Or zKey3 = "FIP") Then
            ' zKey5 = "KRNUM", zKey6 = "IMBNUM" and zKey3 = "FIP" take whole families, so FIPNUM
            ' is matched twice and any other FIP-prefixed key reaches this recorder too. This
            ' section recorder is not passed zGrid_G.
            recordEclipseKeysREGIONS(zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "REFINE" Then
            TransLateEclipseKeyREFINE(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "ROCKOPTS" Then
            TransLateEclipseKeyROCKOPTS(iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SIGMA" Then
            recordRealGlobalKeyword(qComments, iPos, qSIGMA_G, dSIGMA_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SIGMAGD" Then
            recordRealGlobalKeyword(qComments, iPos, qSIGMAGD_G, dSIGMAGD_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "START" Then
            ' START shares the RUNSPEC recorder with DUALPORO and DUALPERM and, like them, is
            ' matched in any section.
            recordEclipseKeysRUNSPEC(zKey, iPos, qDebug)
        ElseIf zKey = "TITLE" Then
            TransLateEclipseKeyTITLE(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "THPRES" Then
            TransLateEclipseKeyTHPRES(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "THPRESFT" Then
            TransLateEclipseKeyTHPRESFT(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zSect = "SCHEDULE" And (zKey = "BOX" Or zKey = "COPY" Or zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Or zKey4 = "MULT" Or zKey4 = "OVER" Or
                zKey = "SATNUM" Or zKey = "IMBNUM") Then
            ' SCHEDULE also accepts the zKey4 prefix "OVER" alongside "MULT". MULTREGT and
            ' MULTREGP never arrive here, because their own branches come first.
            recordEclipseKeysSCHEDULE(qComments, zKey, iPos, zGrid_G, nTrans, nTransKey, qDebug)
        ElseIf zKey = "DRSDT" Then
            TransLateEclipseKeyDRSDT(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "TSTEP" Then
            TransLateEclipseKeyTSTEP(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "TIME" Then
            TransLateEclipseKeyTIME(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "NEXTSTEP" Or zKey = "NEXT" Or zKey = "NEXTSTPL" Then
            TransLateEclipseKeyNEXTSTEP(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "TUNING" Then
            TransLateEclipseKeyTUNING(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "SEPCOND" Then
            TransLateEclipseKeySEPCOND(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "VFPPROD" Or zKey = "VFPINJ" Then
            TransLateEclipseKeyVFP(zKey, qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WCONHIST" Then
            TransLateEclipseKeyNEWWCONHIST(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WCONINJ" Then
            TransLateEclipseKeyWCONINJ(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WCONINJE" Then
            TransLateEclipseKeyWCONINJE(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WCONINJH" Then
            TransLateEclipseKeyWCONINJH(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WCONPROD" Then
            TransLateEclipseKeyWCONPROD(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WCUTBACK" Then
            TransLateEclipseKeyWCUTBACK(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WDFAC" Then
            TransLateEclipseKeyWDFAC(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WECON" Then
            TransLateEclipseKeyWECON(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WECONINJ" Then
            TransLateEclipseKeyWECONINJ(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WEFAC" Then
            TransLateEclipseKeyWEFAC(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "GEFAC" Then
            TransLateEclipseKeyGEFAC(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELDRAW" Then
            TransLateEclipseKeyWELDRAW(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELLINJE" Then
            TransLateEclipseKeyWELLINJE(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELLWAG" Then
            TransLateEclipseKeyWELLWAG(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELOPEN" Or zKey = "WELOPENL" Then
            TransLateEclipseKeyWELOPEN(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELPI" Then
            TransLateEclipseKeyWELPI(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELSPECL" Or zKey = "WELSPECS" Then
            TransLateEclipseKeyWELSPECS(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELLSPEC" Then
            TransLateEclipseKeyWELLSPEC(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WELTARG" Then
            TransLateEclipseKeyWELTARG(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WGRUPCON" Then
            TransLateEclipseKeyWGRUPCON(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WHISTCTL" Then
            TransLateEclipseKeyWHISTCTL(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WLIFTOPT" Then
            TransLateEclipseKeyWLIFTOPT(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WLIST" Then
            TransLateEclipseKeyWLIST(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WLISTARG" Then
            TransLateEclipseKeyWLISTARG(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WLISTNAM" Then
            TransLateEclipseKeyWLISTNAM(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WSEPCOND" Then
            TransLateEclipseKeyWSEPCOND(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WPIMULT" Or zKey = "WPIMULTL" Then
            TransLateEclipseKeyNEWWPIMULT(qComments, zKey, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "WPOLYMER" Then
            TransLateEclipseKeyWPOLYMER(qComments, iPos, nTrans, nTransKey, qDebug)
        ElseIf zKey = "STOP" Then
            ' Like MULTREGT, STOP is also given zSect.
            TransLateEclipseKeySTOP(qComments, iPos, zSect, nTrans, nTransKey, qDebug)
        Else
            ' No branch matched. qTrans is False, but qOK still ends True, because an unknown
            ' keyword is not treated as an error.
            qTrans = False
        End If

        ' Reached for every key, matched or not, unless a handler raised an error or one of the
        ' qDebug early exits was taken.
        qOK = True
' Shared exit point. Normal flow falls into it and the error block resumes to it, leaving qOK as
' it stood at that moment.
ErrorTranslateintoIMEX:
        Exit Sub
ProcessErrorTranslateintoIMEX:
        ' Logs the runtime error text together with the method name. qOK is still False here,
        ' because any error arrives before the final assignment.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateIndirectToImex", qDebug)
        ' Resume clears the pending error and continues at the exit label. The caller sees a
        ' normal return with qOK False and qTrans as it was set before the failure.
        Resume ErrorTranslateintoIMEX
    End Sub
End Module
