' Prepares the ECLIPSE-to-IMEX translator's shared module state before any deck is read.
' InitialiseEcl2Imex runs the global set-up and then InitialiseLoadEclipse, which empties the
' line, keyword and section buffers and gives them fixed starting capacities.
' InitialiseEclipseGlobals resets the keyword flags, counters, extents and per-keyword table
' descriptors, then calls the per-section keyword initialisers and resetGridList. InitIMEXDIMVARS
' fixes the IMEX size limits, and ResetArrayOperations re-runs the keyword-array initialisers on
' their own. Each routine sets qOK to False on entry and to True only as its last step, so an
' error caught by errLabel leaves it False.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.DateTime
Imports FileFolderLibraries
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports FileReading
Imports System.Environment
Imports System   'For TYPES FUNCTION
Imports DateManipulations
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Win32
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Net.Mail
Imports ECLIPSE_to_IMEX.ECLIPSE_to_IMEX_Convertor     'ECLipse2Imex.ECLIpse2Imex
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Permissions
Imports System.Diagnostics
Imports System.DirectoryServices
Imports System.Security.Principal
Imports DataImporter.SYVOLIACommonTranslator

Partial Module Ecl2ImexGlobals


    ''' <summary>
    ''' Set only at declaration, not by any reset routine below, so it keeps whatever value it was
    ''' given across repeated initialisation.
    ''' </summary>
    Public qACTIONX_G As Boolean = False
    ''' <summary>
    ''' The result of InitGlobals is overwritten by the following call, so qOK on return reflects
    ''' InitialiseLoadEclipse. Any run-time error jumps to errLabel, which logs the error and leaves
    ''' through EndLabel.
    ''' </summary>
    Public Sub InitialiseEcl2Imex(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errLabel
        Call InitGlobals(qOK)
        Call InitialiseLoadEclipse(qOK)


        ' The explicit exit keeps the final qOK = True from hiding a failure reported by
        ' InitialiseLoadEclipse.
        If Not qOK Then
            Exit Sub
        End If

        qOK = True

EndLabel:
        Exit Sub
' On a trapped error, Err.Description and the routine name go to DataImporterDebug, and Resume
' EndLabel clears the error state before the Sub exits.
errLabel:
        Call DataImporterDebug("DEBUG", Err.Description & " in EclipseDictionary - InitialiseEcl2Imex", qOK)
        Resume EndLabel


    End Sub

    ''' <summary>
    ''' Clears and re-allocates the raw ECLIPSE line buffer, the keyword list, the per-keyword index
    ''' table and the section tables. It resets their fill counters to zero and sets the capacities
    ''' the readers grow from. Errors are logged with a local flag, so qOK stays False when an error
    ''' is trapped.
    ''' </summary>
    Public Sub InitialiseLoadEclipse(ByRef qOK As Boolean)
        Dim qXAD As Boolean

        qOK = False
        On Error GoTo errLabel

        ' Bounds of -1 give empty arrays, discarding any contents left from a previous deck before
        ' the new sizes are allocated.
        ReDim zEclipse_AG(-1)
        ReDim zKeyWords_AG(-1)
        ReDim iKeyWords_AG(-1, -1)

        ReDim zECLSections_AG(-1)
        ReDim iSections_AG(-1, -1)

        ' The Number_* variables count used entries, while nKeyWords_G and nEclipse_G hold the
        ' allocated sizes. For example, 1000 keyword slots give indices 0 to 999 with none used
        ' yet.
        Number_KeyWords_G = 0
        nKeyWords_G = 1000

        Number_Lines_G = 0
        nEclipse_G = 10000

        nEGRIDChar = 0

        ' Zero-based buffers sized from the capacities: 10000 line slots (0 to 9999), 1000 keyword
        ' names, and five integer rows per keyword in iKeyWords_AG.
        ReDim zEclipse_AG(0 To nEclipse_G - 1)
        ReDim zKeyWords_AG(0 To nKeyWords_G - 1)
        ReDim iKeyWords_AG(0 To 4, 0 To nKeyWords_G - 1)

        ' Two rows per keyword slot, with the same width as the keyword list, so that both can be
        ' indexed by the same keyword position.
        ReDim tEGRIDChar(0 To 1, 0 To nKeyWords_G - 1)

        '///---- Impprt Tags
        ReDim zECLSections_AG(0 To 8)
        ' Four integer rows for each of nine section slots. Names are filled in below for slots 0
        ' to 7 only.
        ReDim iSections_AG(0 To 3, 0 To 8)

        zECLSections_AG(0) = "RUNSPEC"
        zECLSections_AG(1) = "GRID"
        zECLSections_AG(2) = "EDIT"
        zECLSections_AG(3) = "PROPS"
        zECLSections_AG(4) = "REGIONS"
        zECLSections_AG(5) = "SOLUTION"
        zECLSections_AG(6) = "SUMMARY"
        zECLSections_AG(7) = "SCHEDULE"

        ' Section tracking starts at slot 0, with no keyword arguments pending.
        iSection_G = 0
        nKeyArgs_G = 0


        qOK = True
EndLabel:
        Exit Sub
errLabel:
        Call DataImporterDebug("DEBUG", Err.Description & " in EclipseDictionary - InitialiseLoadEclipse", qXAD)
        Resume EndLabel

    End Sub
    ''' <summary>
    ''' Resets every recording flag, counter, reference value and table descriptor to its pre-read
    ''' default, then re-initialises each section's keyword arrays and the grid list. Failures
    ''' inside the called initialisers land in qXAD and are not checked, so they do not change qOK.
    ''' Only a trapped error here leaves qOK False.
    ''' </summary>
    Public Sub InitialiseEclipseGlobals(ByRef qOK As Boolean)
        Dim qXAD As Boolean
        qOK = False
        On Error GoTo errLabel
        '/---Description: Initialise global variables for data recording in forTeCommonGlobals.bas
        '//Eclipse Inits
        'Initialise RUNSPEC section variables
        zUnits_G = "METRIC"

        nComps_G = 0
        ReDim zCNAMES_AG(0)
        zCNAMES_AG(0) = zNullString_CG
        dSTDTMP_G = Nothing
        dSTDPRS_G = Nothing
        dMSTREF_G = Nothing
        dMSTPRS_G = Nothing
        ' Inverted extents: each low bound starts at 1e20 and each high bound at -1e20. The first
        ' real coordinate folded in with a min or max comparison therefore replaces both ends.
        dRESXLO_G = 1.0E+20
        dRESXHI_G = -1.0E+20
        dRESYLO_G = 1.0E+20
        dRESYHI_G = -1.0E+20
        dRESTOP_G = 1.0E+20
        dRESBOT_G = -1.0E+20

        '//Initialise grid section variables
        QE300_G = False
        QEOS_G = False
        QPRCORR_G = False
        QCNAMES_G = False
        QCOMPS_G = False
        qACF_G = False
        qMW_G = False
        QRKPVT_G = True
        'Added to fix Bug report # 370  
        ReDim zEOS_AG(0)
        ReDim zEOSS_AG(0)

        '//# USTHack
        QPRCOR_G = False
        '//Initialise grid section variables
        '//General
        MAXACT_G = 2
        NMLPAC_G = 10
        NCPLIN_G = 80

        '//Dimension Keywords
        MXNAQN_G = 0
        MXNAQC_G = 0
        NIFTBL_G = 0
        NRIFTB_G = 0
        NANAQU_G = 0
        NCAMAX_G = 0
        qDIMENS_G = False
        qNMATRIX = False
        NDIVIX_G = 1
        NDIVIY_G = 1
        NDIVIZ_G = 1
        NDIVZ2_G = 1
        NDXNDY_G = 1
        NDIXYZ_G = 1
        NIDIMS_G = 1
        NMATRIX_G = 1

        '//Scale Keyword
        QSCALE_G = False
        QSCDIR_G = False
        QSCREV_G = True

        '//Equilibration Keywords
        NTENDP_G = 1
        NSENDP_G = 20
        NTEQUL_G = 1
        NDPRVD_G = 100
        NDRXVD_G = 20
        NTTRVD_G = 1
        NSTRVD_G = 20

        QUIESC_G = False
        QTHPRS_G = False
        QREVTH_G = False
        QMOBIL_G = False

        '//Sector keyword
        NUMRES_G = 1
        ' With NUMRES_G = 1 this gives three rows by one column (0 to 2, 0 to 0), so the array
        ' always exists even before any sector data is read.
        ReDim iSYS_AG(0 To 2, 0 To NUMRES_G - 1)

        NFSEGS_G = 0
        MFSEGS_G = 0
        NFAULTS_G = 0
        ' Fault storage shrinks to a single cell and a single name, matching the zero fault counts
        ' set just above.
        ReDim zFault_AG(0 To 0, 0 To 0)
        ReDim zFaultName_AG(0)
        QGDOPT_G = False
        NRMULT_G = 0

        'MEMORY
        QMEMRY_G = False
        MEMORY_G = 0

        QMISCL_G = False
        NTMISC_G = 1
        NSMISC_G = 20
        QTWOPT_G = False
        iMISCL_G = 0

        'TABLES
        NTPIMT_G = 0
        NPPIMT_G = 0

        '//FIP keyword
        NTFIP_G = 1
        NMFIPR_G = 1

        'OPERATN
        'Eclipse specific grid variables
        NRFREG_G = 0
        NTFREG_G = 0
        NOPEREG_G = 0

        QROCKC_G = False
        QRCREV_G = True
        QROCKH_G = False
        NTROCC_G = 1
        QROCKW_G = False

        QDIRKR_G = False
        QREVKR_G = True
        QHYSTR_G = False
        QSURFT_G = False

        NTSFUN_G = 1
        NTPVT_G = 1
        NSSFUN_G = 20
        NPPVT_G = 20
        NRPVT_G = 20
        NTEOS_G = 1

        NOTRAC_G = 0
        NWTRAC_G = 0
        NGTRAC_G = 0
        NETRAC_G = 0

        QTDISP_G = False

        MXSFLO_G = 0
        MXSTHP_G = 0
        NMSVFT_G = 0

        MXMFLO_G = 0
        MXMTHP_G = 0
        MXMWFR_G = 0
        MXMGFR_G = 0
        MXMALQ_G = 0
        NMMVFT_G = 0

        NWMAXZ_G = 0
        NCWMAX_G = 0
        NGMAXZ_G = 0
        NWGMAX_G = 0

        ' Two rows by one column, so the group-name array exists before any group is recorded.
        ReDim vGroupName_G(1, 0)             '// ,0 to nGroupName_CG-1)

        QRDIAL_G = False
        QNNCON_G = True
        QDPORO_G = False
        QDPERM_G = False
        QCORNR_G = False

        QDPGRD_G = False
        QNODPPM_G = False
        DINRAD_G = 0.001
        QPINCH_G = False

        'Arrays for Refine and Coarsen
        qRefineList = False
        nRefineList = 0
        ReDim zRefineList(0)
        QSUDAT_G = False
        QMDIFF_G = False
        QPOLYM_G = False
        QBRINE_G = False
        QSOLVT_G = False
        QSFACT_G = False
        QGGICO_G = False
        QAPITR_G = False
        QVEO2D_G = False
        QVEOPT_G = False

        QQCOAL_G = False
        QQFOAM_G = False
        QQHEAT_G = False

        QPHASE_AG(0) = False
        QPHASE_AG(1) = False
        QPHASE_AG(2) = False
        QDIGAS_G = False
        QGCOND_G = False

        iPOLYM_G = 0
        iSOLVT_G = 0
        iPHASE_AG(0) = 0
        iPHASE_AG(1) = 0
        iPHASE_AG(2) = 0
        iDIGAS_G = 0
        iGCOND_G = 0

        nFluid_G = 0
        nPhase_G = 0

        ' The default start date is stored as three strings: day, month abbreviation, year.
        ' qSTART_G and qDATE_G are cleared alongside it.
        zDate_AG(0) = "1"
        zDate_AG(1) = "JAN"
        zDate_AG(2) = "1983"
        qSTART_G = False
        iSTART_G = 0
        qDATE_G = False

        'TRANSLATORS uSED
        qAQUTAB_G = False
        qAQUCT_G = False
        qAQUFET_G = False
        qAQUFETP_G = False
        qAQUANCON_G = False
        nAQUCT_G = 0
        nAQUFET_G = 0
        nAQUFETP_G = 0
        iAQUTABKey_G = 0
        ' Each aquifer descriptor is reset to one column. AQUTAB keeps seven rows, while AQUCT,
        ' AQUFET, AQUFETP and AQUANCON keep two rows each.
        ReDim iAQUTAB_AG(0 To 6, 0 To 0)
        ReDim iAQUCT_AG(0 To 1, 0 To 0)
        ReDim iAQUFET_AG(0 To 1, 0 To 0)
        ReDim iAQUFETP_AG(0 To 1, 0 To 0)
        ReDim iAQUANCON_AG(0 To 1, 0 To 0)


        '//Tables
        qPVCO_G = False
        iPVCOKey_G = 0
        ' Every PROPS table descriptor below is reset the same way: its flag is cleared, its key
        ' position is zeroed, and the descriptor gets seven rows (the nTables_CG table fields) and
        ' a single column.
        ReDim iPVCO_AG(0 To 6, 0 To 0)

        qPVCDO_G = False
        iPVCDOKey_G = 0
        ReDim iPVCDO_AG(0 To 6, 0 To 0)

        qPVDG_G = False
        iPVDGKey_G = 0
        ReDim iPVDG_AG(0 To 6, 0 To 0)

        qPVDO_G = False
        iPVDOKey_G = 0
        ReDim iPVDO_AG(0 To 6, 0 To 0)

        qPVTG_G = False
        iPVTGKey_G = 0
        ReDim iPVTG_AG(0 To 6, 0 To 0)

        qPVTO_G = False
        iPVTOKey_G = 0
        ReDim iPVTO_AG(0 To 6, 0 To 0)

        qPVTW_G = False
        iPVTWKey_G = 0
        ReDim iPVTW_AG(0 To 6, 0 To 0)

        qPVTWSALT_G = False
        iPVTWSALTKey_G = 0
        ReDim iPVTWSALT_AG(0 To 6, 0 To 0)

        qPVZG_G = False
        iPVZGKey_G = 0
        ReDim iPVZG_AG(0 To 6, 0 To 0)

        nCOT_G = 0
        nBOT_G = 0
        nVOT_G = 0
        nBGUST_G = 0
        nVGUST_G = 0

        qPLYVISC_G = False
        ReDim iPLYVISC_AG(0 To 6, 0 To 0)

        qPLYSHEAR_G = False
        ReDim iPLYSHEAR_AG(0 To 6, 0 To 0)

        qPLYROCK_G = False
        ReDim iPLYROCK_AG(0 To 6, 0 To 0)

        qPLYADS_G = False
        ReDim iPLYADS_AG(0 To 6, 0 To 0)

        qPLYMAX_G = False
        ReDim iPLYMAX_AG(0 To 6, 0 To 0)

        qSGFN_G = False
        ReDim iSGFN_AG(0 To 6, 0 To 0)

        qSGOF_G = False
        ReDim iSGOF_AG(0 To 6, 0 To 0)

        qSLGOF_G = False
        ReDim iSLGOF_AG(0 To 6, 0 To 0)
        qSOF2_G = False
        ReDim iSOF2_AG(0 To 6, 0 To 0)

        qSOF3_G = False
        ReDim iSOF3_AG(0 To 6, 0 To 0)

        qSOF32D_G = False
        ReDim iSOF32D_AG(0 To 6, 0 To 0)

        qSWFN_G = False
        ReDim iSWFN_AG(0 To 6, 0 To 0)

        qSWOF_G = False
        ReDim iSWOF_AG(0 To 6, 0 To 0)

        'Min and Max global pressures 
        PresMin_G = 1.0E+20
        ' Same inverted-sentinel start as the reservoir extents, here for the global pressure
        ' minimum and maximum.
        PresMax_G = -1.0E+20

        qAPIVD_G = False
        ReDim iAPIVD_AG(0 To 6, 0 To 0)

        qPBVD_G = False
        ReDim iPBVD_AG(0 To 6, 0 To 0)

        qRSVD_G = False
        ReDim iRSVD_AG(0 To 6, 0 To 0)

        qPDVD_G = False
        ReDim iPDVD_AG(0 To 6, 0 To 0)

        qRVVD_G = False
        ReDim iRVVD_AG(0 To 6, 0 To 0)


        'Section Variables
        Call InitEclipseGRIDKeywords(qXAD)
        ' These per-section keyword initialisers run after all scalar resets. Their status flag
        ' qXAD is discarded, so a failure in any of them does not stop the remaining calls.
        Call InitEclipseEDITKeywords(qXAD)
        Call InitEclipsePROPSKeywords(qXAD)
        Call InitEclipseREGIONSKeywords(qXAD)
        Call InitEclipseSOLUTIONKeywords(qXAD)
        Call InitEclipseSCHEDULEKeywords(qXAD)

        '//Boxes
        nBoxes_G = 0
        ' Box records get seven rows and one column, with the box count reset to zero.
        ReDim iBoxes_AG(0 To 6, 0 To 0)

        '///------------------------------------------------------------------------
        '/Reset Grid Arrays
        Call resetGridList(qXAD)

        '//Untranslated keywords
        nUnTransKeyWords_G = 0
        mUnTransKeyWords_G = 100
        ' Untranslated keywords use a count/capacity pair: n starts at 0, and the capacity of 100
        ' allocates columns 0 to 99, each with three rows.
        ReDim zUnTransKeyWords_AG(0 To 2, 0 To mUnTransKeyWords_G - 1)

        nDebugMessage_G = 2

        nModelInfo_G = 0

        ' qSuccessful is set before qOK. If an error is trapped after this point, qSuccessful
        ' stays True while qOK stays False.
        qSuccessful = True

        qOK = True
EndLabel:
        Exit Sub
errLabel:
        Call DataImporterDebug("DEBUG", Err.Description & " in Ecl2ImexGlobals - InitialiseEclipseGlobals", qXAD)
        Resume EndLabel
    End Sub
    ''' <summary>
    ''' Assigns the fixed IMEX dimension limits. Neither initialiser above calls it, so these limits
    ''' hold zero until it runs.
    ''' </summary>
    Sub InitIMEXDIMVARS(ByRef qOK As Boolean)

        qOK = False
        On Error GoTo errLabel
        MAX_FAULTS = 15
        MAX_AQUIFERS = 15
        MAX_SECTORS = 50
        MAX_LEASELINES = 15
        MAXBLKS_IN_LEASELINES = 150

        MAX_PVT_REGIONS = 15
        MAX_ROCK_TYPES = 10
        MAXENTRIES_IN_KR_TABLE = 101    '// 101 entries + 1 header
        MAXENTRIES_IN_PVT_TABLE = 51    '// 51 entries + 1 header
        MAX_LAYERS = 5                  '// number of layers simulated in a pseudo model (HRSV)
        MAX_WELL_CONSTRAINTS = 5        '// number of constraints and penalties for a well.
        MAX_GATHERING_CENTERS = 15
        MAX_ORTHOGONALIZATIONS = 10
        qOK = True

EndLabel:
        Exit Sub
errLabel:
        Call DataImporterDebug("DEBUG", Err.Description & " in Ecl2ImexGlobals - InitIMEXDIMVARS", qOK)
        Resume EndLabel

    End Sub

    ''' <summary>
    ''' Empties the grid list. The count goes to 0, capacity is set to 5 grids, and every cell of
    ''' the 31-item by 5-grid table is set to Nothing. The grid file name is also cleared. Any
    ''' trapped error is logged and leaves qOK False.
    ''' </summary>
    Public Sub resetGridList(ByRef qOK As Boolean)
        Dim i, j As Integer
        qOK = False
        On Error GoTo errLabel
        nGrids_G = 0
        mGrids_G = 5
        ReDim vGrids_AG(0 To nGridItems_CG - 1, 0 To mGrids_G - 1)

        ' Loops are 1-based to match the IS_Grid* item constants and subtract one for the
        ' zero-based array. For example, item IS_GridNx_CG = 2 of the third grid lands in
        ' vGrids_AG(1, 2).
        For i = 1 To mGrids_G
            For j = 1 To nGridItems_CG
                vGrids_AG(j - 1, i - 1) = Nothing

            Next
        Next
        '/Global for GRID file name.
        zGrid_G = zNullString_CG
        qOK = True
EndLabel:
        Exit Sub
errLabel:
        Call DataImporterDebug("DEBUG", Err.Description & " in resetGridList", qOK)
        Resume EndLabel

    End Sub
    ''' <summary>
    ''' Re-initialises the CommonRecording keyword arrays and the GRID and EDIT keyword arrays
    ''' without resetting any other globals.
    ''' </summary>
    Public Sub ResetArrayOperations(ByRef qOK As Boolean)
        Dim qXAD As Boolean
        qOK = False
        On Error GoTo errLabel
        CommonRecording.InitKwordsArrays(qXAD)
        InitEclipseGRIDKeywords(qXAD)
        InitEclipseEDITKeywords(qXAD)
        ' Reached whenever no error is trapped, whatever the three calls reported through qXAD.
        qOK = True
EndLabel:
        Exit Sub
errLabel:
        Call DataImporterDebug("DEBUG", Err.Description & " in ResetArrayOperations", qXAD)
        Resume EndLabel

    End Sub
End Module
