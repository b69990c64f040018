''' <summary>
''' Module-level state shared across the importer. Every array declared here is Nothing until it is
''' sized with ReDim.
''' </summary>
Module EclipseDictionaryGlobals
  'This is used for the loaded ClData in ECLipseIO module

  Public Number_KeyWords_G As Integer ' Total number of keywords found in all loaded clData
  Public nKeyWords_G As Integer       ' Total number of keywords found, including arrays
  Public Number_Lines_G As Integer    ' Total number of lines in loaded Eclipse Data
  Public nEclipse_G As Integer        ' Total number of valid lines of eclipse data
  Public Const LineInc_CG As Integer = 10000   ' Line increment on zECL array
  Public Const KeyInc_CG As Integer = 1000    ' Keyword increment on line data

  '---Structure for the coord array. Probably not necessary because it can be calculated from x grid, y grid,
  'z grid, and offset.
  Public Structure COORD
    Dim iXL As Integer
    Dim iXU As Integer
    Dim jYL As Integer
    Dim jYU As Integer
    Dim kZL As Integer
    Dim kZU As Integer
    Dim OffX As Double
    Dim OffY As Double
    Dim OffZ As Double

  End Structure

  ''' <summary>
  ''' Each n/m pair below holds a current index and the upper bound of its array, so n must stay
  ''' within m before it is used as an index.
  ''' </summary>
  Public tCOORD_AG() As COORD                 ' Create array of COORD type
  Public nCOORD_G As Integer                  ' Current valid index of COORD array
  Public mCOORD_G As Integer                  ' Maximum possible index of COORD array

  'The following structure used to store the corner point data
  Public Structure CORNERDATA
    Dim sCoords() As Double
    Dim sCorner() As Single
    Dim Nx As Integer
    Dim Ny As Integer
    Dim Nz As Integer
    Dim nCoords As Integer
    Dim nCorner As Integer
    Dim nRes As Integer
    Dim nCount As Integer
    Dim iCorner As Integer
    Dim zGrid As String
    Dim qCorner As Boolean
  End Structure

  Public tCORNERDATA_AG() As CORNERDATA       ' Create array of CORNERDATA type
  Public nCorner_G As Integer                 ' Current valid index of CORNERDATA array
  Public mCorner_G As Integer                 ' Maximum possible index of CORNERDATA array

  Public Structure COORDSYS
    Dim ICSYS(,) As Integer
    Dim ZCSYS() As String
    Dim ZCTRC() As String
    ''' <summary>
    ''' ReDim without Preserve drops any existing contents. It leaves each array with one element
    ''' (index 0, or 0,0 for ICSYS), so the fields are no longer Nothing.
    ''' </summary>
    Sub Initialize()
      ReDim ICSYS(0, 0)
      ReDim ZCSYS(0)
      ReDim ZCTRC(0)

    End Sub
  End Structure

  ''' <summary>
  ''' Because this is a Structure, its array fields stay Nothing until Initialize is called.
  ''' </summary>
  Public tCOORDSYS As COORDSYS

  ''The Array data is stored in these structures, which are similar to COORD corner point data
  Public Structure ARRAYDATA
    Dim qData As Boolean
    Dim nArray As Integer
    Dim sArray() As Single
    Dim zArray As String
    Dim iType As Integer
    Dim iKeyPos As Integer
    Dim iPos As Integer
    Dim zGrid As String
    ''' <summary>
    ''' Resets to the empty state with type code 1001 (single precision). sArray is left with one
    ''' element at index 0 even though nArray is 0.
    ''' </summary>
    Sub Initialize()
      iType = IS_SINGLEARRAY_CG
      nArray = 0
      iKeyPos = 0
      iPos = 0
      qData = False
      zArray = ""
      zGrid = ""
      ReDim sArray(0)

    End Sub

  End Structure

  Public mvar_iRes As Integer

  Public tArrayData_AG() As ARRAYDATA       ' Create array of ARRAYDATA structure
  Public nArrayData_G As Integer                 ' Current valid index of ARRAYDATA array
  Public mArrayData_G As Integer                 ' Maximum possible index of ARRAYDATA array

  Public Structure EGRIDARRAYDATA
    Dim qData As Boolean
    Dim nArray As Integer
    Dim sArray() As Single
    Dim zArray As String
    ''' <summary>
    ''' This type is held as text, unlike the integer IS_*ARRAY_CG codes in ARRAYDATA.iType.
    ''' </summary>
    Dim iType As String
    Sub Initialize()
      nArray = 0
      qData = False
      zArray = ""
      iType = ""
      ReDim sArray(0)

    End Sub

  End Structure

  Public tEGRIDArrayData_AG() As EGRIDARRAYDATA       ' Create array of EGRIDARRAYDATA structure
  Public nEGRIDArrayData_G As Integer                 ' Current valid index of EGRIDARRAYDATA array
  Public mEGRIDArrayData_G As Integer                 ' Maximum possible index of EGRIDARRAYDATA array

  Public Const nEGRIDItems_CG As Integer = 2
  Public nEGRIDChar As Integer                 ' Current valid index of tEGRIDChar array
  Public tEGRIDChar(,) As String

  'The following structure used to store API, API Groupd, Pressure, Relationship for wells with VFPs
  Public Structure APIGROUP
    Dim iStartTable As Integer  ' starting VFP table
    Dim iEndTable As Integer    ' Ending VFP table for the group
    Dim nTables As Integer      ' Number of tables in the range
    Dim API_Renamed() As Single ' Defined API for each group
    Dim OilDensity() As Single   ' Defined Oil Density for each group
    ''' <summary>
    ''' Only the two per-group arrays are reset, each to one element. The table range and nTables
    ''' keep their values.
    ''' </summary>
    Sub Initialize()
      ReDim API_Renamed(0)
      ReDim OilDensity(0)
    End Sub
  End Structure

  Public Structure VFPINFOR
    Dim nVFP As Integer         'defined VFP well number
    Dim VFPLength As Integer    ' number of rows of the VFP table
    Dim sVFP() As String        ' VFP Table
    Sub Initialize()
      nVFP = 0
      VFPLength = 0
      ReDim sVFP(0)
    End Sub
  End Structure

  Public Structure API
    Dim iPVTMap() As Integer
    Dim iPVTType() As Integer
    Dim nTables As Integer
  End Structure

  ' This structure stores VFPTABLE Data
  Public VFPTABLE() As VFPINFOR
  Public nVFPTABLE_G As Integer                 ' Current valid index of VFP array
  Public VFPINDEXMAP(,) As String         ' Location of VFP tables in Eclipse File
  Public nVFPTABLE As Integer

  'This structure stores a well name to the group lift table data
  Public Structure WLISTINFOR
    Dim nWLISTwells As Integer     'Number of wells assigned to a Well_List table
    Dim Listname As String         ' Name of the WECON keyword
    Dim sWell() As String          ' Array of well names
  End Structure
  Public WELIST() As WLISTINFOR

  Public nWLIST As Integer      ' Current valid index of Welist array
  'End Lift Table Well assignment structure


  '=========================================================
  '------------Building the dictionary--------------------
  'new indexing system: integer section + string keyword = integer keywords
  Public Const IS_SectionIndex_CG As Integer = 1
  ''' <summary>
  ''' Item indices start at 1. nKeyItems_CG is 5, one more than the last named index of 4.
  ''' </summary>
  Public Const IS_zEclipse_CG As Integer = 2
  Public Const IS_zKeyWords_CG As Integer = 3
  Public Const IS_nKeyArgs_CG As Integer = 4
  Public Const nKeyItems_CG As Integer = 5
  Public iKeyWords_AG(,) As Integer
  Public iCornerKeys_AG(,) As Integer

  Public iSection_G As Integer
  Public nKeyArgs_G As Integer


  '----- Globals shared with ProcessX Dictionary----
  Public Const IS_ECLRunspec_CG As Integer = 1
  ''' <summary>
  ''' Section codes run from 1 to 9 without gaps, and nECLSections_CG equals the last code. Adding a
  ''' section needs both a new code and a new count. IS_NotSection_CG = 0 stays outside this range.
  ''' </summary>
  Public Const IS_ECLGrid_CG As Integer = 2
  Public Const IS_ECLEdit_CG As Integer = 3
  Public Const IS_ECLProps_CG As Integer = 4
  Public Const IS_ECLRegions_CG As Integer = 5
  Public Const IS_ECLSolution_CG As Integer = 6
  Public Const IS_ECLSummary_CG As Integer = 7
  Public Const IS_ECLSchedule_CG As Integer = 8
  Public Const IS_ECLOptimize_CG As Integer = 9
  Public Const nECLSections_CG As Integer = 9
  Public zECLSections_AG() As String


  'New dictionary globals and constants
  Public Const IS_SectionStart_CG As Integer = 1
  ''' <summary>
  ''' Section item indices run from 1 to 4, and nSectionItems_CG equals the last one.
  ''' </summary>
  Public Const IS_SectionEnd_CG As Integer = 2
  Public Const IS_SectionKeyStart_CG As Integer = 3
  Public Const IS_SectionKeyEnd_CG As Integer = 4
  Public Const nSectionItems_CG As Integer = 4
  Public iSections_AG(,) As Integer

  'ECLIPSE dictionary
  Public zEclipse_AG() As String
  Public zKeyWords_AG() As String
  Public qEclipse_AG() As Boolean
  Public qKeyWords_AG() As Boolean

  '---Dictionary for ProcessPROPS-----------
  ' Read in list of Eclipse keywords and put into arrays

  Public Const IS_DictKeyWord_CG As Integer = 1
  Public Const IS_DictSection_CG As Integer = 2
  Public Const IS_DictProgram_CG As Integer = 3
  Public Const IS_DictType_CG As Integer = 4
  Public Const NumDictionary_CG As Integer = 4
  ''' <summary>
  ''' Plain keyword codes are 1 and 2. Array codes 1000 to 1002 lie between IS_ARRAYKEY_CG and
  ''' IS_ARRAYEND_CG. IS_ARRAYKEY_CG and IS_LONGARRAY_CG share the value 1000.
  ''' </summary>
  Public Const IS_KEYWORD_CG As Integer = 1
  Public Const IS_TABLEKEY_CG As Integer = 2
  Public Const IS_ARRAYKEY_CG As Integer = 1000
  Public Const IS_LONGARRAY_CG As Integer = 1000
  Public Const IS_SINGLEARRAY_CG As Integer = 1001
  Public Const IS_DOUBLEARRAY_CG As Integer = 1002
  Public Const IS_ARRAYEND_CG As Integer = 1010

  '------Dictionary Keywords -------------------------------
  Public NumKeyWords_G As Integer
  Public MaxKeyWords_G As Integer
  Public zDictionary_AG(,) As String
  Public iAlpha_AG(,) As Integer
  '--------------------------------------------------------
  '------------------------------------------------------------------------------
  '-----------------------------------------
  Public Const zECLBACKSLASH_CG As String = " /"
  Public Const IS_NotSection_CG As Integer = 0

End Module
