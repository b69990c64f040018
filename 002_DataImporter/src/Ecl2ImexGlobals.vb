' Holds the module-wide state shared by the ECLIPSE-to-IMEX translator: constants, record layouts,
' flags, counters and arrays that the reader, recorders and writers exchange instead of passing
' parameters. Names follow a visible scheme: q for Booleans, i for integer positions, z for
' strings, d and s for floating values, v for Object tables, _G for globals, _AG for global arrays
' and _CG for constants. Many tables are two-dimensional, with a field axis addressed by 1-based
' IS_*_CG constants and an entry axis. Where the initialisers allocate them, a count n and a
' capacity m are kept side by side. InitialiseEclipseGlobals and resetGridList in the same partial
' module bring much of this state back to its defaults before each deck.
Option Explicit On

Imports System.IO
Imports System    ' for Type function.
Imports System.Runtime.InteropServices

''' <summary>
''' Partial module. Its other parts add the initialisers and further section variables, all sharing
''' these members without qualification.
''' </summary>
Module Ecl2ImexGlobals
    ''' <summary>
    ''' Reset value for string fields. For example, resetGridList clears zGrid_G with it and
    ''' InitialiseEclipseGlobals places it in zCNAMES_AG(0).
    ''' </summary>
    Public Const zNullString_CG As String = ""
    Public pctBarRange_G As Single                                  '//G Range to be Sent back to ASP.net
    ''' <summary>
    ''' One field-history record: a name, time-rate count, time labels, a two-dimensional rate
    ''' table, efficiency factors and a used flag.
    ''' </summary>
    Structure FieldHistory
        Public zName As String
        Public iTimeRates As Integer '//In ECLIPSE, may be 1 or M (days).
        Public zTimeRates As String()
        Public dTimeRates As Double(,)
        Public dWEFAC As Single()  '//In ECLIPSE, is a user specified DOUBLE.
        Public qUsed As Boolean
        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this must be called
        ''' explicitly. It replaces the Nothing array fields with single-element arrays and clears
        ''' the scalars, making each record usable before data is added.
        ''' </summary>
        Sub Initialize()
            zName = ""
            iTimeRates = 0
            ReDim zTimeRates(0)
            ReDim dTimeRates(0, 0)
            ReDim dWEFAC(0)
            qUsed = False
        End Sub
    End Structure
    ''' <summary>
    ''' Array of field-history records, with iFHF_G as the integer kept beside it.
    ''' </summary>
    Public xFHF_AG As FieldHistory() 'Field History Files
    Public iFHF_G As Integer

    ''' <summary>
    ''' Groups four integer arrays into one record.
    ''' </summary>
    Structure LGRDefStruct
        Public iCarfin() As Integer
        Public iNxFin() As Integer
        Public iNyFin() As Integer
        Public iNzFin() As Integer
    End Structure

    ''' <summary>
    ''' Created at declaration, so it exists from module load. Values are typed Object, so any
    ''' reader must cast each entry back to its stored type.
    ''' </summary>
    Public xLGRDef_G As New Dictionary(Of String, Object)


#Region "Definitions For the ECLIPSE Interface"
    ''' <summary>
    ''' 1-based IMEX output section numbers 1 to 7. nImexSections_CG is their count.
    ''' </summary>
    Public Const IS_ImexIO_CG As Integer = 1
    Public Const IS_ImexGrid_CG As Integer = 2
    Public Const IS_ImexModel_CG As Integer = 3
    Public Const IS_ImexRockFluid_CG As Integer = 4
    Public Const IS_ImexInitial_CG As Integer = 5
    Public Const IS_ImexNumerical_CG As Integer = 6
    Public Const IS_ImexRun_CG As Integer = 7
    Public Const nImexSections_CG As Integer = 7
    ''' <summary>
    ''' Section name list plus the mapping arrays from source sections to IMEX sections.
    ''' </summary>
    Public zImexSections_AG As String()
    Public zSectionsToImex_AG As String()
    Public iSectionsToImex_AG As Integer()

    '//====== Data types for interface ECLIPSEKEYWORD to IMEX Keyword
    Public Const IS_ECL2ImexEclipseKeyWord_CG As Integer = 1
    Public Const IS_ECL2ImexEclipseArg_CG As Integer = 2
    Public Const IS_ECL2ImexEclipseArgPos_CG As Integer = 3
    Public Const IS_ECL2ImexEclipseSection_CG As Integer = 4
    Public Const IS_ECL2ImexSYVOLIAKeyWord_CG As Integer = 5
    Public Const IS_ECL2ImexSYVOLIAArg_CG As Integer = 6
    Public Const IS_ECL2ImexSYVOLIAArgPos_CG As Integer = 7
    Public Const IS_ECL2ImexSYVOLIASection_CG As Integer = 8
    ''' <summary>
    ''' A row of zECL2Imex_AG has these eight fields: ECLIPSE keyword, argument, argument position
    ''' and section, then the matching target keyword, argument, position and section. A keyword
    ''' that maps to several targets takes several rows.
    ''' </summary>
    Public Const nECL2Imex_CG As Integer = 8

    '//-- This table establishes the main reference link between ECLIPSE Keyswords and their Arguments and IMEX Keywords and their
    '   Arguments.
    '   It is possible that a given ECLIPSE Keyword should ge translated into two or more IMEX keywords
    '   It is possible that an ECLIPSE keyword does not have its argument translated into the same Position in the
    '   equivalent IMEX keyword
    '   Therefore each row of the table establishes for a given ECLIPSE keyword and a given Argument of that Keyword
    '   what IMEX Keyword it is equivalent to and in what position that ECLIPSE argument goes in the IMEX keyword.
    '   If an ECLIPSE Keyword is translated into two or more IMEX KEywords then there will be two or more rows with the
    '   same ECLIPSE keyword name.

    Public NumEcl2Imex_G As Integer
    ''' <summary>
    ''' Capacity paired with NumEcl2Imex_G for the translation table.
    ''' </summary>
    Public MaxEcl2Imex_G As Integer
    ''' <summary>
    ''' Translation table whose field axis is addressed by the IS_ECL2Imex*_CG constants.
    ''' </summary>
    Public zECL2Imex_AG As String(,)
    ''' <summary>
    ''' Integer table declared beside the translation table.
    ''' </summary>
    Public iTransAlpha_AG As Integer(,)
#End Region

#Region "Null ECLIPSE Keywords"
    Public Const IS_ECL2ImexNullEclipseKeyWord_CG As Integer = 1
    Public Const IS_ECL2ImexNullEclipseReason_CG As Integer = 2
    Public Const IS_ECL2ImexNullEclipseSection_CG As Integer = 3
    ''' <summary>
    ''' Three fields per ignored keyword: keyword name, reason and section. NumNullEcl2Imex_G and
    ''' MaxNullEcl2Imex_G track the rows of zNullECL2Imex_AG.
    ''' </summary>
    Public Const nNullEcl2Imex_CG As Integer = 3
    Public NumNullEcl2Imex_G As Integer
    Public MaxNullEcl2Imex_G As Integer
    Public zNullECL2Imex_AG As String(,)
#End Region

#Region "Definitions For the IMEX Interface to Ecl2Imex"
    ''' <summary>
    ''' One keyword-name list per IMEX section, in the same order as the IS_Imex*_CG section
    ''' numbers.
    ''' </summary>
    Public zImexIO_AG As String()
    Public zImexGrid_AG As String()
    Public zImexModel_AG As String()
    Public zImexRockFluid_AG As String()
    Public zImexInitial_AG As String()
    Public zImexNumerical_AG As String()
    Public zImexRun_AG As String()
    ''' <summary>
    ''' n-prefixed integers pair with the section lists above as entry counts.
    ''' </summary>
    Public nImexIO_G As Integer
    Public nImexGrid_G As Integer
    Public nImexModel_G As Integer
    Public nImexRockFluid_G As Integer
    Public nImexInitial_G As Integer
    Public nImexNumerical_G As Integer
    Public nImexRun_G As Integer
    ''' <summary>
    ''' m-prefixed integers are the matching sizes for the section lists.
    ''' </summary>
    Public mImexIO_G As Integer
    Public mImexGrid_G As Integer
    Public mImexModel_G As Integer
    Public mImexRockFluid_G As Integer
    Public mImexInitial_G As Integer
    Public mImexNumerical_G As Integer
    Public mImexRun_G As Integer

    ''' <summary>
    ''' Two-dimensional key tables, one per IMEX section, with their own count and size integers
    ''' below.
    ''' </summary>
    Public zImexIOKeys_AG As String(,)
    Public zImexGridKeys_AG As String(,)
    Public zImexModelKeys_AG As String(,)
    Public zImexRockFLuidKeys_AG As String(,)
    Public zImexInitialKeys_AG As String(,)
    Public zImexNumericalKeys_AG As String(,)
    Public zImexRunKeys_AG As String(,)

    Public nImexIOKeys_G As Integer
    Public nImexGridKeys_G As Integer
    Public nImexModelKeys_G As Integer
    Public nImexRockFluidKeys_G As Integer
    Public nImexInitialKeys_G As Integer
    Public nImexNumericalKeys_G As Integer
    Public nImexRunKeys_G As Integer

    Public mImexIOKeys_G As Integer
    Public mImexGridKeys_G As Integer
    Public mImexModelKeys_G As Integer
    Public mImexRockFluidKeys_G As Integer
    Public mImexInitialKeys_G As Integer
    Public mImexNumericalKeys_G As Integer
    Public mImexRunKeys_G As Integer
#End Region


#Region "//====== Definitions for error message reports======"
    ''' <summary>
    ''' Warning store: zWarnings_AG holds message text counted by nzWarnings_G, while iWarnings_AG
    ''' holds nWarnItems_CG integer fields per warning counted by nWarnings_G.
    ''' </summary>
    Public zWarnings_AG As String()
    Public nzWarnings_G As Integer
    Public iWarnings_AG As Integer(,)
    Public nWarnings_G As Integer
    ''' <summary>
    ''' Four fields per warning record: type, start, end and number, indexed 1 to 4 by the constants
    ''' below.
    ''' </summary>
    Public Const nWarnItems_CG As Integer = 4
    Public Const IS_WarnType_CG As Integer = 1
    Public Const IS_WarnStart_CG As Integer = 2
    Public Const IS_WarnEnd_CG As Integer = 3
    Public Const IS_WarnNumber_CG As Integer = 4

    ''' <summary>
    ''' Warning type codes. Unknown and no-effect warnings each have separate start and end codes,
    ''' giving five codes in all.
    ''' </summary>
    Public Const IS_ArgWarning_CG As Integer = 1
    Public Const IS_Unknown_CG As Integer = 2
    Public Const IS_EndUnknown_CG As Integer = 3
    Public Const IS_NoEffect_CG As Integer = 4
    Public Const IS_EndNoEffect_CG As Integer = 5

    Public qKeyOpen_G As Boolean
    Public qRightTerminate_G As Boolean

    Public qNullKeywords_G As Boolean

    ''' <summary>
    ''' Separator line of asterisks and dashes for written output.
    ''' </summary>
    Public Const zStars_CG As String = "**------------------------------------------------------------"

    Public Const nArrayBuf_CG As Integer = 6
    ''' <summary>
    ''' 300000000 fits within the 32-bit Integer range, so MaxRepeatCount_G can hold it.
    ''' </summary>
    Public Const maxrepeatcount_cg As Integer = 300000000

    Public MaxRepeatCount_G As Integer

    Public sMissing_G As Single

    ''' <summary>
    ''' Widest table, in columns, allowed by the table descriptors.
    ''' </summary>
    Public Const MaxTableWidth_CG As Integer = 500
    '//========= SYVOLIA Section Definitions end
