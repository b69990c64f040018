Partial Module ECLipse2Imex


    Public Sub TransLateEclipseKeysGlobals(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qTrans As Boolean, ByRef qOK As Boolean)
        Dim i As Integer
        Dim m As Integer
        Dim n As Integer
        Dim j As Integer
        Dim nTotalLines As Integer
        Dim k As Integer
        Dim nTotalArgs As Integer
        Dim iProblem As Boolean
        Dim nImexLine As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim iSysAqu_AG(,) As Integer

        qOK = False
        ' Any runtime error from here on, such as CInt given text that is not a number, jumps to
        ' 11111 and leaves the sub with qOK still False. The keyword and its lines are then not
        ' flagged as translated, and any globals already set by earlier arguments keep their new
        ' values.
        On Error GoTo 11111

        Dim zLine As String = ""
        Dim zArgs(0) As String

        ' When nTotalLines is 0, no line is read, but checkEclipseKeyGlobals is still called and
        ' flagging still happens below if qTrans is then True.
        getEclipseKeywordLimits(iPos, m, n, j, nTotalLines, iProblem)
        If nTotalLines > 0 Then
            'Go Thru all lines
            For i = n To j
                ' zEclipse_AG is indexed from 0, while the line numbers n to j from
                ' getEclipseKeywordLimits are used from 1.
                zLine = zEclipse_AG(i - 1)

                'If Translated / is not passed thru
                If zLine <> "/" Then

                    ' Comment lines are handed on unchanged for manual work and are not parsed for
                    ' arguments.
                    If checkIfCommentLine(zLine) Then
                        'This is a comment line, so leave it for manual translation
                        Call TransLateCommentsToImex(qComments, m + 1, m, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, iProblem)
                    Else
                        'Process numeric or Ascii line
                        Call processEclipseArgumentLine(zLine, zArgs, nTotalArgs, iProblem)

                        ' Only the keywords listed below store values. Lines of any other keyword
                        ' are parsed and then dropped.
                        If zKey = "ACTDIMS" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                ' k is the 1-based position of the argument, and zArgs is indexed
                                ' from 0, hence k - 1. Positions beyond those named below are read
                                ' but ignored.
                                Do While k < nTotalArgs
                                    k = k + 1
                                    'If (Some Eclipse Argument) is not translated at all place here
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            'max concurrent lifts which can be operating simultaneously in the reservoir throughout the simulation (MAXACT=10)
                                            MAXACT_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            'glboal number of modeled layers (NMLPAC = 1000)
                                            NMLPAC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            'number of lines in an ACTION (NCPLIN = 6)
                                            NCPLIN_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "AQUDIMS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    'If Some Eclipse Argument is not translated - at all place here
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            '*Maximum number of analytical aquifer entries in a run (10)
                                            MXNAQN_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            '*Maximum number of analytical connections in a run (20)
                                            MXNAQC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            '*Number of analytical aquifer influence functions (36)
                                            NIFTBL_G = CInt(zArgs(k - 1))
                                        ElseIf k = 4 Then
                                            '*Number of data entries for each influence function table (36)
                                            NRIFTB_G = CInt(zArgs(k - 1))
                                        ElseIf k = 5 Then
                                            '*Maximum number of numerical inflence table aquifers allowed in a run
                                            NANAQU_G = CInt(zArgs(k - 1))
                                        ElseIf k = 6 Then
                                            '*Number of connections to grid blocks from each numerical aquifer block
                                            NCAMAX_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop

                                ' The table array is sized only when more than one influence
                                ' function is declared.
                                If NIFTBL_G > 1 Then
                                    ReDim iSysAqu_AG(1, NIFTBL_G - 1)
                                End If
                            End If

                        ElseIf zKey = "COMPS" Then
                            '*Turn On compositional flag for eclipse simulator
                            QE300_G = True

                            ' *Component Option, n=NO thermal, T=thermal
                            nImexLine = 1
                            ' This always writes into the first element of zImexIO_AG, replacing
                            ' whatever was there.
                            zImexIO_AG(nImexLine - 1) = "RESULTS SIMULATOR GEM"

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    'If Some Eclipse Argument is not translated - at all place here
                                    If zArgs(k - 1) <> "*" Then
                                        'Save number of components
                                        NCOMPONENT_G = CInt(zArgs(k - 1))

                                    End If
                                Loop
                            End If

                        ElseIf zKey = "DIMENS" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    '* ACTIVATE NUMBER OF CELLS IN X DIRECTION
                                    If k = 1 Then
                                        NDIVIX_G = CInt(zArgs(k - 1))
                                    ElseIf k = 2 Then
                                        '* ACTIVATE NUMBER OF CELLS IN Y DIRECTION
                                        NDIVIY_G = CInt(zArgs(k - 1))
                                    ElseIf k = 3 Then
                                        '* ACTIVATE NUMBER OF CELLS IN Z DIRECTION
                                        NDIVIZ_G = CInt(zArgs(k - 1))
                                        ' This adjustment applies only when NMATRIX_G is above 1.
                                        ' With a single matrix, the Z count is taken as given.
                                        If NMATRIX_G > 1 Then
                                            'need to double block K total if any DUAL PERM exist in the model
                                            NDIVIZ_G = CInt(2 * NDIVIZ_G / (NMATRIX_G + 1))
                                        End If
                                    Else
                                        'end loop as we already have what we need
                                        k = nTotalArgs
                                    End If
                                Loop

                                '* construct additional Model Information for Model File
                                nModelInfo_G = nModelInfo_G + 1
                                ' The array grows by one element per line, and Preserve keeps the
                                ' lines added before. Each DIMENS line processed appends another
                                ' header and total pair.
                                ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                zModelInfo(nModelInfo_G - 1) = "--------------MODEL INFORMATION----------------"
                                nModelInfo_G = nModelInfo_G + 1
                                ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                ' This uses the Z count after the NMATRIX adjustment, so a 10 x 20
                                ' x 5 grid reports 1000. A product beyond the Integer range raises
                                ' an overflow, and the error handler then ends the sub.
                                zModelInfo(nModelInfo_G - 1) = "TOTAL NUMBER OF BLOCKS: " & (NDIVIX_G * NDIVIY_G * NDIVIZ_G).ToString()

                                '* REALLY SHOULD BE 3 DIMENSIONS ONLY WHEN ALL 3 DIMENSIONS ARE GREATER THAN 1!
                                '* SOME CONFUSION ... ?
                                NIDIMS_G = 0
                                ' Only axes with more than one cell count as a dimension. For
                                ' example, 100 x 1 x 20 gives 2, and 1 x 1 x 1 gives 0 before the
                                ' minimum below raises it to 1.
                                If NDIVIX_G > 1 Then
                                    NIDIMS_G = NIDIMS_G + 1
                                End If
                                If NDIVIY_G > 1 Then
                                    NIDIMS_G = NIDIMS_G + 1
                                End If
                                If NDIVIZ_G > 1 Then
                                    NIDIMS_G = NIDIMS_G + 1
                                End If
                                '*insure simulation has at least 1 dimension
                                If NIDIMS_G < 1 Then
                                    NIDIMS_G = 1
                                End If


                                '* SAVE LAYER SIZE TO AID LATER IN LAYER ROUTING FROM GEM TO ECLIPSE
                                NDXNDY_G = NDIVIX_G * NDIVIY_G
                                ' This equals the block total written to the model information
                                ' above. NDXNDY_G holds one layer, for example 10 x 20 = 200
                                ' cells.
                                NDIXYZ_G = NDXNDY_G * NDIVIZ_G

                                '*Set up defaults
                                'SET UP DEFAULT BOX SIZE
                                '*x-direction start at 1
                                iboxXL_G = 1
                                '*y-direction start at 1
                                iboxYL_G = 1
                                '*z-direction start at 1
                                iboxZL_G = 1
                                '*x-direction end at NDIVIX
                                iboxXU_G = NDIVIX_G
                                '*y-direction end at NDIVIY
                                iboxYU_G = NDIVIY_G
                                '*z-direction end at NDIVIZ
                                iboxZU_G = NDIVIZ_G

                                Call setCurrentBoxSize(i, iProblem)


                            End If


                        ElseIf zKey = "ENDSCALE" Then
                            ' Scaling is switched on as soon as the keyword is seen, even when it
                            ' has no arguments.
                            QSCALE_G = True
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    'If Some Eclipse Argument is not translated - at all place here
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            ' The match is exact and case-sensitive under the
                                            ' default binary comparison, so any other spelling
                                            ' leaves the flag unchanged.
                                            If zArgs(k - 1) = "DIRECT" Then
                                                QSCDIR_G = True
                                            End If
                                        ElseIf k = 2 Then
                                            If zArgs(k - 1) = "IRREVERS" Then
                                                'implies that endpoints can not change during the run
                                                QSCREV_G = False
                                                ' IRREVERS also turns on directional scaling, even
                                                ' when the first argument was not DIRECT.
                                                QSCDIR_G = True
                                            End If
                                        ElseIf k = 3 Then
                                            'Save 'ENTRY-POINT DATA used for numver of 2 phase relative permeability tables (SGFN)
                                            If NTENDP_G = 1 Then
                                                NTENDP_G = CInt(zArgs(k - 1))
                                            Else
                                                i3 = CInt(zArgs(k - 1))
                                                If i3 > NTENDP_G Then
                                                    NTENDP_G = i3
                                                End If
                                            End If
                                        ElseIf k = 4 Then
                                            'Save 'index to the number of saturation endpoints in each saturation table
                                            NSENDP_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "EQLDIMS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            'number of equilibration regions in the problem
                                            NTEQUL_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            'number of values on each PRESSURE table
                                            NDPRVD_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            'number of depth nodes in each vapor and liquid table 
                                            NDRXVD_G = CInt(zArgs(k - 1))
                                        ElseIf k = 4 Then
                                            'number of temperature tables to entered for thermal 
                                            NTTRVD_G = CInt(zArgs(k - 1))
                                        ElseIf k = 5 Then
                                            'index to the number of concentration nodes in each table
                                            NSTRVD_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "EQLOPTS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        ' These options are recognised by value, not by position,
                                        ' so they may appear in any order. Unrecognised words are
                                        ' ignored.
                                        Select Case zArgs(k - 1)
                                            Case "QUIESC"
                                                QUIESC_G = True
                                            Case "THPRES"
                                                QTHPRS_G = True
                                            Case "IRREVERS"
                                                QREVTH_G = True
                                            Case "MOBILE"
                                                ' Specifies that method of setting block saturations
                                                'the MOBILE option results in the initial composition being set according to
                                                'equilibration within areas with distinct fluids, with a fully mobilized column
                                                QMOBIL_G = True
                                        End Select
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "FAULTDIM" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            MFSEGS_G = CInt(zArgs(k - 1))
                                            'dimension fault array if any faults exist
                                            If MFSEGS_G > 0 Then
                                                ' ReDim without Preserve clears any fault data
                                                ' already stored. A value of 0 or less leaves
                                                ' zFault_AG as it was.
                                                ReDim zFault_AG(7, MFSEGS_G - 1)
                                            End If
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "GRIDOPTS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            ' Only the exact value YES sets the option. NO or any
                                            ' other word leaves the flag as it was.
                                            If zArgs(k - 1) = "YES" Then
                                                QGDOPT_G = True
                                            End If
                                        ElseIf k = 2 Then
                                            'multiple refine cells in a block in the x,y,z direction
                                            NRMULT_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If


                        ElseIf zKey = "GRAVDR" Then

                            qGRAVDR = True


                        ElseIf zKey = "MEMORY" Then

                            If nTotalArgs > 0 Then
                                'Number of 100 MB blocks
                                QMEMRY_G = True
                                k = 1
                                ' Only the first argument is read, and any further arguments are
                                ' ignored.
                                MEMORY_G = CInt(zArgs(k - 1))
                            End If


                        ElseIf zKey = "MISCIBLE" Then
                            ' Miscibility is switched on even when the keyword carries no
                            ' arguments.
                            QMISCL_G = True
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            NTMISC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            NSMISC_G = CInt(zArgs(k - 1))

                                        ElseIf k = 3 Then
                                            If zArgs(k - 1) = "TWOPOINT" Then
                                                QTWOPT_G = True
                                            End If
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "NUMRES" Then

                            If nTotalArgs > 0 Then
                                k = 1
                                If zArgs(k - 1) <> "*" Then
                                    NUMRES_G = CInt(zArgs(k - 1))
                                    ' The minimum of 1 keeps the upper bound NUMRES_G - 1 at 0 or
                                    ' more, so the ReDim below always has at least one column.
                                    If NUMRES_G < 1 Then
                                        NUMRES_G = 1
                                    End If
                                    ' ReDim without Preserve discards anything already held in
                                    ' iSYS_AG.
                                    ReDim iSYS_AG(2, NUMRES_G - 1)
                                End If
                            End If

                        ElseIf zKey = "PIMTDIMS" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            ' maximum number of intersecting fracture types which may be specified rock properties
                                            NTPIMT_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            'number of pressures to be entered
                                            NPPIMT_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If


                        ElseIf zKey = "REGDIMS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            'maximum number of equilibration regions in the problem
                                            If NTFIP_G = 1 Then
                                                NTFIP_G = CInt(zArgs(k - 1))
                                            Else
                                                i4 = CInt(zArgs(k - 1))
                                                If i4 > NTFIP_G Then
                                                    NTFIP_G = i4
                                                End If
                                            End If

                                        ElseIf k = 2 Then
                                            'maximum number of regions for  MULTIPLY  
                                            NMFIPR_G = CInt(zArgs(k - 1))

                                        ElseIf k = 3 Then
                                            'maximum number of regions in the fluid-in-place output vector
                                            NRFREG_G = CInt(zArgs(k - 1))

                                        ElseIf k = 4 Then
                                            'maximum number of regions for BOX operations
                                            NTFREG_G = CInt(zArgs(k - 1))

                                        ElseIf k = 7 Then
                                            NOPEREG_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "ROCKCOMP" Then
                            'ROCK compaction model
                            QROCKC_G = True
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            If zArgs(k - 1) = "IRREVERS" Then
                                                'reversible or irreversible compaction
                                                QRCREV_G = False
                                            ElseIf zArgs(k - 1) = "HYSTER" Then
                                                'Translate to Revesible/Irreversible Porosity multiplier 
                                                QROCKH_G = True
                                                ' HYSTER sets both the hysteresis flag and
                                                ' irreversible compaction. IRREVERS sets only the
                                                ' latter.
                                                QRCREV_G = False
                                            End If

                                        ElseIf k = 2 Then
                                            'reference pressures for reversible rock compaction correlations
                                            NTROCC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then 'pore volume multiplier based on water saturation
                                            ' Only YES sets the water-saturation multiplier flag,
                                            ' and any other value leaves it unchanged.
                                            If zArgs(k - 1) = "YES" Then
                                                QROCKW_G = True
                                            End If
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "SATOPTS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        ' As with EQLOPTS, these words are matched by value in any
                                        ' position. IRREVERS implies DIRECT.
                                        If zArgs(k - 1) = "DIRECT" Then

                                            '*turn on Directional saturation relative permeabilty tables
                                            QDIRKR_G = True
                                        ElseIf zArgs(k - 1) = "IRREVERS" Then

                                            '*turn on Directional saturation relative permeabilty tables
                                            QDIRKR_G = True
                                            '*set end points will not vary with time (irreversible)
                                            QREVKR_G = False
                                        ElseIf zArgs(k - 1) = "HYSTER" Then
                                            QHYSTR_G = True
                                        ElseIf zArgs(k - 1) = "SURFTENS" Then
                                            QSURFT_G = True

                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "TABDIMS" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            'actual number of saturation (or cappilary pressure)  tables
                                            NTSFUN_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            'maximum number of pvt tables (including miscibility tables)
                                            NTPVT_G = CInt(zArgs(k - 1))

                                        ElseIf k = 3 Then
                                            ' max no of data entries in eacsh saturation/miscibility saturation function table
                                            NSSFUN_G = CInt(zArgs(k - 1))
                                        ElseIf k = 4 Then
                                            ' max no of data entries in EACH  pvt table
                                            NPPVT_G = CInt(zArgs(k - 1))
                                        ElseIf k = 5 Then
                                            ' This is the same shared maximum as REGDIMS item 1,
                                            ' so the order of the two keywords in the deck does
                                            ' not change the result unless one of them supplies a
                                            ' value below the other while NTFIP_G is still 1.
                                            If NTFIP_G = 1 Then
                                                NTFIP_G = CInt(zArgs(k - 1))
                                            Else
                                                i4 = CInt(zArgs(k - 1))
                                                If i4 > NTFIP_G Then
                                                    NTFIP_G = i4
                                                End If
                                            End If

                                        ElseIf k = 6 Then
                                            NRPVT_G = CInt(zArgs(k - 1))

                                        ElseIf k = 8 Then
                                            'the maximum  number of 2 phase relperm entry point data tables 
                                            If NTENDP_G = 1 Then
                                                NTENDP_G = CInt(zArgs(k - 1))
                                            Else
                                                i3 = CInt(zArgs(k - 1))
                                                If i3 > NTENDP_G Then
                                                    'want maximum up to the various tables
                                                    NTENDP_G = i3
                                                End If
                                            End If
                                        ElseIf k = 9 Then
                                            ' Items 7 and 10 to 12 are skipped. Only 9 and 13 are
                                            ' stored after 8.
                                            NTEOS_G = CInt(zArgs(k - 1))
                                        ElseIf k = 13 Then
                                            ' This overwrites any reference pressure count already
                                            ' set by ROCKCOMP item 2, and the reverse is also
                                            ' true, so whichever keyword comes later wins.
                                            NTROCC_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "TRACERS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            'no of oil tracers
                                            NOTRAC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            'no of water tracers
                                            NWTRAC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            'no of gas tracers
                                            NGTRAC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 4 Then
                                            'no of environmental tracers
                                            NETRAC_G = CInt(zArgs(k - 1))
                                        ElseIf k = 5 Then
                                            'value is 'DIFF' if diffusing tracers
                                            If zArgs(k - 1) = "DIFF" Then
                                                QTDISP_G = True
                                            End If
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "VFPIDIMS" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then

                                        If k = 1 Then
                                            'maximum number of flow rates in the VFP tables  
                                            MXSFLO_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            '*maximum tubing head pressures in the VFP table
                                            MXSTHP_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            NMSVFT_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "VFPPDIMS" Then
                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then

                                        If k = 1 Then
                                            MXMFLO_G = CInt(zArgs(k - 1))
                                        ElseIf k = 2 Then
                                            MXMTHP_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            MXMWFR_G = CInt(zArgs(k - 1))
                                        ElseIf k = 4 Then
                                            MXMGFR_G = CInt(zArgs(k - 1))
                                        ElseIf k = 5 Then
                                            MXMALQ_G = CInt(zArgs(k - 1))
                                        ElseIf k = 6 Then
                                            NMMVFT_G = CInt(zArgs(k - 1))
                                        End If
                                    End If
                                Loop
                            End If

                        ElseIf zKey = "WELLDIMS" Then

                            If nTotalArgs > 0 Then
                                '*Look for pi descriptors Here
                                k = 0
                                Do While k < nTotalArgs
                                    k = k + 1
                                    If zArgs(k - 1) <> "*" Then
                                        If k = 1 Then
                                            'maximum no of wells in the problem
                                            If CInt(zArgs(k - 1)) > NWMAXZ_G Then
                                                NWMAXZ_G = CInt(zArgs(k - 1))
                                            End If

                                        ElseIf k = 2 Then
                                            'max no of connections for each well
                                            NCWMAX_G = CInt(zArgs(k - 1))
                                        ElseIf k = 3 Then
                                            'maximum no of groups in the problem
                                            If CInt(zArgs(k - 1)) > NGMAXZ_G Then
                                                NGMAXZ_G = CInt(zArgs(k - 1))
                                            End If

                                        ElseIf k = 4 Then
                                            'maximum no of wells in any group
                                            If CInt(zArgs(k - 1)) > NWGMAX_G Then
                                                NWGMAX_G = CInt(zArgs(k - 1))
                                            End If
                                        End If

                                    End If

                                Loop
                            End If

                        End If
                    End If
                End If
            Next i

        End If

        '* ADDITIONAL CHECK BY KEYWORDS NOT DEPENDANT ON LINES
        Call checkEclipseKeyGlobals(zKey, qTrans, iProblem)

        ' The keyword and its line range n to j are marked translated only when qTrans is True,
        ' whether that came from the caller or from checkEclipseKeyGlobals.
        If qTrans Then
            Call FlagKeywordAsTransLated(iPos, m, nTrans, nTransKey, iProblem)
            Call FlagLinesAsTransLated(n, j, nTrans, iProblem)

        End If

        ' This is reached only when every line was processed without a runtime error, including
        ' the ones with nothing to translate.
        qOK = True
11110:
        Exit Sub

11111:
        ' Resume clears the pending error and leaves through 11110. This skips both the
        ' translation flagging and the qOK = True assignment, so callers must test qOK to tell a
        ' partial read from a full one.
        Resume 11110
    End Sub
End Module
