Imports System.IO
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Security.Permissions

Partial Module Ecl2ImexGlobals

#Region "//======== VARIABLES FOR *EGRID: Variables describing the grid (Section: GRID Keywords) ========"
    ''' <summary>
    ''' Initialisers in this file run once, when the module is first used, and not on each run. Only
    ''' the members that the Initialise routines assign are reset between runs.
    ''' </summary>
    Public QEGRID_AG As Boolean = False
    ''' <summary>
    ''' Starts empty, but InitialiseEclipseGlobals sets it to METRIC at the start of each run.
    ''' </summary>
    Public zUnits_G As String = ""                      '//D Measurement Units for the Model (CG_METRIC, CG_FIELD, CG_LAB)
#End Region
#Region "//======== VARIABLES FOR *EGRID: Variables describing the grid (Section: RUNSPEC Keywords) ========"
    ''' <summary>
    ''' A bound of (2) gives three elements, 0 to 2. InitialiseEclipseGlobals fills them with
    ''' default day, month text and year.
    ''' </summary>
    Public zDate_AG(2) As String
    ''' <summary>
    ''' Three slots, 0 to 2, all cleared by InitialiseEclipseGlobals.
    ''' </summary>
    Public QPHASE_AG(2) As Boolean
    Public iPHASE_AG(2) As Integer
#End Region
#Region "//======== VARIABLES FOR Grid G Section======"
    Public zDXGrid_G As String = ""
    Public zDYGrid_G As String = ""                     '//D Grid File for Grid
    Public zDZGrid_G As String = ""
    Public zPERMXGrid_G As String = ""
    Public zPERMYGrid_G As String = ""
    Public zPERMZGrid_G As String = ""
    Public zMAPUNITS_G As String = ""
    Public zGRIDUNIT_G As String = ""

    Public zPOROGrid_G As String = ""           ' Grid File for Porosity
    Public zNTGGrid_G As String = ""
    Public zDZNETGrid_G As String = ""
    Public zTOPSGrid_G As String = ""
    Public zMIDSGrid_G As String = ""

    Public zMULTXGrid_G As String = ""          '//D Grid File for Multipliers
    Public zMULTYGrid_G As String = ""
    Public zMULTZGrid_G As String = ""
    Public zMULTXmGrid_G As String = ""          '//D Grid File for Multipliers
    Public zMULTYmGrid_G As String = ""
    Public zMULTZmGrid_G As String = ""

    Public zHMMULTXGrid_G As String = ""          '//D Grid File for Multipliers
    Public zHMMULTYGrid_G As String = ""
    Public zHMMULTZGrid_G As String = ""

    Public zACTNUMGrid_G As String = ""
    Public qGRAVDR As Boolean = False
    Public zMULTNUMGrid_G As String = ""        '//D Grid File for Multipliers
    Public zTRANXGrid_G As String = ""          '//D Grid File for Transimissability
    Public zTRANXmGrid_G As String = ""         '//D Grid File for Transimissability
    Public zTRANYGrid_G As String = ""
    Public zTRANYmGrid_G As String = ""
    Public zTRANZGrid_G As String = ""
    Public zTRANZmGrid_G As String = ""

    Public nPORV_G As Integer = 0               ' //D number of grids with Porv or porosity keywords
    Public nTRANXYZ_G As Integer = 0             ' //D number of grids with coordinates or Tran keywords

    Public MINPVcont As Double = 0.000001       ' /MINPV constant value:

#End Region
#Region "//======================== GRID Noncorner Translator Vars =============================="
    ' /GRID NON CORNER
    Public PinchThickness As Double = 0.001     '/The minimum pinch thickness in feet, meters, or selected lab units.
    Public MaxGap As Double = -9999         '/The thickness to which a wedged pinch out is thinned(feet, meters, or selected lab units.)
#End Region