#End Region

#Region "//============ Recording Keywords ==================="
    ''' <summary>
    ''' These limits are zero until InitIMEXDIMVARS assigns them. For example, MAX_FAULTS becomes
    ''' 15.
    ''' </summary>
    Public MAX_FAULTS, MAX_AQUIFERS, MAX_SECTORS, MAX_LEASELINES As Integer
    Public MAXBLKS_IN_LEASELINES As Integer
    Public MAX_PVT_REGIONS, MAX_ROCK_TYPES, MAXENTRIES_IN_KR_TABLE As Integer
    Public MAXENTRIES_IN_PVT_TABLE As Integer
    Public MAX_LAYERS As Integer                            '// number of layers simulated in a pseudo model (HRSV)
    Public MAX_WELL_CONSTRAINTS As Integer                  '// number of constraints and penalties for a well
    Public MAX_GATHERING_CENTERS As Integer
    Public MAX_ORTHOGONALIZATIONS As Integer
#Region "  --------------- SCONNECT - Segmented wells"
    ''' <summary>
    ''' Segmented-well connection records: a string list with count, size and presence flag.
    ''' </summary>
    Public zSCONNECT_AG As String()
    Public nSCONNECT_G As Integer
    Public mSCONNECT_G As Integer
    Public qSCONNECT_G As Boolean
#End Region

#Region "//============== Recording variables for keywords =============="
    ''' <summary>
    ''' Simulator variant flags. InitialiseEclipseGlobals clears QE300_G.
    ''' </summary>
    Public QE100_G As Boolean                                   '// Read problem for E100
    Public QE300_G As Boolean                                   '// Read problem for E300
    Public QE300BO_G As Boolean                                 '// Read problem for E300BO
    Public QE300GW_G As Boolean                                 '// Read problem for E300GW

#Region "'// -- Record variables for BASIC section keywords from rwinit.for"
    Public zEOS_AG As String()
    Public zEOSS_AG As String()
    ''' <summary>
    ''' InitialiseEclipseGlobals resets this to one element holding zNullString_CG, with the
    ''' component count set to 0.
    ''' </summary>
    Public zCNAMES_AG As String()

    Public qCornerData_G As Boolean
    Public qCOORD_G As Boolean

#End Region
#Region "//====== Record variables for E100 grid section keywords from resss.for   rdata.for ======"

    ''' <summary>
    ''' Both names are declared as Single arrays by the single As clause.
    ''' </summary>
    Public CDARCY_AG(), PVFACT_AG() As Single
    Public QPRCOR_G As Boolean
#End Region
#Region "//====== Record Variables for RUNSPEC keywords ======"

    Public QEOS_G As Boolean
    Public QPRCORR_G As Boolean
    Public NCOMPONENT_G As Integer
    Public QCNAMES_G, QCOMPS_G As Boolean
    Public NC_G As String
    ''' <summary>
    ''' InitialiseEclipseGlobals sets MAXACT_G to 2, NMLPAC_G to 10 and NCPLIN_G to 80.
    ''' </summary>
    Public MAXACT_G As Integer
    Public NMLPAC_G, NCPLIN_G As Integer
    Public MXNAQN_G, MXNAQC_G, NIFTBL_G, NRIFTB_G, NANAQU_G, NCAMAX_G As Integer
    Public qDIMENS_G, qNMATRIX As Boolean
    ''' <summary>
    ''' All of these dimension divisors are reset to 1 rather than 0 by InitialiseEclipseGlobals.
    ''' </summary>
    Public NDIVIX_G, NDIVIY_G, NDIVIZ_G, NDIVZ2_G, NDXNDY_G, NDIXYZ_G, NIDIMS_G, NMATRIX_G As Integer
    Public QSCALE_G, QSCDIR_G, QSCREV_G As Boolean
    Public NTENDP_G, NSENDP_G, NTEQUL_G, NDPRVD_G As Integer
    Public NDRXVD_G, NTTRVD_G, NSTRVD_G As Integer
    Public QUIESC_G, QTHPRS_G, QREVTH_G, QMOBIL_G As Boolean
    ''' <summary>
    ''' Sector count, reset to 1. It also sets the second dimension of iSYS_AG.
    ''' </summary>
    Public NUMRES_G As Integer
    ''' <summary>
    ''' Three rows per sector, columns 0 to NUMRES_G - 1.
    ''' </summary>
    Public iSYS_AG(,) As Integer '///(flag,grid)  sys=<all>
    Public NFSEGS_G, MFSEGS_G, NFAULTS_G As Integer
    Public zFault_AG(,) As String                       '// (Names,Args) Data read in forteCommonGlobal.bas
    Public zFaultName_AG As String()                    '// Faults names read in rfaul.bas
    Public QGDOPT_G As Boolean
    ''' <summary>
    ''' The FIP counts NTFIP_G and NMFIPR_G reset to 1, while NRMULT_G and the region counts reset
    ''' to 0.
    ''' </summary>
    Public NRMULT_G, NTFIP_G, NMFIPR_G, NRFREG_G, NTFREG_G, NOPEREG_G As Integer
    Public QMEMRY_G As Boolean
    Public MEMORY_G As Integer                          '// Memory size in Megabytes
    Public QMISCL_G, QTWOPT_G As Boolean                        '// E100 and E300
    ''' <summary>
    ''' InitialiseEclipseGlobals resets NTMISC_G to 1, NSMISC_G to 20, and the others to 0.
    ''' </summary>
    Public NTMISC_G, NSMISC_G, iMISCL_G, NTPIMT_G, NPPIMT_G As Integer
#End Region
#Region "//====== RECORDING VARIABLES FOR GRID Section Keywords ======"
    ' '// ------------------------------------------------------------------------------------------
    ' '// -- Record variables for Basic grid section keywords in rwgrid.for for Eclipse
    ' '// ------------------------------------------------------------------------------------------
    Public QROCKC_G, QRCREV_G, QROCKH_G As Boolean

    ''' <summary>
    ''' Reset to 1 along with QRCREV_G = True, while the other rock flags reset to False.
    ''' </summary>
    Public NTROCC_G As Integer
    Public QROCKW_G As Boolean
    ' '// -----------------------------------------------------------------------------------------
    ' '// Record variables for E300 grid section keywords for rwgrid.for for Eclipse
    ' '// -----------------------------------------------------------------------------------------
    ' '//=====================================================================================================
    ' '//                                  Record the section: "Solution" for Eclipse
    ' '//=====================================================================================================
    ' '// ------------------------------------------------------------------------------------------
    ' '// Record variables for Basic  keywords rwrock.for for Eclipse
    ' '// ------------------------------------------------------------------------------------------
    Public QDIRKR_G, QREVKR_G As Boolean

    ''' <summary>
    ''' QDIRKR_G resets to False and QREVKR_G to True, so the reversible case is the default.
    ''' </summary>
    Public QHYSTR_G As Boolean

    Public QSURFT_G As Boolean

    ''' <summary>
    ''' None of these four is reset by InitialiseEclipseGlobals, so they keep values across decks.
    ''' </summary>
    Public NTSCDP_G, NPSCDP_G, NTSCDA_G, NPSCDA_G As Integer
    Public NTSFUN_G As Integer                                          '//sfun A 
    Public NTPVT_G As Integer                                           '//A 
    ''' <summary>
    ''' Reset to 20 each, while NTSFUN_G, NTPVT_G and NTEOS_G reset to 1.
    ''' </summary>
    Public NSSFUN_G, NPPVT_G, NRPVT_G As Integer                    '//sfun A 
    Public NTEOS_G, NOTRAC_G, NWTRAC_G, NGTRAC_G, NETRAC_G As Integer   '// E100 and E300
    Public QTDISP_G As Boolean

#End Region
#Region "//====== Integer Variables for Schedule Section Keywords"
    '// ------------------------------------------------------------------------------------------
    '// Record integer variables for Schedule section keywords rwsched.for for Eclipse
    '// ------------------------------------------------------------------------------------------

