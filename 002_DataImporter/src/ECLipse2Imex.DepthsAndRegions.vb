' Translates depth tables and region data from a parsed Eclipse deck into Imex keyword lines, and
' holds routines that release shared state. Each translation sub reads module-level globals filled
' earlier. These include counts such as NTEQUL_G and NTFIP_G, flags such as qPBVD_G, and the
' Eclipse lines in zEclipse_AG. It then fetches tables or grid arrays through helper routines and
' writes tokens into Imex section buffers such as zImexIO_AG and zImexGrid_AG. The map routines
' also keep parsed values in globals (sMAPAXES_AG, zMAPUNITS_G) for later code. Each sub with a
' qOK parameter sets it True only on reaching its last step, and a runtime error is logged through
' DataImporterDebug and leaves qOK False. eraseArrays drops the shared buffers, so it has to run
' after the translation subs.
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.Ecl2ImexGlobals

Partial Module ECLipse2Imex

    ''' <summary>
    ''' Writes one *PBT table for each equilibration region, then one *PDEWT table for each region,
    ''' numbered by the loop index. When none of the PBVD or RSVD tables are present, it instead
    ''' builds the pressure table from RefPres with createPBArray. The same applies to PDVD or RVVD
    ''' and createPDewArray. Each fetched table passes through validateTable before its rows are
    ''' written.
    ''' </summary>
    Sub TransLateEclipseKeysDEPTH(ByRef qComments As Boolean, ByRef iTabRs() As Integer, ByRef iTabRv() As Integer, ByRef RefPres() As Double, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        '' Written to Translate the Depth and associated data into imex format
        '' inputs: iTabRs(),iTabRv() - data tables containing the Eclipse keyword number for the data segments
        ' ''        RefPres() - Array containing the reference pressures for the reg-tables
        ' ''        iPBVDKey_G,iPDVDKey_G - Eclipse keyword numbers for the global/pvt table keywords (PBVD,RSVD And PDVD,RVVD)
        ' ''        iPBVD_AG(),iPDVD_AG() Arrays containing the addresses of the Eclipse starts for the values in the global tables
        ' ''        qPBVD_G,qRSVD_G - Flags indicating whether these tables are present in the Eclipse INPUT file
        ' ''        qE300_G - Flag indicating whether this run is Eclipse E300 or not
        ' ''        QPHASE_AG() - Flags indicating which phases are active in the input run
        ' ''        iEQUILA_AG() - Integers containing the number of the wellblock set in equilibrium
        ' ''        QAPITRACK_G - Flag indicating whether the Eclipse API is present on this computer
        ' ''outputs qOK - flag indicating success of this subroutine
        ' ''         nTrans - Number of keywords processed during this subroutine
        ' ''         nTransKey - Value of the counter of Eclipse input keywords
        '' Lines To search are Delimited by keywords *PBT and *PDEWT in the Imex output file
        Dim eqli As Integer
        Dim iPVT As Integer

        Dim ileft As Integer
        Dim iback As Integer

        Dim qfound As Boolean

        Dim ival1 As Integer
        Dim i As Integer
        Dim iEnd As Integer
        Dim j1 As Integer
        Dim iKey As Integer
        Dim iData As Integer
        Dim nbytes As Integer
        Dim j2 As Integer
        Dim i1 As Integer
        Dim jVars As Integer
        Dim jData As Integer

        Dim qEnd As Boolean
        Dim qDefault As Boolean
        Dim qWild As Boolean
        Dim ierr As Integer

        Dim zval As String
        Dim z As String
        Dim zKey As String

        Dim nTrans1 As Integer

        Dim ndims As Integer
        Dim mdims As Integer

        Dim aInputs() As String
        Dim iTabP(,) As String
        Dim ziData(,) As String
        Dim ziType(,) As String


        qOK = False

        ' Any runtime error jumps to ErrorHandler, which logs the message and exits with qOK still
        ' False; output already written to the Imex buffers before the error stays there.
        On Error GoTo ErrorHandler
        ReDim aInputs(0)
        z = ""
        nTrans1 = 0
        zKey = ""
        ReDim iTabP(0, 0)
        ReDim ziData(0, 0)
        ReDim ziType(0, 0)

        nbytes = UBound(iTabRs) + 1
        ' The loop count is forced to NTEQUL_G whatever size iTabRs has, giving one pass per
        ' equilibration region; with NTEQUL_G = 3 the loop writes *PBT 1, *PBT 2 and *PBT 3.
        If (nbytes <> NTEQUL_G) Then nbytes = NTEQUL_G
        If (qPBVD_G Or qRSVD_G) Then
            For i = 1 To nbytes
                ival1 = i
                If (ival1 > nbytes) Then
                    zKey = "WARNING: Index error in the keyword EQUIL. PBVD or RSVD table maynot be translated correctly."
                    If (Not qSilent_G) Then MsgBox(zKey)
                    Call DataImporterDebug("DEBUG", zKey, qDefault)
                    ival1 = nbytes
                End If
                If (qPBVD_G Or qRSVD_G) Then
                    If (ival1 = 0) Then
                        ival1 = 1 ''do this , whether full table is translated or not skip translation
                    End If
                End If
                jVars = 0
                jData = 0
                If (qPBVD_G) Then
                    ' PBVD takes precedence over RSVD when both flags are set; ival1 is the
                    ' 1-based number of the table within the keyword.
                    Call getEclipseData.getEclipseTable(iPBVDKey_G, ival1, 1, True, iPBVD_AG, zEclipse_AG, jVars, jData, iTabP, iKey, iData, i1, qWild, qDefault)
                ElseIf (qRSVD_G) Then
                    ' RSVD tables come from one of two routines chosen by QAPITRACK_G, and both
                    ' return the table in iTabP.
                    If (QAPITRACK_G) Then
                        Call processEclipseAPIRSVDTable(ival1, iTabP, qDefault)
                    Else
                        Call processEclipseRSVDTable(ival1, iTabP, qDefault)
                    End If
                End If
                If (qPBVD_G Or qRSVD_G) Then
                    ' The second dimension of iTabP is the column count and the first is the row
                    ' count, so a table of 10 rows and 2 columns gives jVars 2 and jData 10. A
                    ' table with no columns gives jVars 0 and is skipped, so no header is written
                    ' for it.
                    jVars = UBound(iTabP, 2) + 1
                    jData = UBound(iTabP, 1) + 1
                    If (jVars > 0) Then
                        ' The header number is the loop index, not the source table number. The
                        ' order is header, then validateTable, then the rows.
                        z = "*PBT " & i.ToString
                        Call TransLateTableName(z, nTrans1, qDefault)
                        Call getEclipseData.validateTable("PBT", iTabP, qDefault)
                        Call TransLateTable(iTabP, jVars, jData, nTrans1, qDefault)
                    End If
                End If
            Next
        Else
            ' Without PBVD or RSVD data, the table is generated from RefPres only when both tests
            ' pass and the run is not E300. The first test needs QPHASE_AG(0), QDIGAS_G or
            ' QGCOND_G set, or QPHASE_AG(1) and QPHASE_AG(2) not both set. The second excludes
            ' QPHASE_AG(0) and QPHASE_AG(1) set with QPHASE_AG(2) clear.
            If (QPHASE_AG(0) Or QDIGAS_G Or QGCOND_G Or Not (QPHASE_AG(1) And QPHASE_AG(2))) Then
                If (Not (QPHASE_AG(0) And QPHASE_AG(1) And Not QPHASE_AG(2))) And Not qE300_G Then
                    Call createPBArray(RefPres, qDefault)
                End If
            End If
        End If

        ' As in the first pass, the count ends up as NTEQUL_G whatever size iTabRv has.
        nbytes = UBound(iTabRv)
        If (nbytes <> NTEQUL_G) Then nbytes = NTEQUL_G
        If (qPDVD_G Or qRVVD_G) Then
            For i = 1 To nbytes
                ' iEQUILA_AG is read zero-based by the loop index, but its value indexes iTabRv
                ' one-based, so each entry must be at least 1. A 0 raises an index error and ends
                ' the sub through the handler with qOK False.
                eqli = iEQUILA_AG(i - 1)
                ival1 = 0
                ' The equilibration region's entry in iTabRv picks the table. An entry of 0 or
                ' less leaves ival1 at 0, which falls back to table 1 below.
                If (iTabRv(eqli - 1) > 0) Then ival1 = iTabRv(eqli - 1)
                If (qPDVD_G Or qRVVD_G) Then
                    If (ival1 = 0) Then
                        ival1 = 1
                    End If
                End If
                jVars = 0
                jData = 0
                If (qPDVD_G) Then
                    ' PDVD takes precedence over RVVD, and RVVD has a single processing route with
                    ' no QAPITRACK_G branch.
                    Call getEclipseData.getEclipseTable(iPDVDKey_G, ival1, 1, True, iPDVD_AG, zEclipse_AG, jVars, jData, iTabP, iKey, iData, i1, qWild, qDefault)
                ElseIf (qRVVD_G) Then
                    Call processEclipseRVVDTable(ival1, iTabP, qDefault)
                End If

                If (qPDVD_G Or qRVVD_G) Then
                    jVars = UBound(iTabP, 2) + 1
                    jData = UBound(iTabP, 1) + 1
                    If (jVars > 0) Then
                        ' Same order as the *PBT pass: header numbered by the loop index, then
                        ' validation, then rows.
                        z = "*PDEWT " & i.ToString
                        Call TransLateTableName(z, nTrans1, qDefault)
                        Call getEclipseData.validateTable("PDEWT", iTabP, qDefault)
                        Call TransLateTable(iTabP, jVars, jData, nTrans1, qDefault)
                    End If
                End If
            Next
        Else
            ' Without PDVD or RVVD data, the dew-point table is generated from RefPres only when
            ' QGCOND_G is set.
            If (QGCOND_G) Then
                Call createPDewArray(RefPres, qDefault)
            End If
        End If
        ' Reached only when both passes finish without a runtime error.
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysDEPTH", qDefault)
        Resume ExitHandler
    End Sub
    ''' <summary>
    ''' Empties the object held in xLGRDef_G and drops the reference. A second call before xLGRDef_G
    ''' is reassigned calls clear on Nothing and raises NullReferenceException, since this sub has
    ''' no error handler.
    ''' </summary>
    Public Sub freeObjRefs()
        xLGRDef_G.clear()
        xLGRDef_G = Nothing
        Return
    End Sub

    Sub eraseArrays()
        ' On Error Resume Next lets every following assignment run even if one of them fails.
        On Error Resume Next


        ' Dropping these arrays releases the Eclipse input lines, keyword tables and every Imex
        ' section buffer with its key list, so any translation routine called afterwards would
        ' find them Nothing.
        zDictionary_AG = Nothing
        zEclipse_AG = Nothing
        zKeyWords_AG = Nothing
        qEclipse_AG = Nothing
        qKeyWords_AG = Nothing
        zImexIO_AG = Nothing
        zImexGrid_AG = Nothing
        zImexModel_AG = Nothing
        zImexRockFluid_AG = Nothing
        zImexInitial_AG = Nothing
        zImexNumerical_AG = Nothing
        zImexRun_AG = Nothing

        zImexIOKeys_AG = Nothing
        zImexGridKeys_AG = Nothing
        zImexModelKeys_AG = Nothing
        zImexRockFLuidKeys_AG = Nothing
        zImexInitialKeys_AG = Nothing
        zImexNumericalKeys_AG = Nothing
        zImexRunKeys_AG = Nothing
    End Sub


    ''' <summary>
    ''' Registers the global grid with setGridDimensions, using NDIVIX_G, NDIVIY_G and NDIVIZ_G as
    ''' block counts and RADIAL when QRDIAL_G is set, CARTESIAN otherwise. zGrid_G stays set to
    ''' GLOBAL for later routines.
    ''' </summary>
    Sub processEclipseKeyDIMENS(ByRef qOK As Boolean)
        Dim i As Integer
        Dim qDefault As Boolean
        Dim ztype As String
        Dim j As Integer



        qOK = False
        On Error GoTo ErrorHandler

        ztype = ""
        zGrid_G = "GLOBAL"
        If (QRDIAL_G) Then
            ztype = "RADIAL"
        Else
            ztype = "CARTESIAN"
        End If
        Call setGridDimensions(zGrid_G, ztype, NDIVIX_G, NDIVIY_G, NDIVIZ_G, qDefault)

        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyDIMENS", qDefault)
        Resume ExitHandler

    End Sub

    ''' <summary>
    ''' Each size token is emitted only when the Eclipse count is positive and exceeds the current
    ''' Imex limit. The limit global is raised first, then "*KEY;value" is written to the I/O
    ''' section. Because the limits only grow, a repeat call with unchanged counts writes nothing.
    ''' </summary>
    Sub TransLateEclipseKeysSizes(ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ''  This subroutine takes numbers from Eclipse keywords and transfers them to Imex tokens
        '' Outputs - qOK - Flag indicating whether translation was successful
        'Imex Keywords *MAX_AQUIFERS, *MAX_PVT_REGIONS, *MAXENTRIES_IN_KR_TABLE, *MAXENTRIES_IN_PVT_TABLE, *NCWMAX
        Dim i As Integer
        Dim i1 As Integer ''First (iTypeImex1) and second (iTypeImex2) token indicators - ensures back compatibility with Imex 2010
        Dim i2 As Integer
        Dim qDefault As Boolean
        Dim iTrans As Integer
        Dim iPos As Integer
        Dim zToken As String
        Dim zAlias As String
        Dim zUnits As String
        Dim zGrid As String
        Dim zDumBase As String
        Dim zDum As String
        Dim zToken1 As String
        Dim zUnits1 As String
        Dim nHas As Integer
        Dim qEnd As Boolean


        Dim nIOKeys As Integer
        Dim mIOKeys As Integer
        '' indexes for *GRID keywords
        Dim nGridKeys As Integer
        Dim mGridKeys As Integer
        ''indexes for *Regions keywords
        Dim nRegionKeys As Integer
        Dim mRegionKeys As Integer
        'indixes for model keywords
        Dim nModelKeys As Integer
        Dim mModelKeys As Integer
        'indexes for Rockfluid Keywords
        Dim nRockFluidKeys As Integer
        Dim mRockFluidKeys As Integer
        'indexes for Intial keywords
        Dim nInitialKeys As Integer
        Dim mInitialKeys As Integer
        'Indexes for Numerical keywords
        Dim nNumericalKeys As Integer
        Dim mNumericalKeys As Integer

        qOK = False
        On Error GoTo ErrorHandler
        zToken = ""
        zAlias = ""
        zUnits = ""
        zToken1 = ""
        zUnits1 = ""
        zDum = ""
        zDumBase = ""

        ''Imex Keywords *MAXENTRIES_IN_KR_TABLE, *MAXENTRIES_IN_PVT_TABLE, *NCWMAX

        If (NANAQU_G > 0) Then
            If (NANAQU_G > MAX_AQUIFERS) Then
                MAX_AQUIFERS = NANAQU_G
                iTrans = 1
                zToken = "*MAX_AQUIFERS;" & MAX_AQUIFERS.ToString
                Call TransLateTokenToImex(0, 0, 0, zAlias, zToken, iTrans, zDum, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, i1, i2, qDefault)
            End If
        End If
        If (NTPVT_G > 0) Then
            ' Example: NTPVT_G = 3 with MAX_PVT_REGIONS = 1 sets MAX_PVT_REGIONS to 3 and emits
            ' "*MAX_PVT_REGIONS;3"; NTPVT_G = 1 emits nothing.
            If (NTPVT_G > MAX_PVT_REGIONS) Then
                MAX_PVT_REGIONS = NTPVT_G
                iTrans = 1
                zToken = "*MAX_PVT_REGIONS;" & MAX_PVT_REGIONS.ToString
                Call TransLateTokenToImex(0, 0, 0, zAlias, zToken, iTrans, zDum, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, i1, i2, qDefault)
            End If
        End If
        If (NSSFUN_G > 0) Then
            If (NSSFUN_G > MAXENTRIES_IN_KR_TABLE) Then
                MAXENTRIES_IN_KR_TABLE = NSSFUN_G
                iTrans = 1
                zToken = "*MAXENTRIES_IN_KR_TABLE;" & MAXENTRIES_IN_KR_TABLE.ToString
                Call TransLateTokenToImex(0, 0, 0, zAlias, zToken, iTrans, zDum, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, i1, i2, qDefault)
            End If
        End If
        If (NPPVT_G > 0) Then
            If (NPPVT_G > MAXENTRIES_IN_PVT_TABLE) Then
                MAXENTRIES_IN_PVT_TABLE = NPPVT_G
                iTrans = 1
                zToken = "*MAXENTRIES_IN_PVT_TABLE;" & MAXENTRIES_IN_PVT_TABLE.ToString
                Call TransLateTokenToImex(0, 0, 0, zAlias, zToken, iTrans, zDum, zImexIOKeys_AG, nImexIOKeys_G, mImexIOKeys_G, zImexIO_AG, nImexIO_G, mImexIO_G, i1, i2, qDefault)
            End If
        End If
        If (NCWMAX_G > 0) Then
        End If
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysSizes", qDefault)
        Resume ExitHandler
    End Sub
    ''' <summary>
    ''' Converts FIPNUM region numbers into Imex sectors, only when there are at least two regions
    ''' (NTFIP_G &gt; 1). Each region that occurs in the grid is named in a *SECTORNAMES list, then
    ''' the region array is written under *ISECTOR, in separate matrix and fracture halves for dual
    ''' porosity.
    ''' </summary>
    Sub TransLateEclipseKeyFIPNUM(ByRef qOK As Boolean)

        Dim qDualPor As Boolean
        Dim qDefault As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nSect As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim ibase As Integer
        Dim kbase As Integer
        Dim iBlock As Integer
        Dim jBlock As Integer
        Dim kBlock As Integer
        Dim j1 As Integer
        Dim j2 As Integer

        Dim qFracture As Boolean
        Dim qFInd As Boolean
        Dim qFInd1 As Boolean
        Dim qFRac As Boolean

        Dim zToken As String
        Dim zToken1 As String
        Dim zUnits As String
        Dim zDum As String
        Dim zDum1 As String
        Dim zSector As String
        Dim zSectNum As String

        Dim iTablen As Integer
        Dim nDivIxIm As Integer
        Dim nDivJyIm As Integer
        Dim nDivKzIm As Integer
        Dim IJKmax As Integer

        Dim Tab3D(,,) As Single
        Dim TabFFrac(,,) As Single
        Dim Work() As Single
        Dim TabF(,,) As Single

        qOK = False

        On Error GoTo ErrorHandler
        zToken = ""
        zDum = ""
        zSector = ""
        zDum1 = ""
        ReDim Tab3D(0, 0, 0)
        ReDim TabF(0, 0, 0)
        ReDim Work(0)
        ReDim TabFFrac(0, 0, 0)
        iTablen = NTFIP_G
        If (iTablen > 1) Then
            nDivIxIm = NDIVIX_G
            nDivJyIm = NDIVIY_G
            nDivKzIm = NDIVIZ_G
            ' IJKmax is the total cell count, the bound used below to decide whether a region
            ' occurs at all.
            IJKmax = nDivIxIm * nDivJyIm * nDivKzIm
            nSect = EclipseDictionaryGlobals.iSections_AG(1, 4)
            Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0, TabF, qDefault)
            Call getKeywordArray("FIPNUM", "GLOBAL", 5, nSect, True, TabF, qFrac, qDefault)
            ' qFrac reports whether FIPNUM data was obtained; when it is False no sector output is
            ' produced but qOK still ends True.
            If (qFrac) Then
                zDum = ""
                jBlock = 0
                qFInd = False
                For j = 1 To iTablen
                    i1 = 0
                    For k = 1 To nDivKzIm
                        For i2 = 1 To nDivJyIm
                            For iBlock = 1 To nDivIxIm
                                ' Counts the cells whose region is not j, so a total below IJKmax
                                ' means region j occurs at least once. Example on a 2x2x1 grid
                                ' holding 1,1,3,3 with NTFIP_G = 3: j = 1 counts 2 and is named, j
                                ' = 2 counts 4 and is skipped, j = 3 counts 2 and is named.
                                If (TabF(iBlock - 1, i2 - 1, k - 1) <> j) Then i1 += 1
                            Next
                        Next
                    Next
                    If (i1 < IJKmax) Then
                        zSector = "SECTOR" & j.ToString

                        ' Only the first named region starts the *SECTORNAMES list, and later names
                        ' are continuation lines. Each line holds the name followed by its number,
                        ' e.g. 'SECTOR2'2.
                        If (Not qFInd) Then
                            zToken = "*SECTORNAMES '" & zSector & "'" & j.ToString
                            qFInd = True
                        Else
                            zToken = "             '" & zSector & "'" & j.ToString
                        End If

                        Call TransLateToken(0, 0, 0, zToken, zDum, jBlock, zDum1, 2, j1, j2, qDefault)
                    End If
                Next
                ''Assign 1 to values of 0 in array TabF
                For k = 1 To nDivKzIm
                    For i2 = 1 To nDivJyIm
                        For iBlock = 1 To nDivIxIm
                            ' Region 0 is merged into region 1 only after the names were chosen. A
                            ' grid holding only 0 and 2 therefore gets no SECTOR1 name, even
                            ' though its *ISECTOR array then contains 1s.
                            If (TabF(iBlock - 1, i2 - 1, k - 1) = 0) Then
                                TabF(iBlock - 1, i2 - 1, k - 1) = 1
                            End If
                        Next
                    Next
                Next
                qDualPor = False  ''Does FIPNUM match PORO Or permX in Dual Porosity
                If (QDPORO_G) Then
                    ' The layer count holds matrix layers followed by fracture layers, split by
                    ' integer division; NDIVIZ_G = 10 gives matrix layers 1-5 and fracture layers
                    ' 6-10.
                    kbase = nDivKzIm \ 2
                    qDualPor = checkIfDualPoroArray(5, "FIPNUM")
                    Call allocate3DSingleArray(nDivIxIm, nDivJyIm, kbase, False, 0.0, TabFFrac, qDefault)
                    Call copy3DArrayBox(TabF, 1, nDivIxIm, 1, nDivJyIm, 1, kbase, 1, 1, 1, TabFFrac, qDefault)
                    ' If checkIfDualPoroArray reports FIPNUM as a dual-porosity array, the matrix
                    ' and fracture halves are written separately. Otherwise only the first half is
                    ' written, under *ISECTOR *ALL.
                    If (qDualPor) Then
                        zToken = "*ISECTOR *MATRIX *ALL"
                    Else
                        zToken = "*ISECTOR  *ALL"
                    End If
                    Call TranslateKwordArray("FIPNUM", "GLOBAL", 5, zToken, 2, TabFFrac, False, False, qDefault, False)

                    If (qDualPor) Then
                        ' The fracture half is copied into the same TabFFrac buffer, replacing the
                        ' matrix values already written.
                        Call copy3DArrayBox(TabF, 1, nDivIxIm, 1, nDivJyIm, kbase + 1, nDivKzIm, 1, 1, 1, TabFFrac, qDefault)
                        zToken = "*ISECTOR  *FRACTURE *ALL"
                        Call TranslateKwordArray("FIPNUM", "GLOBAL", 5, zToken, 2, TabFFrac, False, False, qDefault, False)
                    End If
                Else
                    zToken = "*ISECTOR  *ALL"
                    Call TranslateKwordArray("FIPNUM", "GLOBAL", 5, zToken, 2, TabF, False, False, qDefault, False)
                End If

            End If ''If (qfrac) Then
        End If ''If (iTableN > 1) Then
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyFIPNUM", qDefault)
        Resume ExitHandler
    End Sub
    ''' <summary>
    ''' When qROCK_G is set, the table count comes from the option in ZROPTT_G: PVTNUM, SATNUM or
    ''' ROCKNUM, with any other value counting PVT tables. Otherwise it comes from NTROCC_G. With
    ''' more than one table it reads ROCKNUM, falls back to the array named by ZROPTT_G, and writes
    ''' the result under ROCKNUM.
    ''' </summary>
    Sub TransLateEclipseKeyROCKNUM(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nSect As Integer
        Dim nSect1 As Integer
        Dim iTabR As Integer
        Dim qDefault As Boolean

        Dim qRock As Boolean
        Dim qDual As Boolean

        Dim qAgain As Boolean

        Dim TabF(,,) As Single
        Dim Tab3D(,,) As Single

        qOK = False

        On Error GoTo ErrorHandler
        ReDim Tab3D(0, 0, 0)
        ReDim TabF(0, 0, 0)
        If (qROCK_G) Then
            If (ZROPTT_G = "PVTNUM") Then
                iTabR = NTPVT_G
            ElseIf (ZROPTT_G = "SATNUM") Then
                iTabR = NTSFUN_G
            ElseIf (ZROPTT_G = "ROCKNUM") Then
                iTabR = NTROCC_G
            Else
                iTabR = NTPVT_G
            End If
        Else
            iTabR = NTROCC_G
        End If
        If (iTabR > 1) Then
            nSect = NDIVIZ_G
            If (QDPORO_G) Then nSect = nSect \ 2
            nSect1 = EclipseDictionaryGlobals.iSections_AG(1, 4)
            ' qDual is the status flag handed to every helper and to the logger in this sub; dual
            ' porosity itself is tested through QDPORO_G.
            Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0, Tab3D, qDual)
            Call getKeywordArray("ROCKNUM", "GLOBAL", 5, nSect1, True, Tab3D, qAgain, qDual)
            ' When ROCKNUM is not found, the buffer is allocated again and the array named by
            ' ZROPTT_G, such as PVTNUM, is read into it instead.
            If (Not qAgain) Then
                nSect1 = EclipseDictionaryGlobals.iSections_AG(1, 4)
                Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0, Tab3D, qDual)
                Call getKeywordArray(ZROPTT_G, "GLOBAL", 5, nSect1, True, Tab3D, qAgain, qDual)

            End If
            ' If neither read succeeds nothing is written, and qOK still ends True.
            If (qAgain) Then
                ''translate the array to a long 1D array starting at 1
                Call Map3DSingleArrayToLong(Tab3D, qDual)
                k = 5
                i = 0
                ' The array is written under the name ROCKNUM even when it was read from the
                ' fallback keyword.
                Call TranslateKeywordArray("ROCKNUM", "GLOBAL", k, i, Tab3D, False, False, qDual) ''translate Array
            End If
        End If
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyROCKNUM", qDual)
        Resume ExitHandler
    End Sub
    ''' <summary>
    ''' Reads the MAPAXES lines, keeps the three points in sMAPAXES_AG and sets qMAPAXES_G. It
    ''' writes RESULTS offset, rotation and axis-direction lines into the grid section. The offsets
    ''' are the second point, which MAPAXES defines as the grid origin, and the rotation is written
    ''' as 0.
    ''' </summary>
    Sub TransLateEclipseKeyMAPAXES(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ''Transfer the MAPAXES Keyword from the Eclipse file to the keywords RESULTS XOFFSET and RESULTS YOFFSET in Imex

        Dim i As Integer
        Dim i1 As Integer
        Dim j As Integer
        Dim k As Integer
        Dim i3 As Integer
        Dim i2 As Integer
        Dim j1 As Integer
        Dim j2 As Integer

        Dim qMap As Boolean

        Dim x1 As Double
        Dim x2 As Double
        Dim x3 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim y3 As Double
        Dim Theta As Double
        Dim xOffset As Double
        Dim yOffset As Double

        Dim ztoken As String
        Dim zAlias As String
        Dim zUnits1 As String
        Dim zUnits As String


        Dim zWork() As String

        qOK = False
        On Error GoTo ErrorHandler
        zAlias = ""
        ztoken = ""
        zUnits = ""
        zUnits1 = ""
        ReDim zWork(0)
        ''get the location of the key word start, end and number of items

        Call getEclipseKeywordLimits(iPos, i1, j, i2, k, qMap)
        ''Flag keyword and all lines as translated
        Call FlagKeywordAsTransLated(iPos, i1, nTrans, nTransKey, qMap)
        ' Lines are 1-based, hence the i - 1 index into zEclipse_AG. A zero item count skips the
        ' loop, but the keyword was already flagged as translated above.
        If (k > 0) Then
            For i = j To i2
                ztoken = zEclipse_AG(i - 1)
                If (checkIfCommentLine(ztoken)) Then
                    ' Comment lines inside the keyword are carried into the Imex grid section
                    ' instead of being parsed.
                    Call TransLateCommentsToImex(qComments, i + 1, i, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qMap)
                Else
                    '' translate the keyword MAPAXES into the Imex keywords
                    Call processEclipseArgumentLine(ztoken, zWork, j1, qMap)
                    ' A line with fewer than six values stores and emits nothing but is still
                    ' flagged below. A non-numeric value makes CDbl raise an error, which ends the
                    ' sub with qOK False.
                    If (Not (j1 < 6)) Then
                        x1 = CDbl(zWork(0))
                        y1 = CDbl(zWork(1))
                        x2 = CDbl(zWork(2))
                        y2 = CDbl(zWork(3))
                        x3 = CDbl(zWork(4))
                        y3 = CDbl(zWork(5))
                        ''Write these data to the global array
                        sMAPAXES_AG(0, 0) = x1
                        sMAPAXES_AG(1, 0) = y1
                        sMAPAXES_AG(0, 1) = x2
                        sMAPAXES_AG(1, 1) = y2
                        sMAPAXES_AG(0, 2) = x3
                        sMAPAXES_AG(1, 2) = y3
                        qMAPAXES_G = True
                        ''Translate the X offset
                        xOffset = x2
                        zUnits1 = "RESULTS XOFFSET " & xOffset
                        Call TranslateTokenToImex(0, 0, 0, zUnits1, zUnits, 0, zAlias, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, j2, i3, qMap)
                        ''Translate the Y Offset
                        yOffset = y2
                        zUnits1 = "RESULTS YOFFSET " & yOffset
                        Call TranslateTokenToImex(0, 0, 0, zUnits1, zUnits, 0, zAlias, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, j2, i3, qMap)
                        If (y1 = y2) Then
                            If (x2 > x1) Then
                                Theta = 0.0
                            Else
                                Theta = 180
                            End If
                        Else
                            If (x1 = x2) Then
                                If (y2 > y1) Then
                                    Theta = 90.0
                                Else
                                    Theta = 0.0
                                End If
                            Else
                                Theta = System.Math.Atan((y2 - y1) / (x2 - x1))
                            End If
                        End If
                        'Translate the Rotation
                        'theta stays zero
                        zUnits1 = "RESULTS ROTATION 0"
                        Call TranslateTokenToImex(0, 0, 0, zUnits1, zUnits, 0, zAlias, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, j2, i3, qMap)
                        zUnits1 = "RESULTS AXES-DIRECTIONS 1.0 -1.0 1.0"  ''hard code axes directions to match that of Eclipse
                        Call TranslateTokenToImex(0, 0, 0, zUnits1, zUnits, 0, zAlias, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, j2, i3, qMap)
                    End If
                    ' Each parsed data line is flagged on its own, in addition to the keyword flag
                    ' set before the loop.
                    Call FlagLineAsTransLated(i, nTrans, qMap)
                End If
            Next
        End If
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in TransLateEclipseKeyMAPAXES", qMap)
        Resume ExitHandler
    End Sub
    ''' <summary>
    ''' Keeps the first argument of MAPUNITS, upper-cased, in zMAPUNITS_G and sets qMAPUNITS_G. No
    ''' Imex line is written here; later code reads these globals.
    ''' </summary>
    Sub TransLateEclipseKeyMAPUNITS(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        'Transfer the MAPUNITS Keyword from the Eclipse file to the keyword MAPUNITS in Imex


        Dim i1 As Integer
        Dim j As Integer
        Dim i As Integer
        Dim i2 As Integer
        Dim k As Integer
        Dim nArgs As Integer

        Dim qMap As Boolean



        Dim ztoken As String
        Dim zUnits As String


        Dim zWork() As String

        qOK = False
        On Error GoTo ErrorHandler

        zUnits = ""
        ztoken = ""
        ReDim zWork(0)
        ''get the location of the key word start, end and number of items
        Call getEclipseKeywordLimits(iPos, i1, j, i, i2, qMap)
        ''Flag keyword and all lines as translated
        Call FlagKeywordAsTransLated(iPos, i1, nTrans, nTransKey, qMap)
        If (i2 > 0) Then
            For k = j To i
                zUnits = zEclipse_AG(k - 1)
                If (checkIfCommentLine(zUnits)) Then
                    Call TransLateCommentsToImex(qComments, k + 1, k, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qMap)
                Else
                    '' translate the keyword MAPUNITS into the Imex keyword
                    Call processEclipseArgumentLine(zUnits, zWork, nArgs, qMap)
                    If (Not (nArgs < 1)) Then
                        ztoken = zWork(0)
                        ' Only the first argument is kept and the last data line wins, so metres
                        ' or METRES both store METRES. A line with no arguments stores nothing but
                        ' is still flagged.
                        zMAPUNITS_G = ztoken.ToUpper
                        qMAPUNITS_G = True
                    End If
                    Call FlagLineAsTransLated(k, nTrans, qMap)
                End If
            Next
        End If
        qOK = True
ExitHandler:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in TransLateEclipseKeyMAPUNITS", qMap)
        Resume ExitHandler
    End Sub

End Module