#Region " Variables for SYVOLIA KEYWORDS "

    Public iMULTREGPPos As Integer = 0
    Public iMULTREGPPos_E As Integer = 0
    ''' <summary>
    ''' Each array holds one element, at (0, 0, 0), until it is reallocated.
    ''' </summary>
    Public sArrMULTREGP(0, 0, 0), sArrMULTREGP_E(0, 0, 0) As Single
    Public zGrid_G As String = ""
    Public qCoasen_G As Boolean = False

    '// -------------------------------------------------
    '// Section data: *ROCKTYPE
    '// --------------------------------------------------
    Public ZROPTM_G As String = ""                               '/Krock
    Public ZROPTP_G As String = ""   '/:  rock type number assigned vertical translation
    Public ZROPTT_G As String = ""
#End Region
#Region "//=========== END: Section data: *ROCKTYPE  ======================"
    '// -------------------------------------------------
    '// Section data: *MODEL (applies to both)
    '// --------------------------------------------------
#Region "//=========== Section data: *MODEL  ======================"

#End Region
#Region "//=========== END: Section data: *MODEL   ======================"

    '=  =================== Section data: *RUN - Run Section  ======================
    '// -------------------------------------------------
    '// Section data: *RUN
    '// --------------------------------------------------
#Region "//=========== Section data: *RUN - Run Section  ======================"

#End Region
    '  =================== Section data: *RUN  ======================

    '// -------------------------------------------------
    '// Section data: ROCKFLUID
    '// --------------------------------------------------
#Region "//=========== Section data: *ROCKFLUID   ======================"

#End Region '///  =================== Section data: *RUN  ======================
    '// -------------------------------------------------
    '// Section data: INITIAL Condition
    '// --------------------------------------------------
#Region "//=========== Section data: *INITIAL   ======================"

#End Region
#Region "//=========== Section data: *NUMERICAL    ======================"
    '// -------------------------------------------------
    '// Section data:  *RUN  *NUMERICAL
    '// --------------------------------------------------


#End Region

#End Region
#End Region
#Region "//=========== Section data: *IO     ======================"
#End Region

    '///////////////////////////////// Grid Globals //////////////////////////////////////////////////////////////////

    ' //Global for procedure readcorn.
    Public zRelPermModel_G As String = ""               '//  
    Public zRSGrid_G As String = ""
    Public zRefDepth_G As String = ""
    Public nDRSDT As Single = 0
    Public qCOMPRP As Boolean = False
#Region "//=========== END: Section data: *          ======================"
#End Region

#Region "---- Priority ----"
    Public qPriority As Boolean
    ''' <summary>
    ''' A bound of (8) gives nine elements, 0 to 8.
    ''' </summary>
    Public zPriority_AG(8) As String
#End Region