#End Region
#Region "//====== Variables for Geothermal Keywords"
#End Region

    ''' <summary>
    ''' The flow-table and well maxima below all reset to 0.
    ''' </summary>
    Public MXSFLO_G, MXSTHP_G As Integer                                         '// E100 and  E300
    Public NMSVFT_G As Integer                                                  '// E100 CG_CARTER
    Public MXMFLO_G, MXMTHP_G, MXMWFR_G As Integer                              '// E100 maximum sources or sinks
    Public MXMGFR_G, MXMALQ_G, NMMVFT_G As Integer                              '// E100                            
    Public NWMAXZ_G, NCWMAX_G, NGMAXZ_G, NWGMAX_G As Integer                    '// maximum allowed minimum wells
    ''' <summary>
    ''' Object table reallocated to two rows by one column on each reset.
    ''' </summary>
    Public vGroupName_G(,) As Object                                            '// Pointers to group name

#Region "//============== START and DATE keywords =============="
    ''' <summary>
    ''' START and DATE tracking. The flags and iSTART_G reset with the default date in zDate_AG.
    ''' zCurrentDate and zCOMPORDDATE are not reset there.
    ''' </summary>
    Public qSTART_G As Boolean
    Public iSTART_G As Integer
    Public zCurrentDate As String
    Public zCOMPORDDATE As String
    Public qDATE_G As Boolean
#End Region

#Region "//============== API tracking =============="
    ''' <summary>
    ''' API-tracking fields. The oil values are numeric (Double) while the gas and water lists are
    ''' strings, and DensityPointer is a two-dimensional integer table.
    ''' </summary>
    Public QAPITRACK_G As Boolean
    Public nAPIGROUP As Integer
    Public zAPIOIL As Double()
    Public zAPIGAS, zAPIWATER As String()
    Public DensityPointer As Integer(,)
    Public zAPIREFPW, zAPIBWI, zAPICW, zAPIVWI, zAPICVW As String()
    Public zPVO_G As String()
    Public iPVO_G As Integer(,)
#End Region

#Region "//   ----------------------------  (var,varIsDefined)  ----------------------------------"
    '//   ----------------------------  (var,varIsDefined)  ----------------------------------

#End Region
#Region "//    ----------------------------  (var,varIsDefined)  ----------------------------------"
    '//    ----------------------------  (var,varIsDefined)  ----------------------------------
#End Region

#Region "//     ----------------------------  (var,varIsDefined)  ----------------------------------"
    '//     ----------------------------  (var,varIsDefined)  ----------------------------------

#End Region

#End Region


#Region " OTHER GLOBALS "
#Region " E300 GRID KEYWORDS "
    ''' <summary>
    ''' QNNCON_G resets to True, while the other grid option flags here reset to False.
    ''' </summary>
    Public QRDIAL_G, QNNCON_G As Boolean                         '// III grid keywords
    Public QDPORO_G, QDPERM_G As Boolean

    Public QFREEZ_G, QCORNR_G As Boolean
    Public QNEWTR_G, QOLDTR_G, QOLDTB_G, QDPGRD_G As Boolean
    ''' <summary>
    ''' Reset to 0.001.
    ''' </summary>
    Public DINRAD_G As Double
    Public QPINCH_G, QPNGAP_G, QSPGAP_G, QPINXX_G, QPINYY_G As Boolean
    ''' <summary>
    ''' Pinch-out thickness and gap values, not touched by the shown reset.
    ''' </summary>
    Public EPINCH_G, EPINXX_G, EPINYY_G, GAPMAX_G As Double
    Public QPOVOL_G As Boolean
    Public PORVOL_G As Single
    Public IREASN_G As Integer
    Public IPRMOP_AG() As Integer
    Public PPRMOP_AG() As Single
#End Region
#Region " SYVOLIA KEYWORD TRANSLATOR VARIABLES "
    '// -------------------------------------------------
    '// Section data: Run Section
    '// --------------------------------------------------
    Public QNODPPM_G As Boolean                                 '// Read problem for IMEX
    '// --------------------------------------------------
    '// PhysicalProcessVariables
    '// --------------------------------------------------
    Public QSUDAT_G, QMDIFF_G, QPOLYM_G, QBRINE_G As Boolean            '//İmex Solvent data
    ''' <summary>
    ''' Physical-process switches, all reset to False, with the matching integer options reset to 0.
    ''' </summary>
    Public QSOLVT_G, QSFACT_G, QGGICO_G, QAPITR_G, QVEO2D_G As Boolean  '// Imex solvent data
    Public QVEOPT_G, QQCOAL_G, QQFOAM_G, QQHEAT_G As Boolean
    Public QDIGAS_G, QGCOND_G As Boolean                                '//All hydrocarbon are condensible for gas reservoirs
    Public iPOLYM_G, iSOLVT_G As Integer
    Public iDIGAS_G As Integer
    Public iGCOND_G As Integer
    ''' <summary>
    ''' nFluid_G and nPhase_G reset to 0 alongside the three-slot QPHASE_AG and iPHASE_AG arrays.
    ''' </summary>
    Public nFluid_G, nPhase_G, nComps_G As Integer
#End Region

#Region " RUNSPEC REFERENCE VALUES "
    ''' <summary>
    ''' Reset to True, unlike most flags here.
    ''' </summary>
    Public QRKPVT_G As Boolean
    ''' <summary>
    ''' Assigning Nothing to a Double stores 0.0, so these reference values restart at zero.
    ''' </summary>
    Public dSTDTMP_G, dSTDPRS_G, dMSTREF_G, dMSTPRS_G As Double
    ''' <summary>
    ''' Reservoir extents. Each low bound restarts at 1e20 and each high bound at -1e20.
    ''' </summary>
    Public dRESXLO_G, dRESXHI_G, dRESYLO_G, dRESYHI_G, dRESTOP_G, dRESBOT_G As Double
#End Region
    '// ================  IMEX Reservoir Characterization Data ======================
#Region "//     - Aquifer Influence Data"

#End Region

#Region "//     -  Mechanical Dispersion Data"

#End Region

#Region "//     -  Three Phase Oil Relative Permeability Models (STONE's) and Solvent Option. "

    '// For Eclipse only , Oil water and critical saturations. For IMEX Residual saturations are for all three phases

#End Region

#Region "//     - Relative Permeability as a Function of Temperature Model"

    '// This KEYWORD is intended to handle the case when a keyword is a table and its columns

#End Region

#End Region

#Region "//============== Table definitions =============="
    ''' <summary>
    ''' Key records have two fields: the key itself and its validity.
    ''' </summary>
    Public Const nKeys_CG As Integer = 2
    Public Const IS_Key_CG As Integer = 1
    Public Const IS_KeyValid_CG As Integer = 2

    ''' <summary>
    ''' Table descriptors have seven 1-based fields. InitialiseEclipseGlobals allocates them as rows
    ''' 0 to 6, one per field.
    ''' </summary>
    Public Const nTables_CG As Integer = 7
    Public Const IS_TableValid_CG As Integer = 1
    Public Const IS_TableStart_CG As Integer = 2
    Public Const IS_TableEnd_CG As Integer = 3
    Public Const IS_TableEOT_CG As Integer = 4
    Public Const IS_TableData_CG As Integer = 5
    Public Const IS_TableType_CG As Integer = 6
    Public Const IS_TableBase_CG As Integer = 7

    ''' <summary>
    ''' Table kind codes stored in the IS_TableType_CG field.
    ''' </summary>
    Public Const IS_StandardTable_CG As Integer = 1
    Public Const IS_ExtendedTable_CG As Integer = 2
    Public Const IS_ReferenceTable_CG As Integer = 3

    ''' <summary>
    ''' Table-role codes for drainage, imbibition and PVT tables.
    ''' </summary>
    Public Const IS_DRAINAGE_CG As Integer = 1
    Public Const IS_IMBINITION_CG As Integer = 2
    Public Const IS_PVT_CG As Integer = 3
#End Region

#Region "//============== End points =============="
    Public qEndPoints_G As Boolean
    Public zEndPoints_AG As String(,)
    ''' <summary>
    ''' Eleven end-point fields, indexed 1 to 11 by the constants below, for the columns of
    ''' zEndPoints_AG.
    ''' </summary>
    Public Const nEndPoints_CG As Integer = 11
    Public Const IS_SWL_CG As Integer = 1
    Public Const IS_SWU_CG As Integer = 2
    Public Const IS_SWCR_CG As Integer = 3
    Public Const IS_SGL_CG As Integer = 4
    Public Const IS_SGU_CG As Integer = 5
    Public Const IS_SGCR_CG As Integer = 6
    Public Const IS_SOGCR_CG As Integer = 7
    Public Const IS_SOWCR_CG As Integer = 8
    Public Const IS_KRG_CG As Integer = 9
    Public Const IS_KRW_CG As Integer = 10
    Public Const IS_KRO_CG As Integer = 11
#End Region

#Region "//============== GRID section keywords =============="
    ''' <summary>
    ''' GRID keywords are declared as a Boolean flag paired with an Integer key position.
    ''' Corner-point and directional-spacing keywords use array forms (_AG) for both.
    ''' </summary>
    Public qCOPY_G As Boolean, iCOPYKey_G As Integer
    Public qCOORD_AG As Boolean(), iCOORDKey_AG As Integer()
    Public qDXV_AG As Boolean(), iDXVKey_AG As Integer()
    Public qDYV_AG As Boolean(), iDYVKey_AG As Integer()
    Public qDZV_AG As Boolean(), iDZVKey_AG As Integer()
    Public qDX_G As Boolean, iDXKey_G As Integer
    Public qDY_G As Boolean, iDYKey_G As Integer
    Public qDZ_G As Boolean, iDZKey_G As Integer
    Public qPERMX_G As Boolean, iPERMXKey_G As Integer
    Public qPERMY_G As Boolean, iPERMYKey_G As Integer
    Public qPERMZ_G As Boolean, iPERMZKey_G As Integer
    ''' <summary>
    ''' MAPAXES keeps its values directly as a two-dimensional Double array instead of a key
    ''' position.
    ''' </summary>
    Public qMAPAXES_G As Boolean, sMAPAXES_AG As Double(,)
    Public qMAPUNITS_G, qGRIDUNIT_G As Boolean
    Public qPORO_G As Boolean, iPOROKey_G As Integer
    Public qNTG_G As Boolean, iNTGKey_G As Integer
    Public qDZNET_G As Boolean, iDZNETKey_G As Integer
    Public qTOPS_G As Boolean, iTOPSKey_G As Integer
    Public qMIDS_G As Boolean, iMIDSKey_G As Integer
    Public qZCORN_AG As Boolean(), iZCORNKey_AG As Integer()
    Public qLX_G As Boolean, iLXKey_G As Integer
    Public qLY_G As Boolean, iLYKey_G As Integer
    Public qLZ_G As Boolean, iLZKey_G As Integer
    Public qMULTXYZ_S As Boolean
    Public qMULTX_G As Boolean, iMULTXKey_G As Integer
    Public qMULTY_G As Boolean, iMULTYKey_G As Integer
    Public qMULTZ_G As Boolean, iMULTZKey_G As Integer
    Public qMULTXm_G As Boolean, iMULTXmKey_G As Integer
    Public qMULTYm_G As Boolean, iMULTYmKey_G As Integer
    Public qMULTZm_G As Boolean, iMULTZmKey_G As Integer
    Public qHMMULTX_G As Boolean, iHMMULTXKey_G As Integer
    Public qHMMULTY_G As Boolean, iHMMULTYKey_G As Integer
    Public qHMMULTZ_G As Boolean, iHMMULTZKey_G As Integer
    Public qMULTREGT_G As Boolean
    ''' <summary>
    ''' Inter-region list, with nInterRegion as its entry count.
    ''' </summary>
    Public zInterRegion As String()
    Public nInterRegion As Integer
    Public qMULTPV_G As Boolean, iMULTPVKey_G As Integer
    Public qACTNUM_G As Boolean, iACTNUMKey_G As Integer
    Public qFLUXNUM_G As Boolean, iFLUXNUMKey_G As Integer
    Public qOPERNUM_G As Boolean, iOPERNUMKey_G As Integer
    Public qDZMTRX_G As Boolean, dDZMTRX_G As Double
    Public qDZMTRXV_G As Boolean, iDZMTRXVKey_G As Integer
    Public qSIGMA_G As Boolean, dSIGMA_G As Double
    Public qSIGMAV_G As Boolean, iSIGMAVKey_G As Integer
    Public qSIGMAGD_G As Boolean, dSIGMAGD_G As Double
    Public qSIGMAGDV_G As Boolean, iSIGMAGDVKey_G As Integer
    Public qDIFFMMF_G As Boolean, iDIFFMMFKey_G As Integer
    Public qMULTFLT_G As Boolean, iMULTFLTKey_G As Integer
    Public sFLUXNUM_AG As Single()
    Public qMULTNUM_G As Boolean, iMULTNUMKey_G As Integer
    Public sMULTNUM_AG As Single()
    Public qDPNUM_G As Boolean, iDPNUMKey_G As Integer
    Public iREGNUMPos_G As Integer
    ''' <summary>
    ''' Three-dimensional Single array, with iREGNUMPos_G as its integer position.
    ''' </summary>
    Public sREGNUM_AG As Single(,,)
    Public qDUMPFLUX_G, qUSEFLUX_G, qFLUXREG_G As Boolean
    Public iFLUXREG_AG As Integer()
    Public qJFUNC_G As Boolean
    Public owstens_G, ogstens_G As Single
    Public zGrid_R As String
    ''' <summary>
    ''' Refinement list, reset to not present, count 0 and one empty slot.
    ''' </summary>
    Public qRefineList As Boolean
    Public nRefineList As Integer
    Public zRefineList As String()
    Public qTRANX_G As Boolean, iTRANXKey_G As Integer
    Public qTRANXm_G As Boolean, iTRANXmKey_G As Integer
    Public qTRANY_G As Boolean, iTRANYKey_G As Integer
    Public qTRANYm_G As Boolean, iTRANYmKey_G As Integer
    Public qTRANZ_G As Boolean, iTRANZKey_G As Integer
    Public qTRANZm_G As Boolean, iTRANZmKey_G As Integer
    Public qPORV_G As Boolean, iPORVKey_G As Integer
    Public PinchOption As String
#End Region

#Region "//============== Grid list =============="
    ''' <summary>
    ''' Grid table allocated by resetGridList as 31 item rows by mGrids_G grid columns, with
    ''' nGrids_G grids in use.
    ''' </summary>
    Public vGrids_AG As Object(,)
    Public nGrids_G, mGrids_G As Integer
    ''' <summary>
    ''' Item count for the grid table. The IS_Grid*_CG constants run from 1 to 31 and map to rows 0
    ''' to 30. For example, IS_GridParent_CG = 5 is row 4.
    ''' </summary>
    Public Const nGridItems_CG As Integer = 31
    Public Const IS_GridName_CG As Integer = 1
    Public Const IS_GridNx_CG As Integer = 2
    Public Const IS_GridNy_CG As Integer = 3
    Public Const IS_GridNz_CG As Integer = 4
    Public Const IS_GridParent_CG As Integer = 5
    Public Const IS_GridIL_CG As Integer = 6
    Public Const IS_GridIU_CG As Integer = 7
    Public Const IS_GridJL_CG As Integer = 8
    Public Const IS_GridJU_CG As Integer = 9
    Public Const IS_GridKL_CG As Integer = 10
    Public Const IS_GridKU_CG As Integer = 11
    Public Const IS_GridNGX_CG As Integer = 12
    Public Const IS_GridNGY_CG As Integer = 13
    Public Const IS_GridNGZ_CG As Integer = 14
    Public Const IS_GridNXFIN_CG As Integer = 15
    Public Const IS_GridNYFIN_CG As Integer = 16
    Public Const IS_GridNZFIN_CG As Integer = 17
    Public Const IS_GridType_CG As Integer = 18
    Public Const IS_GridInRad_CG As Integer = 19
    Public Const IS_GridOutRad_CG As Integer = 20
    Public Const IS_GridDeltaRad_CG As Integer = 21
    Public Const IS_GridNumRes_CG As Integer = 22
    Public Const IS_GridMINPV_CG As Integer = 23
    Public Const IS_GridHXFIN_CG As Integer = 24
    Public Const IS_GridHYFIN_CG As Integer = 25
    Public Const IS_GridHZFIN_CG As Integer = 26
    Public Const IS_GridNxy_CG As Integer = 27
    Public Const IS_GridNxyz_CG As Integer = 28
    Public Const IS_GridWellData_CG As Integer = 29
    Public Const IS_GridIntegerData_CG As Integer = 30
    Public Const IS_GridUnKnown_CG As Integer = 31
    ''' <summary>
    ''' Fine-grid division and size lists, each with a count and a size.
    ''' </summary>
    Public iNXYZFin_AG As Integer()
    Public nNXYZFin_G, mNXYZFin_G As Integer
    Public HXYZFin_AG As Single()
    Public nHXYZFin_G, mHXYZFin_G As Integer
    Public QISLGR_G, QCOARS_G As Boolean
    Public iCOARSE_AG As Integer()
    ''' <summary>
    ''' Coarsening records: count, limit, and a table with nGridCoasen_CG fields per entry.
    ''' </summary>
    Public NCOARS_G, MAXCOARS_G As Integer
    Public vGridCoarsen_AG As Integer(,)
    Public nCoarsenArgs As Integer
    ''' <summary>
    ''' Nine coarsening fields: the I, J and K lower and upper bounds, then the three group sizes,
    ''' numbered 1 to 9.
    ''' </summary>
    Public Const nGridCoasen_CG As Integer = 9
    Public Const IS_GridCoasenIL_CG As Integer = 1
    Public Const IS_GridCoasenIU_CG As Integer = 2
    Public Const IS_GridCoasenJL_CG As Integer = 3
    Public Const IS_GridCoasenJU_CG As Integer = 4
    Public Const IS_GridCoasenKL_CG As Integer = 5
    Public Const IS_GridCoasenKU_CG As Integer = 6
    Public Const IS_GridCoasenNGX_CG As Integer = 7
    Public Const IS_GridCoasenNGY_CG As Integer = 8
    Public Const IS_GridCoasenNGZ_CG As Integer = 9
#End Region

#Region "//============== Aquifers =============="
    ''' <summary>
    ''' Aquifer keywords. Each has a flag, a count or key, and an integer descriptor table
    ''' reallocated to one column by InitialiseEclipseGlobals.
    ''' </summary>
    Public qAQUTAB_G As Boolean, iAQUTABKey_G As Integer, iAQUTAB_AG As Integer(,)
    Public qAQUCT_G As Boolean, nAQUCT_G As Integer, iAQUCT_AG As Integer(,)
    Public qAQUFET_G As Boolean, nAQUFET_G As Integer, iAQUFET_AG As Integer(,)
    Public qAQUFETP_G As Boolean, nAQUFETP_G As Integer, iAQUFETP_AG As Integer(,)
    Public qAQUANCON_G As Boolean, nAQUANCON_G As Integer, iAQUANCON_AG As Integer(,)
    Public qAQUFLUX_G As Boolean, nAQUFLUX_G As Integer, iAQUFLUX_AG As Integer(,)
    Public AQUIFERUW As String()
#End Region