#Region "Dimension for *Flow table and Well tagert"
    ''' <summary>
    ''' Unlike the other IS_ positions, these are variables rather than constants, so any code can
    ''' change them and shift every lookup that uses them.
    ''' </summary>
    Public IS_WELLLUMPNAME_CG As Integer = 1
    Public IS_WELLLUMPILOC_CG As Integer = 2
    Public IS_WELLLUMPJLOC_CG As Integer = 3
    Public IS_WELLLUMPKULOC_CG As Integer = 4
    Public IS_WELLLUMPKLLOC_CG As Integer = 5
    Public IS_WELLLUMPNUM_CG As Integer = 6

    Public IS_SEPNAME_CG As Integer = 1
    Public IS_SEPGROUP_CG As Integer = 2
    Public IS_STAGE_CG As Integer = 3
    Public IS_SEPTEMP_CG As Integer = 4
    Public IS_SEPPRES_CG As Integer = 5
    Public IS_LIQOUT_CG As Integer = 6
    Public IS_GASOUT_CG As Integer = 7
    Public IS_KVAL_CG As Integer = 8
    Public IS_GASPLANT_CG As Integer = 9
    Public IS_EOS_CG As Integer = 10
    Public IS_NGLTEMP_CG As Integer = 11
    Public IS_NGLPRES_CG As Integer = 12

    Public IS_DATE_CG As Integer = 1
    Public IS_NAME_CG As Integer = 2
    Public IS_ORDERING_CG As Integer = 3
    ''' <summary>
    ''' Has the same value, 3, as IS_ORDERING_CG and as nTURBULACE_CG.
    ''' </summary>
    Public IS_TURBULACE_CG As Integer = 3     '//G Promote turbulent flow after a certain rate is reached.

    ' /Global variables for *WPIMULT
    Public nWPIMULTLIST_G As Integer = 0       'The number of wells affected by WPIMULT
    Public WPIMULTLIST As String(,)

    'Wblocks for WCONHIST
    Public zWCONHISTWellList_AG(4, 0) As String
    ''' <summary>
    ''' The list array is declared (4, 0): five rows and a single column.
    ''' </summary>
    Public nWCONHISTWellList_G As Integer
    '//Wblocks for WCONINJH
    Public zWCONINJHWellList_AG(4, 0) As String
    Public nWCONINJHWellList_G As Integer
    'W Blocks for WELLWAG
    Public zWELLWAGList_AG(4, 0) As String
    Public nWELLWAGList_G As Integer

    'Global for COMPDAT keyword
    Public qCOMPDATNEW As Boolean = True
    Public nCOMPDAT As Integer = 0

    'Global for WPIMULT keywords
    Public qNewWPIMULT As Boolean = True
    Public nNewWPIMULT As Integer = 0

    'Global for TRANV keywords
    Public qNewTRANV As Boolean = True
    Public nNewTRANV As Integer = 0


    ''NG NEW WELLS
    Public zWellListOutput As String = ""

    Public zGasLiftValue As String = ""
    Public qGLIFTRATE As Boolean = False
    Public qGLIFTGLR As Boolean = False
    Public Sendbackfolder As String = ""
    Public Sendbacktxt As String = ""
    Public Sendbackdbg As String = ""
    Public Sendbackkey As String = ""
    Public emailfrom As String = ""
    Public zLgrName_AG As String = ""
    Public qBHPDEPTH_G As Boolean = True
    ''' <summary>
    ''' A bound of (5) gives six elements.
    ''' </summary>
    Public SendbackPing(5) As String
#End Region

#Region "Well Lift Injection and GSALES(YFLARED) gas sales "
    Public qWELLWAG As Boolean
#End Region
#Region "///Global variables for Keyword CIJK,CIJKT,KVWMULT,KVWMULTT,KLVMULT "
    'Global variables that are shared betweent the CIJK keyword and the CIJKT keyword
    '/Global for GRIDFILE.
#End Region

#Region "-----------------Recommended values in sector paper --------------------"

#End Region

#Region "Dimension for *Flow table and Well tagert"
    ''' <summary>
    ''' Target positions are 0-based. nTargetIndex_CG is 3, while IS_VFPTABLENUMBER_CG is 4.
    ''' </summary>
    Public Const IS_TARGETNAME_CG As Integer = 0
    Public Const IS_TARGETOPENSHUT_CG As Integer = 1
    Public Const IS_TARGETMODE_CG As Integer = 2
    Public Const IS_TARGETVALUE_CG As Integer = 3
    Public Const IS_VFPTABLENUMBER_CG As Integer = 4
    Public Const nTargetIndex_CG As Integer = 3

    ''' <summary>
    ''' 0-based positions. nWellEffIndex_CG is the last index, not the count of two fields.
    ''' </summary>
    Public Const IS_WELLEFFNAME_CG As Integer = 0
    Public Const IS_WELLEFFVALUE_CG As Integer = 1
    Public Const nWellEffIndex_CG As Integer = 1
#End Region

    ''' <summary>
    ''' Rate record positions 1 to 9. IS_MaxProps_CG equals the last position.
    ''' </summary>
    Public Const IS_CURRENTTIME_CG As Long = 1
    Public Const IS_OILRATE_CG As Long = 2
    Public Const IS_WATERRATE_CG As Long = 3
    Public Const IS_GASRATE_CG As Long = 4
    Public Const IS_LIQUIDRATE_CG As Long = 5
    Public Const IS_LIFT_CG As Long = 6
    Public Const IS_BHP_CG As Long = 7
    Public Const IS_WETGAS_CG As Long = 8
    Public Const IS_WEFAC_CG As Long = 9
    Public Const IS_MaxProps_CG As Long = 9
    Public qCheckBox_G As Boolean
    Public qSuccessful As Boolean
    Public qAskAboutWells_G As Boolean
    Public qSortWellArrays_G As Boolean
    Public zWSC_AG(,) As String
End Module