#Region "//============== PROPS tables =============="
    ''' <summary>
    ''' PROPS table keywords, each with a presence flag, key position and integer descriptor whose
    ''' rows are the nTables_CG table fields.
    ''' </summary>
    Public qPVCDO_G As Boolean, iPVCDOKey_G As Integer, iPVCDO_AG As Integer(,)
    Public qDENSITY_G As Boolean, iDENSITYKey_G As Integer, iDENSITY_AG As Integer(,)
    Public qDIFFC_G As Boolean, iDIFFCKey_G As Integer, iDIFFC_AG As Integer(,)
    Public qGRAVITY_G As Boolean, iGRAVITYKey_G As Integer, iGRAVITY_AG As Integer(,)
    Public qPVCO_G As Boolean, iPVCOKey_G As Integer, iPVCO_AG As Integer(,)
    Public qPVDG_G As Boolean, iPVDGKey_G As Integer, iPVDG_AG As Integer(,)
    Public qPVDO_G As Boolean, iPVDOKey_G As Integer, iPVDO_AG As Integer(,)
    Public qPVDS_G As Boolean, iPVDSKey_G As Integer, iPVDS_AG As Integer(,)
    Public qPVTG_G As Boolean, iPVTGKey_G As Integer, iPVTG_AG As Integer(,)
    Public qPVTO_G As Boolean, iPVTOKey_G As Integer, iPVTO_AG As Integer(,)
    Public qPVTW_G As Boolean, iPVTWKey_G As Integer, iPVTW_AG As Integer(,)
    Public qPVTWSALT_G As Boolean, iPVTWSALTKey_G As Integer, iPVTWSALT_AG As Integer(,)
    Public qPVZG_G As Boolean, iPVZGKey_G As Integer, iPVZG_AG As Integer(,)
    Public qRSCONST_G As Boolean
    Public qRSCONSTT_G As Boolean, iRSCONSTTKey_G As Integer, iRSCONSTT_AG As Integer(,)
    Public qRVCONST_G As Boolean
    Public qRVCONSTT_G As Boolean, iRVCONSTTKey_G As Integer, iRVCONSTT_AG As Integer(,)
    Public qSTOG_G As Boolean, iSTOGKey_G As Integer, iSTOG_AG As Integer(,)
    Public qSTOW_G As Boolean, iSTOWKey_G As Integer, iSTOW_AG As Integer(,)
    Public qSTVP_G As Boolean, iSTVPKey_G As Integer, iSTVP_AG As Integer(,)
    Public qTLMIXPAR_G As Boolean, iTLMIXPARKey_G As Integer, iTLMIXPAR_AG As Integer(,)
    Public qRefTableEnd_G As Boolean
    ''' <summary>
    ''' Reference-table counters, reset to 0.
    ''' </summary>
    Public nCOT_G, nBOT_G, nVOT_G, nBGUST_G, nVGUST_G As Integer
    Public zRefPressue As String()
    Public zRefConcentration As String()
    Public qROCK_G As Boolean, iROCKKey_G As Integer, iROCK_AG As Integer(,)
    Public qROCK2D_G As Boolean, iROCK2DKey_G As Integer, iROCK2D_AG As Integer(,)
    Public qROCK2DTR_G As Boolean, iROCK2DTRKey_G As Integer, iROCK2DTR_AG As Integer(,)
    Public qROCKTAB_G As Boolean, iROCKTABKey_G As Integer, iROCKTAB_AG As Integer(,)
    Public qROCKTABH_G As Boolean, iROCKTABHKey_G As Integer, iROCKTABH_AG As Integer(,)
    Public qROCKTABW_G As Boolean, iROCKTABWKey_G As Integer, iROCKTABW_AG As Integer(,)
    Public qROCKWNOD_G As Boolean, iROCKWNODKey_G As Integer, iROCKWNOD_AG As Integer(,)
    Public qOVERBURD_G As Boolean, iOVERBURDKey_G As Integer, iOVERBURD_AG As Integer(,)
#End Region

#Region "//============== Compositional PROPS =============="
    ''' <summary>
    ''' Compositional property keywords in the same flag, key and descriptor triple form. The
    ''' S-suffixed variants have their own triples.
    ''' </summary>
    Public qACF_G As Boolean, iACFKey_G As Integer, iACF_AG As Integer(,)
    Public qACFS_G As Boolean, iACFSKey_G As Integer, iACFS_AG As Integer(,)
    Public qAMFVD_G As Boolean, iAMFVDKey_G As Integer, iAMFVD_AG As Integer(,)
    Public qBIC_G As Boolean, iBICKey_G As Integer, iBIC_AG As Integer(,)
    Public qBICS_G As Boolean, iBICSKey_G As Integer, iBICS_AG As Integer(,)
    Public qBICAQ1_G As Boolean, iBICAQ1Key_G As Integer, iBICAQ1_AG As Integer(,)
    Public qBICAQ2_G As Boolean, iBICAQ2Key_G As Integer, iBICAQ2_AG As Integer(,)
    Public qBICAQ3_G As Boolean, iBICAQ3Key_G As Integer, iBICAQ3_AG As Integer(,)
    Public qCOMPVD_G As Boolean, iCOMPVDKey_G As Integer, iCOMPVD_AG As Integer(,)
    Public qDREF_G As Boolean, iDREFKey_G As Integer, iDREF_AG As Integer(,)
    Public qDREFS_G As Boolean, iDREFSKey_G As Integer, iDREFS_AG As Integer(,)
    Public qGREF_G As Boolean, iGREFKey_G As Integer, iGREF_AG As Integer(,)
    Public qGREFS_G As Boolean, iGREFSKey_G As Integer, iGREFS_AG As Integer(,)
    Public qKVALUES_G As Boolean, iKVALUESKey_G As Integer, iKVALUES_AG As Integer(,)
    Public qLBCCOEF_G As Boolean, iLBCCOEFKey_G As Integer, iLBCCOEF_AG As Integer(,)
    Public qMW_G As Boolean, iMWKey_G As Integer, iMW_AG As Integer(,)
    Public qMWS_G As Boolean, iMWSKey_G As Integer, iMWS_AG As Integer(,)
    Public qOMEGAA_G As Boolean, iOMEGAAKey_G As Integer, iOMEGAA_AG As Integer(,)
    Public qOMEGAAS_G As Boolean, iOMEGAASKey_G As Integer, iOMEGAAS_AG As Integer(,)
    Public qOMEGAB_G As Boolean, iOMEGABKey_G As Integer, iOMEGAB_AG As Integer(,)
    Public qOMEGABS_G As Boolean, iOMEGABSKey_G As Integer, iOMEGABS_AG As Integer(,)
    Public qPARACHOR_G As Boolean, iPARACHORKey_G As Integer, iPARACHOR_AG As Integer(,)
    Public qPCRIT_G As Boolean, iPCRITKey_G As Integer, iPCRIT_AG As Integer(,)
    Public qPCRITS_G As Boolean, iPCRITSKey_G As Integer, iPCRITS_AG As Integer(,)
    Public qRTEMP_G As Boolean, iRTEMPKey_G As Integer, iRTEMP_AG As Integer(,)
    Public qSSHIFT_G As Boolean, iSSHIFTKey_G As Integer, iSSHIFT_AG As Integer(,)
    Public qSSHIFTS_G As Boolean, iSSHIFTSKey_G As Integer, iSSHIFTS_AG As Integer(,)
    Public qTBOIL_G As Boolean, iTBOILKey_G As Integer, iTBOIL_AG As Integer(,)
    Public qTBOILS_G As Boolean, iTBOILSKey_G As Integer, iTBOILS_AG As Integer(,)
    Public qTCRIT_G As Boolean, iTCRITKey_G As Integer, iTCRIT_AG As Integer(,)
    Public qTCRITS_G As Boolean, iTCRITSKey_G As Integer, iTCRITS_AG As Integer(,)
    Public qTEMPVD_G As Boolean, iTEMPVDKey_G As Integer, iTEMPVD_AG As Integer(,)
    Public qTREF_G As Boolean, iTREFKey_G As Integer, iTREF_AG As Integer(,)
    Public qTREFS_G As Boolean, iTREFSKey_G As Integer, iTREFS_AG As Integer(,)
    Public qVCRIT_G As Boolean, iVCRITKey_G As Integer, iVCRIT_AG As Integer(,)
    Public qVCRITS_G As Boolean, iVCRITSKey_G As Integer, iVCRITS_AG As Integer(,)
    Public qZCRIT_G As Boolean, iZCRITKey_G As Integer, iZCRIT_AG As Integer(,)
    Public qZCRITS_G As Boolean, iZCRITSKey_G As Integer, iZCRITS_AG As Integer(,)
    Public qZI_G As Boolean, iZIKey_G As Integer, iZI_AG As Integer(,)
    Public qZMFVD_G As Boolean, iZMFVDKey_G As Integer, iZMFVD_AG As Integer(,)
    Public qHCFLAG_G As Boolean
    Public Rtemp As String
#End Region

#Region "//============== Saturation functions =============="
    ''' <summary>
    ''' Saturation-function keywords. Most use two-dimensional descriptors, while SCDP, SCDA and WSC
    ''' use one-dimensional integer arrays.
    ''' </summary>
    Public qSGFN_G As Boolean, iSGFNKey_G As Integer, iSGFN_AG As Integer(,)
    Public qSGWFN_G As Boolean, iSGWFNKey_G As Integer, iSGWFN_AG As Integer(,)
    Public qSGOF_G As Boolean, iSGOFKey_G As Integer, iSGOF_AG As Integer(,)
    Public qSLGOF_G As Boolean, iSLGOFKey_G As Integer, iSLGOF_AG As Integer(,)
    Public qSOF2_G As Boolean, iSOF2Key_G As Integer, iSOF2_AG As Integer(,)
    Public qSOF3_G As Boolean, iSOF3Key_G As Integer, iSOF3_AG As Integer(,)
    Public qSOF32D_G As Boolean, iSOF32DKey_G As Integer, iSOF32D_AG As Integer(,)
    Public qSWFN_G As Boolean, iSWFNKey_G As Integer, iSWFN_AG As Integer(,)
    Public qSWOF_G As Boolean, iSWOFKey_G As Integer, iSWOF_AG As Integer(,)
    Public qSCDP_G As Boolean, iSCDPKey_G As Integer, iSCDP_AG As Integer()
    Public qSCDA_G As Boolean, iSCDAKey_G As Integer, iSCDA_AG As Integer()
    Public qWSC_G As Boolean, iWSCKey_G As Integer, iWSC_AG As Integer()
#End Region

#Region "//============== Polymer =============="
    ''' <summary>
    ''' Polymer keywords. PLYROCK's flag, key and descriptor are split across separate declarations,
    ''' with Rock_Density between them.
    ''' </summary>
    Public qPLYVISC_G As Boolean, iPLYVISCKey_G As Integer, iPLYVISC_AG As Integer(,)
    Public qPLYSHEAR_G As Boolean, iPLYSHEARKey_G As Integer, iPLYSHEAR_AG As Integer(,)
    Public qPLYROCK_G As Boolean
    Public Rock_Density As Double
    Public iPLYROCKKey_G As Integer, iPLYROCK_AG As Integer(,)
    Public qPLYADS_G As Boolean, iPLYADSKey_G As Integer, iPLYADS_AG As Integer(,)
    Public qPLYMAX_G As Boolean, iPLYMAXKey_G As Integer, iPLYMAX_AG As Integer(,)
#End Region

#Region "//============== End point scaling =============="
    Public iRelPermModel_G As Integer
    ''' <summary>
    ''' Pressure extremes, restarted at 1e20 and -1e20.
    ''' </summary>
    Public PresMin_G, PresMax_G As Double
    Public qSCALECRS_G As Boolean
    Public qSWATINIT_G As Boolean, iSWATINITKey_G As Integer
    Public qPCW_G As Boolean, iPCWKey_G As Integer
    Public qPCG_G As Boolean, iPCGKey_G As Integer

    ''' <summary>
    ''' Each end-point quantity has seven flag and key pairs: the plain form and the X, Xm, Y, Ym, Z
    ''' and Zm directional forms.
    ''' </summary>
    Public qSGCR_G As Boolean, iSGCRKey_G As Integer
    Public qSGCRX_G As Boolean, iSGCRXKey_G As Integer
    Public qSGCRXm_G As Boolean, iSGCRXmKey_G As Integer
    Public qSGCRY_G As Boolean, iSGCRYKey_G As Integer
    Public qSGCRYm_G As Boolean, iSGCRYmKey_G As Integer
    Public qSGCRZ_G As Boolean, iSGCRZKey_G As Integer
    Public qSGCRZm_G As Boolean, iSGCRZmKey_G As Integer

    Public qSGL_G As Boolean, iSGLKey_G As Integer
    Public qSGLX_G As Boolean, iSGLXKey_G As Integer
    Public qSGLXm_G As Boolean, iSGLXmKey_G As Integer
    Public qSGLY_G As Boolean, iSGLYKey_G As Integer
    Public qSGLYm_G As Boolean, iSGLYmKey_G As Integer
    Public qSGLZ_G As Boolean, iSGLZKey_G As Integer
    Public qSGLZm_G As Boolean, iSGLZmKey_G As Integer

    Public qSGU_G As Boolean, iSGUKey_G As Integer
    Public qSGUX_G As Boolean, iSGUXKey_G As Integer
    Public qSGUXm_G As Boolean, iSGUXmKey_G As Integer
    Public qSGUY_G As Boolean, iSGUYKey_G As Integer
    Public qSGUYm_G As Boolean, iSGUYmKey_G As Integer
    Public qSGUZ_G As Boolean, iSGUZKey_G As Integer
    Public qSGUZm_G As Boolean, iSGUZmKey_G As Integer

    Public qSOGCR_G As Boolean, iSOGCRKey_G As Integer
    Public qSOGCRX_G As Boolean, iSOGCRXKey_G As Integer
    Public qSOGCRXm_G As Boolean, iSOGCRXmKey_G As Integer
    Public qSOGCRY_G As Boolean, iSOGCRYKey_G As Integer
    Public qSOGCRYm_G As Boolean, iSOGCRYmKey_G As Integer
    Public qSOGCRZ_G As Boolean, iSOGCRZKey_G As Integer
    Public qSOGCRZm_G As Boolean, iSOGCRZmKey_G As Integer

    Public qSOWCR_G As Boolean, iSOWCRKey_G As Integer
    Public qSOWCRX_G As Boolean, iSOWCRXKey_G As Integer
    Public qSOWCRXm_G As Boolean, iSOWCRXmKey_G As Integer
    Public qSOWCRY_G As Boolean, iSOWCRYKey_G As Integer
    Public qSOWCRYm_G As Boolean, iSOWCRYmKey_G As Integer
    Public qSOWCRZ_G As Boolean, iSOWCRZKey_G As Integer
    Public qSOWCRZm_G As Boolean, iSOWCRZmKey_G As Integer

    Public qSWCR_G As Boolean, iSWCRKey_G As Integer
    Public qSWCRX_G As Boolean, iSWCRXKey_G As Integer
    Public qSWCRXm_G As Boolean, iSWCRXmKey_G As Integer
    Public qSWCRY_G As Boolean, iSWCRYKey_G As Integer
    Public qSWCRYm_G As Boolean, iSWCRYmKey_G As Integer
    Public qSWCRZ_G As Boolean, iSWCRZKey_G As Integer
    Public qSWCRZm_G As Boolean, iSWCRZmKey_G As Integer

    Public qSWL_G As Boolean, iSWLKey_G As Integer
    Public qSWLX_G As Boolean, iSWLXKey_G As Integer
    Public qSWLXm_G As Boolean, iSWLXmKey_G As Integer
    Public qSWLY_G As Boolean, iSWLYKey_G As Integer
    Public qSWLYm_G As Boolean, iSWLYmKey_G As Integer
    Public qSWLZ_G As Boolean, iSWLZKey_G As Integer
    Public qSWLZm_G As Boolean, iSWLZmKey_G As Integer

    Public qSWU_G As Boolean, iSWUKey_G As Integer
    Public qSWUX_G As Boolean, iSWUXKey_G As Integer
    Public qSWUXm_G As Boolean, iSWUXmKey_G As Integer
    Public qSWUY_G As Boolean, iSWUYKey_G As Integer
    Public qSWUYm_G As Boolean, iSWUYmKey_G As Integer
    Public qSWUZ_G As Boolean, iSWUZKey_G As Integer
    Public qSWUZm_G As Boolean, iSWUZmKey_G As Integer

    Public qKRG_G As Boolean, iKRGKey_G As Integer
    Public qKRGX_G As Boolean, iKRGXKey_G As Integer
    Public qKRGY_G As Boolean, iKRGYKey_G As Integer
    Public qKRGZ_G As Boolean, iKRGZKey_G As Integer
    Public qKRGXm_G As Boolean, iKRGXmKey_G As Integer
    Public qKRGYm_G As Boolean, iKRGYmKey_G As Integer
    Public qKRGZm_G As Boolean, iKRGZmKey_G As Integer

    Public qKRO_G As Boolean, iKROKey_G As Integer
    Public qKROX_G As Boolean, iKROXKey_G As Integer
    Public qKROY_G As Boolean, iKROYKey_G As Integer
    Public qKROZ_G As Boolean, iKROZKey_G As Integer
    Public qKROXm_G As Boolean, iKROXmKey_G As Integer
    Public qKROYm_G As Boolean, iKROYmKey_G As Integer
    Public qKROZm_G As Boolean, iKROZmKey_G As Integer

    Public qKRW_G As Boolean, iKRWKey_G As Integer
    Public qKRWX_G As Boolean, iKRWXKey_G As Integer
    Public qKRWY_G As Boolean, iKRWYKey_G As Integer
    Public qKRWZ_G As Boolean, iKRWZKey_G As Integer
    Public qKRWXm_G As Boolean, iKRWXmKey_G As Integer
    Public qKRWYm_G As Boolean, iKRWYmKey_G As Integer
    Public qKRWZm_G As Boolean, iKRWZmKey_G As Integer

    Public qKRWR_G As Boolean, iKRWRKey_G As Integer
    Public qKRWRX_G As Boolean, iKRWRXKey_G As Integer
    Public qKRWRY_G As Boolean, iKRWRYKey_G As Integer
    Public qKRWRZ_G As Boolean, iKRWRZKey_G As Integer
    Public qKRWRXm_G As Boolean, iKRWRXmKey_G As Integer
    Public qKRWRYm_G As Boolean, iKRWRYmKey_G As Integer
    Public qKRWRZm_G As Boolean, iKRWRZmKey_G As Integer

    Public qKRGR_G As Boolean, iKRGRKey_G As Integer
    Public qKRGRX_G As Boolean, iKRGRXKey_G As Integer
    Public qKRGRY_G As Boolean, iKRGRYKey_G As Integer
    Public qKRGRZ_G As Boolean, iKRGRZKey_G As Integer
    Public qKRGRXm_G As Boolean, iKRGRXmKey_G As Integer
    Public qKRGRYm_G As Boolean, iKRGRYmKey_G As Integer
    Public qKRGRZm_G As Boolean, iKRGRZmKey_G As Integer

    Public qKRORW_G As Boolean, iKRORWKey_G As Integer
    Public qKRORWX_G As Boolean, iKRORWXKey_G As Integer
    Public qKRORWY_G As Boolean, iKRORWYKey_G As Integer
    Public qKRORWZ_G As Boolean, iKRORWZKey_G As Integer
    Public qKRORWXm_G As Boolean, iKRORWXmKey_G As Integer
    Public qKRORWYm_G As Boolean, iKRORWYmKey_G As Integer
    Public qKRORWZm_G As Boolean, iKRORWZmKey_G As Integer

    Public qKRORG_G As Boolean, iKRORGKey_G As Integer
    Public qKRORGX_G As Boolean, iKRORGXKey_G As Integer
    Public qKRORGY_G As Boolean, iKRORGYKey_G As Integer
    Public qKRORGZ_G As Boolean, iKRORGZKey_G As Integer
    Public qKRORGXm_G As Boolean, iKRORGXmKey_G As Integer
    Public qKRORGYm_G As Boolean, iKRORGYmKey_G As Integer
    Public qKRORGZm_G As Boolean, iKRORGZmKey_G As Integer
#End Region

#Region "//============== REGIONS section =============="
    ''' <summary>
    ''' REGIONS keywords as flag and key pairs. PVTNUM_G, sPVTEQL_AG, sPVTNUM_AG and sEQLNUM_AG hold
    ''' three-dimensional region data, and NPVTEQL_G is a count.
    ''' </summary>
    Public qSATNUM_G As Boolean, iSATNUMKey_G As Integer
    Public qIMBNUM_G As Boolean, iIMBNUMKey_G As Integer
    Public qPVTNUM_G As Boolean, iPVTNUMKey_G As Integer
    Public PVTNUM_G As Single(,,)
    Public qROCKNUM_G As Boolean, iROCKNUMKey_G As Integer
    Public qFIPNUM_G As Boolean, iFIPNUMKey_G As Integer
    Public qEQLNUM_G As Boolean, iEQLNUMKey_G As Integer
    Public qMISCNUM_G As Boolean, iMISCNUMKey_G As Integer
    Public qKRNUMX_G As Boolean, iKRNUMXKey_G As Integer
    Public qKRNUMXm_G As Boolean, iKRNUMXmKey_G As Integer
    Public qKRNUMY_G As Boolean, iKRNUMYKey_G As Integer
    Public qKRNUMYm_G As Boolean, iKRNUMYmKey_G As Integer
    Public qKRNUMZ_G As Boolean, iKRNUMZKey_G As Integer
    Public qKRNUMZm_G As Boolean, iKRNUMZmKey_G As Integer
    Public qIMBNUMX_G As Boolean, iIMBNUMXKey_G As Integer
    Public qIMBNUMXm_G As Boolean, iIMBNUMXmKey_G As Integer
    Public qIMBNUMY_G As Boolean, iIMBNUMYKey_G As Integer
    Public qIMBNUMYm_G As Boolean, iIMBNUMYmKey_G As Integer
    Public qIMBNUMZ_G As Boolean, iIMBNUMZKey_G As Integer
    Public qIMBNUMZm_G As Boolean, iIMBNUMZmKey_G As Integer
    Public qEOSNUM_G As Boolean, iEOSNUMKey_G As Integer
    Public sPVTEQL_AG As Single(,,)
    Public sPVTNUM_AG As Integer(,,)
    Public sEQLNUM_AG As Integer(,,)
    Public iPVTA_AG As Integer()
    Public iEQUILA_AG As Integer()
    Public NPVTEQL_G As Integer
#End Region

#Region "//============== SOLUTION section =============="
    ''' <summary>
    ''' SOLUTION keywords. Field arrays use flag and key pairs, while the depth tables (PBVD, RSVD,
    ''' PDVD, PRVD, RVVD, APIVD) add integer descriptors.
    ''' </summary>
    Public qSWAT_G As Boolean, iSWATKey_G As Integer
    Public qSGAS_G As Boolean, iSGASKey_G As Integer
    Public qSOIL_G As Boolean, iSOILKey_G As Integer
    Public qPBUB_G As Boolean, iPBUBKey_G As Integer
    Public qPRESSURE_G As Boolean, iPRESSUREKey_G As Integer
    Public qRS_G As Boolean, iRSKey_G As Integer
    Public pRS As Single(,,)
    Public qRV_G As Boolean, iRVKey_G As Integer
    Public qOILAPI_G As Boolean, iOILAPIKey_G As Integer
    Public qXMF_G As Boolean, iXMFKey_G As Integer
    Public qYMF_G As Boolean, iYMFKey_G As Integer
    Public qPBVD_G As Boolean, iPBVDKey_G As Integer, iPBVD_AG As Integer(,)
    Public qRSVD_G As Boolean, iRSVDKey_G As Integer, iRSVD_AG As Integer(,)
    Public qPDVD_G As Boolean, iPDVDKey_G As Integer, iPDVD_AG As Integer(,)
    Public qPRVD_G As Boolean, iPRVDKey_G As Integer, iPRVD_AG As Integer(,)
    Public qRVVD_G As Boolean, iRVVDKey_G As Integer, iRVVD_AG As Integer(,)
    ''' <summary>
    ''' EQUIL uses a one-dimensional descriptor, unlike the depth tables around it.
    ''' </summary>
    Public qEQUIL_G As Boolean, iEQUILKey_G As Integer, iEQUIL_AG As Integer()
    Public qAPIVD_G As Boolean, iAPIVDKey_G As Integer, iAPIVD_AG As Integer(,)
    ''' <summary>
    ''' DRSDT keeps both numeric and string forms of its values.
    ''' </summary>
    Public qDRSDT_G As Boolean
    Public DRSDT_G As Single()
    Public zDRSDT_G As String()
#End Region

#Region "//============== Well data =============="
    ''' <summary>
    ''' Each well record has 27 fields, indexed 1 to 27 by the IS_Well*_CG constants, along the
    ''' first axis of vWellData_AG.
    ''' </summary>
    Public Const nWellData_CG As Integer = 27
    Public vWellData_AG As Object(,)
    Public Const IS_WellName_CG As Integer = 1
    Public Const IS_WellType_CG As Integer = 2
    Public Const IS_WellLgrName_CG As Integer = 3
    Public Const IS_WellIHeel_CG As Integer = 4
    Public Const IS_WellJHeel_CG As Integer = 5
    Public Const IS_WellGroup_CG As Integer = 6
    Public Const IS_WellDatDep_CG As Integer = 7
    Public Const IS_WellPhase_CG As Integer = 8
    Public Const IS_WellDrRad_CG As Integer = 9
    Public Const IS_WellInFlEq_CG As Integer = 10
    Public Const IS_WellAutoShut_CG As Integer = 11
    Public Const IS_WellXFlow_CG As Integer = 12
    Public Const IS_WellPrsTab_CG As Integer = 13
    Public Const IS_WellDensCalc_CG As Integer = 14
    Public Const IS_WellFipReg_CG As Integer = 15
    Public Const IS_WellOutSts_CG As Integer = 16
    Public Const IS_WellUpdSts_CG As Integer = 17
    Public Const IS_WellDevTyp_CG As Integer = 18
    Public Const IS_WellOSFlag_CG As Integer = 19
    Public Const IS_WellnPerfs_CG As Integer = 20
    Public Const IS_WellOperate_CG As Integer = 21
    Public Const IS_WellAliasName_CG As Integer = 22
    Public Const IS_WellFlowTable_CG As Integer = 23
    Public Const IS_WellAliasType_CG As Integer = 24
    Public Const IS_WellActiveType_CG As Integer = 25
    Public Const IS_WellPerfOrder_CG As Integer = 26
    Public Const IS_WellCtrlMode_CG As Integer = 27
    ''' <summary>
    ''' Well count, plus perforation flags.
    ''' </summary>
    Public nWellNames_G As Integer
    Public qPerfs_G As Boolean
    Public qPerfDualPor As Boolean

    ''' <summary>
    ''' Each perforation record has 22 fields, indexed 1 to 22 by the IS_WellPerf*_CG constants. The
    ''' table is three-dimensional.
    ''' </summary>
    Public Const nWellPerfData_CG As Integer = 22
    Public vWellPerfData_AG As Object(,,)
    Public Const IS_WellPerfILocs_CG As Integer = 1
    Public Const IS_WellPerfJLocs_CG As Integer = 2
    Public Const IS_WellPerfKLocs_CG As Integer = 3
    Public Const IS_WellPerfStats_CG As Integer = 4
    Public Const IS_WellPerfSetNo_CG As Integer = 5
    Public Const IS_WellPerfTrans_CG As Integer = 6
    Public Const IS_WellPerfBDiam_CG As Integer = 7
    Public Const IS_WellPerfEffKh_CG As Integer = 8
    Public Const IS_WellPerfSkinF_CG As Integer = 9
    Public Const IS_WellPerfDFact_CG As Integer = 10
    Public Const IS_WellPerfDirPn_CG As Integer = 11
    Public Const IS_WellPerfImbNo_CG As Integer = 12
    Public Const IS_WellPerfLine1_CG As Integer = 13
    Public Const IS_WellPerfLine2_CG As Integer = 14
    Public Const IS_WellPerfLine3_CG As Integer = 15
    Public Const IS_WellPerfILGRLoc_CG As Integer = 16
    Public Const IS_WellPerfJLGRLoc_CG As Integer = 17
    Public Const IS_WellPerfKLGRLoc_CG As Integer = 18
    Public Const IS_WellPerfERadius_CG As Integer = 19
    Public Const IS_WellPerfWELPI_CG As Integer = 20
    Public Const IS_WellKRPerf_CG As Integer = 21
    Public Const IS_WellPerfDUALP_CG As Integer = 22
    ''' <summary>
    ''' Boolean array kept beside the perforation table.
    ''' </summary>
    Public qWellPerfSupportWarning_AG As Boolean()

    ''' <summary>
    ''' Well-target list, with its size and count.
    ''' </summary>
    Public mWellTargList_G, nWellTargList_G As Integer
    Public zWellTargList_AG As String(,)
#End Region

#Region "//============== Group data =============="
    ''' <summary>
    ''' Group table whose field axis is addressed by the IS_Group*_CG constants. Group names,
    ''' constraint types and guides are kept in separate string lists.
    ''' </summary>
    Public vGroupData_AG As Object(,)
    Public Const nGroupData_CG As Integer = 20
    Public nGroups_G As Integer
    Public Const IS_GroupName_CG As Integer = 1
    Public Const IS_GroupType_CG As Integer = 2
    Public Const IS_GroupGasCons_CG As Integer = 3
    Public Const IS_GroupGasSale_CG As Integer = 4
    Public Const IS_GroupGather_CG As Integer = 5
    Public Const IS_GroupDefined_CG As Integer = 6
    Public Const IS_GroupCtlMode_CG As Integer = 7
    Public Const IS_GroupInjType_CG As Integer = 8
    Public Const IS_GroupOilRate_CG As Integer = 9
    Public Const IS_GroupWatRate_CG As Integer = 10
    Public Const IS_GroupGasRate_CG As Integer = 11
    Public Const IS_GroupLiqRate_CG As Integer = 12
    Public Const IS_GroupVolRate_CG As Integer = 13
    Public Const IS_GroupOilEcon_CG As Integer = 14
    Public Const IS_GroupCutEcon_CG As Integer = 15
    Public Const IS_GroupGasEcon_CG As Integer = 16
    Public Const IS_GroupTypeIndex_CG As Integer = 17
    Public mWellGroupList_G, nWellGroupList_G As Integer
    Public zWellGroupList_AG As String(,)
    Public mGroupNames_G, nGroupNames_G As Integer
    Public zGroupNames_AG As String()
    Public zGroupConsTyp_AG As String()
    Public zGroupConsGde_AG As String()
#End Region

#Region "//============== Monitor, lumps, separators =============="
    ''' <summary>
    ''' Monitor table with three dimensions. Its three types (max, min, penalty) and five conditions
    ''' are both numbered from 1, and -1 marks an unrecognised value.
    ''' </summary>
    Public zMonitor_AG As String(,,)
    Public Const nMonitorType_CG As Integer = 3
    Public Const IS_MONITORMAX_CG As Integer = 1
    Public Const IS_MONITORMIN_CG As Integer = 2
    Public Const IS_MONITORPENALTY_CG As Integer = 3
    Public Const IS_MONITORUNKNOWN_CG As Integer = -1
    Public Const IS_MONITOROILRATE_CG As Integer = 1
    Public Const IS_MONITORGASRATE_CG As Integer = 2
    Public Const IS_MONITORWATERCUT_CG As Integer = 3
    Public Const IS_MONITORGOR_CG As Integer = 4
    Public Const IS_MONITORWGR_CG As Integer = 5
    Public Const nMonitorCond_CG As Integer = 5

    Public zWellLump_AG As String(,)
    Public nCompletion As Integer
    ''' <summary>
    ''' Six well-lump fields, matching the IS_WELLLUMP*_CG constants 1 to 6 in the section-variable
    ''' part of this module.
    ''' </summary>
    Public Const nWellLump_CG As Integer = 6
    Public zSeparator_AG As String(,)
    Public nSeparator As Integer
    ''' <summary>
    ''' Twelve separator fields, matching IS_SEPNAME_CG to IS_NGLPRES_CG (1 to 12).
    ''' </summary>
    Public Const nSeparator_CG As Integer = 12
    Public zCOMPORD_AG As String(,)
    Public nCOMPORD As Integer
    ''' <summary>
    ''' Three COMPORD fields, matching IS_DATE_CG, IS_NAME_CG and IS_ORDERING_CG.
    ''' </summary>
    Public Const nCOMPORD_CG As Integer = 3
    Public zTURBULACE_AG As String(,)
    Public nTURBULACE As Integer
    ''' <summary>
    ''' Three turbulence fields. IS_TURBULACE_CG is 3, the same index as IS_ORDERING_CG.
    ''' </summary>
    Public Const nTURBULACE_CG As Integer = 3
#End Region

#Region "//============== Operating constraints =============="
    ''' <summary>
    ''' Operating-constraint storage: a three-dimensional table plus per-well, type and temporary
    ''' tables, and the target, alter, open, efficiency and WPIMULT lists.
    ''' </summary>
    Public zOperate_AG As String(,,)
    Public zOperateWell_AG As String()
    Public zOperateType_AG As String(,)
    Public zOperateTemp_AG As String(,)
    Public qOperateWell_AG As Boolean()
    Public zTarget_AG As String()
    Public zWellTarget_AG As String(,)
    Public zAlter_AG As String()
    Public zOpen_AG As String()
    Public zTargetOpen_AG As String()
    Public zWellEff_AG As String()
    Public zWPIMULT_AG As String()
    Public zSeparatorWell_AG As String(,)
    ''' <summary>
    ''' Size and counts for the operating lists above.
    ''' </summary>
    Public mOperate_G, nOperate_G, nTarget_G, nWellTarget_G, nAlter_G As Integer
    Public nOpen_G, nTargetOpen_G, nWellEff_G, nWPIMULT_G As Integer
    ''' <summary>
    ''' Five operate types and twelve conditions, numbered from 1, with -1 for an unrecognised
    ''' entry.
    ''' </summary>
    Public Const nOperateType_CG As Integer = 5
    Public Const IS_OPERATEMAX_CG As Integer = 1
    Public Const IS_OPERATEMIN_CG As Integer = 2
    Public Const IS_OPERATEPENALTY_CG As Integer = 3
    Public Const IS_OPERATEPRIMARY_CG As Integer = 4
    Public Const IS_OPERATEHIST_CG As Integer = 5
    Public Const IS_OPERATEUNKNOWN_CG As Integer = -1
    Public Const IS_OPERATEOILRATE_CG As Integer = 1
    Public Const IS_OPERATEGASRATE_CG As Integer = 2
    Public Const IS_OPERATEWATERRATE_CG As Integer = 3
    Public Const IS_OPERATELIQUIDRATE_CG As Integer = 4
    Public Const IS_OPERATETHP_CG As Integer = 5
    Public Const IS_OPERATEBHP_CG As Integer = 6
    Public Const IS_OPERATEBHF_CG As Integer = 7
    Public Const IS_OPERATEGOR_CG As Integer = 8
    Public Const IS_OPERATEWOR_CG As Integer = 9
    Public Const IS_OPERATEWGR_CG As Integer = 10
    Public Const IS_OPERATERSV_CG As Integer = 11
    Public Const IS_OPERATERSVOFF_CG As Integer = 12
    Public Const nOperateCond_CG As Integer = 12

    ''' <summary>
    ''' Well name list with parallel integers and its count.
    ''' </summary>
    Public zWellList_AG As String()
    Public iWellList_AG As Integer()
    Public nWellList_G As Integer
    Public qNewPerf_G As Boolean
    Public nWDFAC_G As Integer
    ''' <summary>
    ''' WDFAC entries as a string table, counted by nWDFAC_G.
    ''' </summary>
    Public zWDFAC_G As String(,)
    Public qWDFAC_G As Boolean
    ''' <summary>
    ''' History-control override flag and mode string.
    ''' </summary>
    Public qWHISTCTLOverride_G As Boolean
    Public zWHISTCTLMode_G As String
#End Region


    Public dCurrSimulTime_G As Double
#Region "//=======$ Keywords that has independent arguments with different DIM$============"
    '// All Keywords that share same DimensionSize

#Region " ----------- PROD/INJ TABLES DEFN VARIABLES -----------------"
#Region "  --------------- SCONNECT - Segmented wells"
#End Region

    '///============= End ===========================
#End Region '// ============ End: Recording Variables ==================              

#End Region
#End Region

    ''' <summary>
    ''' Global Boolean flag.
    ''' </summary>
    Public qImplicit_G As Boolean

#Region "//       -------------Sections for writing outputuncontrolled keywords -------------"
    ''' <summary>
    ''' Zero-based box fields: I, J and K lower and upper bounds at 0 to 5, then the NX, NY and NZ
    ''' sizes at 6 to 8. Unlike most IS_* constants here, they start at 0.
    ''' </summary>
    Public Const IS_IL_CG As Integer = 0
    Public Const IS_IU_CG As Integer = 1
    Public Const IS_JL_CG As Integer = 2
    Public Const IS_JU_CG As Integer = 3
    Public Const IS_KL_CG As Integer = 4
    Public Const IS_KU_CG As Integer = 5
    Public Const IS_NX_CG As Integer = 6
    Public Const IS_NY_CG As Integer = 7
    Public Const IS_NZ_CG As Integer = 8

    Public IsSect_G As Integer
#End Region

#Region "//==================== Recording the GRID TRANSLATOR VARIABLES =========================="
    '/Warnings  returned to file warning.txt.
#End Region

    ''' <summary>
    ''' Fixed IMEX keyword text.
    ''' </summary>
    Public Const zKDirImexKey_CG As String = "*KDIR *DOWN"
    '//==================== WARNING MESSAGES =============

    Public Const BarsTokPa_CG As Double = 100.0
    ''' <summary>
    ''' Unit factors: bars times 100 gives kPa, so 2 bar is 200 kPa. One standard atmosphere is
    ''' 101.325 kPa, one MSCF is 1000 SCF, and one reservoir barrel is 5.614583 cubic feet.
    ''' </summary>
    Public Const AtmToKPa_CG As Double = 101.325
    Public Const MSCFToSCF_CG As Double = 1000
    Public Const RBToft3_CG As Double = (5.614583)

    '//-- Maximum number of data blocks from sections of Eclipse to Chemax.

    Public qTITLE_G As Boolean
    Public nUnTransKeyWords_G As Integer
    Public mUnTransKeyWords_G As Integer
    ''' <summary>
    ''' Tags for classifying untranslated keywords.
    ''' </summary>
    Public Const zUnTransUNKNOWN_CG As String = "UNKNOWN"
    Public Const zUnTransNULL_CG As String = "NULL"
    Public Const zUnTransWARNING_CG As String = "WARNING"
    ''' <summary>
    ''' Three rows per untranslated keyword. The count and the 100-column size are set by
    ''' InitialiseEclipseGlobals.
    ''' </summary>
    Public zUnTransKeyWords_AG As String(,)

    Public zDebugList As String()
    ''' <summary>
    ''' InitialiseEclipseGlobals sets this to 2, not 0, while nModelInfo_G restarts at 0.
    ''' </summary>
    Public nDebugMessage_G As Integer
    Public zModelInfo As String()
    Public nModelInfo_G As Integer
End Module
