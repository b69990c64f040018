''' <summary>
''' Keeps the importer's shared grid table and box state while Eclipse-style keywords are parsed.
''' Each grid occupies one column of vGrids_AG, whose 31 rows are addressed by the 1-based indexes
''' from getGridPropertyIndex minus one. getGridIndex finds a column by exact name, and the setters
''' call allocateNewGrid when the name is new. The current BOX limits live in the iboxXL_G..iboxZU_G
''' globals; setCurrentBoxSize logs them with a keyword position into iBoxes_AG, and
''' getCurrentBoxSize later restores the box in force at a given position. Routines report failure
''' by leaving qOK False after logging the error through DataImporterDebug rather than raising it.
''' </summary>
Module recordEclipseKeys

    Public Sub allocateNewGrid(zGrid As String, ByRef iGrid As Integer, ByRef qOK As Boolean)

        qOK = False
        ' Errors jump to Err_Renamed, are logged, and resume at Err_Exit, so qOK stays False and
        ' nothing is raised to the caller; the other routines follow the same pattern.
        On Error GoTo Err_Renamed
        Dim j, i As Integer
        Dim qError As Boolean
        'not enough space, so allocated more space to vGrids_AG
        If nGrids_G + 1 > mGrids_G Then
            mGrids_G = mGrids_G + 5
            ' Preserve keeps existing columns, and it can only resize the last dimension of a
            ' multi-dimensional array, which is why grids are the second index.
            ReDim Preserve vGrids_AG(30, mGrids_G - 1)
            For i = nGrids_G + 1 To mGrids_G
                For j = 1 To 31
                    ' Every row of each new column is reset to Nothing, so a column handed out
                    ' later starts empty.
                    vGrids_AG(j - 1, i - 1) = Nothing
                Next j
            Next i
        End If
        nGrids_G = nGrids_G + 1
        ' The returned index is 1-based; callers subtract one when addressing vGrids_AG.
        iGrid = nGrids_G
        'record present string
        vGrids_AG(0, iGrid - 1) = zGrid
        ' Under getGridPropertyIndex, row 22 is MINPV and row 18 is INRAD, so a new grid starts
        ' with those two defaults.
        vGrids_AG(22, iGrid - 1) = 0.000001
        vGrids_AG(18, iGrid - 1) = 0.1

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in allocateNewGrid", qError)
        Resume Err_Exit

    End Sub

    ''' <summary>
    ''' Stores the limits as given into the current-box globals that getBoxLimits, setOperationBox
    ''' and setCurrentBoxSize read; range checking is left to checkBoxLimits.
    ''' </summary>
    Public Sub setBoxLimits(ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim qerr As Boolean

        iboxXL_G = iL
        iboxXU_G = iU
        iboxYL_G = jL
        iboxYU_G = jU
        iboxZL_G = kL
        iboxZU_G = kU

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in setBoxLimits", qerr)
        Resume Err_Exit
    End Sub

    Public Sub getGridDimensions(zGrid As String, ByRef zType As String, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, ByRef qOK As Boolean)


        qOK = False
        On Error GoTo Err_Renamed
        ' zGrid is passed by value, so uppercasing affects only this lookup, and the comparison
        ' with stored names is then exact.
        zGrid = zGrid.ToUpper
        Dim i As Integer
        Dim qerr As Boolean
        ' With a single grid, that column is returned whatever name is passed.
        If nGrids_G = 1 Then
            i = 1
        Else

            For i = 1 To nGrids_G
                If zGrid = vGrids_AG(0, i - 1) Then
                    Exit For
                End If
            Next
            ' When no name matches, the loop leaves i at nGrids_G + 1 and the routine exits with
            ' qOK False and the outputs untouched; with no grids at all it also exits here.
            If i > nGrids_G Then Exit Sub
        End If

        ' Rows 1 to 3 hold NX, NY and NZ, and row 17 holds TYPE.
        Nx = vGrids_AG(1, i - 1)
        Ny = vGrids_AG(2, i - 1)
        Nz = vGrids_AG(3, i - 1)
        zType = vGrids_AG(17, i - 1)

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in getGridDimensions", qerr)
        Resume Err_Exit

    End Sub

    ''' <summary>
    ''' Returns the 1-based column of an exact, case-sensitive name match, or 0 when absent; callers
    ''' treat values below 1 as not found.
    ''' </summary>
    Public Function getGridIndex(ByRef zGrid As String) As Integer


        On Error GoTo Err_Renamed
        Dim i As Integer
        Dim qFound As Boolean

        qFound = False
        If (nGrids_G > 0) Then

            For i = 1 To nGrids_G
                If (zGrid = vGrids_AG(0, i - 1)) Then
                    qFound = True
                    Exit For
                End If
            Next
        End If


        If (qFound) Then
            ' After Exit For, i still holds the matching position.
            getGridIndex = i
        Else
            getGridIndex = 0
        End If

Err_Exit:
        Exit Function
Err_Renamed:
        Resume Err_Exit

    End Function

    Public Sub setGridDimensions(zGrid As String, zType As String, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim iGrid As Integer
        Dim qerr As Boolean
        ' An unknown name gets a fresh column, so repeating the call with the same name updates
        ' that grid rather than adding a second one.
        iGrid = getGridIndex(zGrid)
        If iGrid < 1 Then
            Call allocateNewGrid(zGrid, iGrid, qerr)

        End If

        vGrids_AG(1, iGrid - 1) = Nx
        vGrids_AG(2, iGrid - 1) = Ny
        vGrids_AG(3, iGrid - 1) = Nz
        ' The derived counts back the NXY and NXYZ properties, e.g. Nx = 10, Ny = 20, Nz = 3
        ' stores 200 and 600.
        vGrids_AG(26, iGrid - 1) = Nx * Ny
        vGrids_AG(27, iGrid - 1) = Nx * Ny * Nz
        vGrids_AG(0, iGrid - 1) = zGrid
        vGrids_AG(17, iGrid - 1) = zType
        ' Row 19 is the OUTRAD slot in getGridPropertyIndex's mapping and is set to the text
        ' Empty.
        vGrids_AG(19, iGrid - 1) = "Empty"

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in setGridDimensions", qerr)
        Resume Err_Exit


    End Sub

    Public Sub setGridParentData(zGrid As String, zParent As String, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim iGrid As Integer
        Dim qerr As Boolean
        ' As in setGridDimensions, a new name is allocated before its parent data is written.
        iGrid = getGridIndex(zGrid)
        If iGrid < 1 Then
            Call allocateNewGrid(zGrid, iGrid, qerr)
        End If

        ' Rows 5 to 10 hold the box inside the parent grid and rows 11 to 13 its inclusive cell
        ' counts NGX, NGY, NGZ, e.g. iL = 3 and iU = 7 give 5.
        vGrids_AG(5, iGrid - 1) = iL
        vGrids_AG(6, iGrid - 1) = iU
        vGrids_AG(7, iGrid - 1) = jL
        vGrids_AG(8, iGrid - 1) = jU
        vGrids_AG(9, iGrid - 1) = kL
        vGrids_AG(10, iGrid - 1) = kU
        vGrids_AG(11, iGrid - 1) = iU - iL + 1
        vGrids_AG(12, iGrid - 1) = jU - jL + 1
        vGrids_AG(13, iGrid - 1) = kU - kL + 1
        vGrids_AG(4, iGrid - 1) = zParent
        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in setGridParentData", qerr)
        Resume Err_Exit

    End Sub

    Public Sub recordEclipseKeysAQUIFERS(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)


        qOK = False
        On Error GoTo Err_Renamed
        Dim i, iAq, iType, iEnd, iStart, nfrac As Integer
        Dim iLine As Integer
        Dim iCount(0, 0) As Integer
        Dim qTable, qerror As Boolean
        'save key positions for Table parsing
        If zKey = "AQUANCON" Then
            ' AQUANCON, AQUCT, AQUFET and AQUFETP only have their positions appended through
            ' UpdateKeywordCount for later table parsing.
            Call UpdateKeywordCount(iPos, qAQUANCON_G, nAQUANCON_G, iAQUANCON_AG, qerror)
        ElseIf zKey = "AQUCT" Then
            Call UpdateKeywordCount(iPos, qAQUCT_G, nAQUCT_G, iAQUCT_AG, qerror)
        ElseIf zKey = "AQUFET" Then
            Call UpdateKeywordCount(iPos, qAQUFET_G, nAQUFET_G, iAQUFET_AG, qerror)

        ElseIf zKey = "AQUFETP" Then
            Call UpdateKeywordCount(iPos, qAQUFETP_G, nAQUFETP_G, iAQUFETP_AG, qerror)
        ElseIf zKey = "AQUTAB" Then
            'there are 3 inputs for inflow Tables; age,influx vs age(pressure) and influx vs age(pressure2)
            iAq = NIFTBL_G
            ' ReDim without Preserve discards any earlier AQUTAB pointers and makes seven rows for
            ' each of NIFTBL_G columns.
            ReDim iAQUTAB_AG(6, iAq - 1)
            qAQUTAB_G = True
            iAQUTABKey_G = iPos
            iType = 1
            ' The loop starts at 2, passing table number i - 1 to getEclipseTablePosition and i to
            ' setTablePointers; e.g. NIFTBL_G = 3 looks up tables 1 and 2.
            For i = 2 To iAq
                Call getEclipseTablePosition(iPos, i - 1, iType, False, iCount, iStart, iEnd, nfrac, qTable, iLine, qerror)
                Call setTablePointers(iStart, iEnd, nfrac, True, qTable, iLine, i, iAQUTAB_AG, qerror)

            Next
        End If


        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeys - recordEclipseKeysAQUIFERS", qerror)
        Resume Err_Exit

    End Sub

    ''' <summary>
    ''' Records one more occurrence of a keyword at iPos: when the flag is False the count restarts
    ''' at 1, otherwise it grows, e.g. a third occurrence widens iKeyWord to three columns, each
    ''' holding the position in row 0 and -1 in row 1.
    ''' </summary>
    Public Sub UpdateKeywordCount(ByRef iPos As Integer, ByRef qKeyWord As Boolean, ByRef nkeyWord As Integer, ByRef iKeyWord As Integer(,), ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim qerror As Boolean
        If (qKeyWord) Then
            nkeyWord = nkeyWord + 1
        Else
            nkeyWord = 1
            qKeyWord = True
        End If
        ReDim Preserve iKeyWord(1, nkeyWord - 1)
        iKeyWord(0, nkeyWord - 1) = iPos
        iKeyWord(1, nkeyWord - 1) = -1
        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeys - UpdatekeywordCount", qerror)
        Resume Err_Exit
    End Sub

    Public Sub UpdateTableCount(ByRef iPos As Integer, ByRef nTable As Integer, ByRef iType As Integer, ByRef qTable As Boolean, ByRef iTableKey As Integer, ByRef iTab As Integer(,), ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim iCount(0, 0) As Integer
        Dim i, iEnd, iStart, nfrac As Integer
        Dim qerror As Boolean
        Dim qTableFound As Boolean
        Dim iLine As Integer
        ' iTab is rebuilt from scratch with seven rows per table, and qTable and iTableKey record
        ' that the keyword at iPos was seen.
        ReDim iTab(6, nTable - 1)
        qTable = True
        iTableKey = iPos
        For i = 1 To nTable
            Call getEclipseTablePosition(iPos, i, iType, False, iCount, iStart, iEnd, nfrac, qTableFound, iLine, qerror)
            ' Pointers are stored only when getEclipseTablePosition sets qerror; otherwise row 0
            ' of that table is zeroed and qTable is cleared, and the remaining tables are still
            ' processed.
            If (qerror) Then
                Call setTablePointers(iStart, iEnd, nfrac, True, qTableFound, iLine, i, iTab, qerror)
            Else
                iTab(0, i - 1) = 0
                qTable = False

            End If
        Next
        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeys - UpdateTableCount", qerror)
        Resume Err_Exit
    End Sub

    Public Sub recordEclipseKeysRUNSPEC(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim qerror As Boolean
        ' DUALPORO and DUALPERM are handed to parseDUALPORO, while START only has its position
        ' stored for later reading.
        If zKey = "DUALPORO" Or zKey = "DUALPERM" Then
            Call parseDUALPORO(zKey, qerror)
        ElseIf zKey = "START" Then
            'YYYY MMM DD
            qSTART_G = True
            iSTART_G = iPos
        End If

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeys - recordEclipseKeysRUNSPEC", qerror)
        Resume Err_Exit

    End Sub

    Public Sub setCurrentBoxSize(ByRef iPos As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim iOKx, iOKy, iOKz, iX, iY, iZ As Integer

        Dim iBlockSame, qerr As Boolean
        'first find out if this box size is the same as the previous
        iBlockSame = True
        If (nBoxes_G > 0) Then
            iOKx = iBoxes_AG(0, nBoxes_G - 1)
            iX = iBoxes_AG(1, nBoxes_G - 1)
            iOKy = iBoxes_AG(2, nBoxes_G - 1)
            iY = iBoxes_AG(3, nBoxes_G - 1)
            iOKz = iBoxes_AG(4, nBoxes_G - 1)
            iZ = iBoxes_AG(5, nBoxes_G - 1)
            ' Only the last stored box is compared, so returning to an earlier box adds a new
            ' record.
            If (iOKx = iboxXL_G And iX = iboxXU_G And _
                iOKy = iboxYL_G And iY = iboxYU_G And _
                iOKz = iboxZL_G And iZ = iboxZU_G) Then
                iBlockSame = False

            End If

        End If
        If iBlockSame Then
            Dim iBox As Integer
            iBox = nBoxes_G + 1
            ' Each record keeps the six limits plus, in row 6, the keyword position that
            ' getCurrentBoxSize searches.
            ReDim Preserve iBoxes_AG(6, iBox - 1)
            iBoxes_AG(0, iBox - 1) = iboxXL_G
            iBoxes_AG(1, iBox - 1) = iboxXU_G
            iBoxes_AG(2, iBox - 1) = iboxYL_G
            iBoxes_AG(3, iBox - 1) = iboxYU_G
            iBoxes_AG(4, iBox - 1) = iboxZL_G
            iBoxes_AG(5, iBox - 1) = iboxZU_G
            iBoxes_AG(6, iBox - 1) = iPos
            nBoxes_G = iBox
        End If
        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in setCurrentBoxSize", qerr)
        Resume Err_Exit

    End Sub

    ''' <summary>
    ''' Finds the box in force at iPos, makes it the current box through setBoxLimits and returns
    ''' its extents; the search relies on row 6 of iBoxes_AG rising from record to record.
    ''' </summary>
    Public Sub getCurrentBoxSize(ByRef iPos As Integer, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, ByRef Nxyz As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim iBoxes, i As Integer
        Dim qerr As Boolean
        If (nBoxes_G = 0) Then
            iBoxes = 0
        ElseIf (iPos < iBoxes_AG(6, 0)) Then 'the first box in the running sequence
            iBoxes = 0
        ElseIf (iPos > iBoxes_AG(6, nBoxes_G - 1)) Then 'the last box in the running sequence
            iBoxes = nBoxes_G
        Else
            ' Picks the last box at or before iPos: with boxes at 10, 50 and 90, iPos 60 stops at
            ' i = 3 and gives box 2, and iPos 50 also gives box 2.
            For i = 1 To nBoxes_G
                If (iPos < iBoxes_AG(6, i - 1)) Then
                    Exit For
                End If
            Next
            iBoxes = i - 1
        End If


        If (iBoxes = 0) Then
            Call setBoxLimits(1, NDIVIX_G, 1, NDIVIY_G, 1, NDIVIZ_G, qerr)
        Else
            Call setBoxLimits(iBoxes_AG(0, iBoxes - 1), iBoxes_AG(1, iBoxes - 1), iBoxes_AG(2, iBoxes - 1), iBoxes_AG(3, iBoxes - 1), iBoxes_AG(4, iBoxes - 1), iBoxes_AG(5, iBoxes - 1), qerr)
        End If

        ' Extents are inclusive, e.g. limits 2 to 4 give Nx = 3, and Nxyz is their product.
        Nx = (iboxXU_G - iboxXL_G) + 1
        Ny = (iboxYU_G - iboxYL_G) + 1
        Nz = (iboxZU_G - iboxZL_G) + 1
        Nxyz = Nx * Ny * Nz

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in getCurrentBoxSize", qerr)
        Resume Err_Exit
    End Sub

    ''' <summary>
    ''' Returns True only when 1 &lt;= lower &lt;= upper &lt;= grid size on every axis, e.g. iL = 0
    ''' or iU = Nx + 1 gives False.
    ''' </summary>
    Public Function checkBoxLimits(ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer) As Boolean
        'check the indexes to see if they are within the grid
        checkBoxLimits = False
        On Error GoTo Err_Renamed
        Dim qerr As Boolean
        If iL <= 0 Then Exit Function
        If iU > Nx Then Exit Function
        If iL > iU Then Exit Function
        If jL <= 0 Then Exit Function
        If jU > Ny Then Exit Function
        If jL > jU Then Exit Function
        If kL <= 0 Then Exit Function
        If kU > Nz Then Exit Function
        If kL > kU Then Exit Function
        checkBoxLimits = True
Err_Exit:
        Exit Function
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " recordEclipseKeys - checkBoxLimits", qerr)
        Resume Err_Exit

    End Function

    Public Sub resetEclipseBoxLimits(ByRef zGrid As String, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim Nx, Ny, Nz As Integer
        Dim zType As String
        Dim qerr As Boolean
        zType = ""
        ' If getGridDimensions finds no grid, Nx, Ny and Nz stay 0 and the box becomes 1 to 0 on
        ' each axis.
        Call getGridDimensions(zGrid, zType, Nx, Ny, Nz, qerr)
        Call setBoxLimits(1, Nx, 1, Ny, 1, Nz, qerr)
        ' The operation box is then copied from the reset box, so both describe the whole grid.
        Call setOperationBox(qerr)

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in resetEclipseBoxLimits", qerr)
        Resume Err_Exit

    End Sub

    Public Sub setOperationBox(ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim qerr As Boolean
        ' Snapshots the current box into the separate operation-box globals, which later box
        ' changes leave alone until this runs again.
        iOpboxXL_G = iboxXL_G
        iOpboxXU_G = iboxXU_G
        iOpboxYL_G = iboxYL_G
        iOpboxYU_G = iboxYU_G
        iOpboxZL_G = iboxZL_G
        iOpboxZU_G = iboxZU_G
        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in setOperationBox", qerr)
        Resume Err_Exit
    End Sub

    Public Sub upDateGridData(zGrid As String, zType As String, zParent As String, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, ByRef dInrad As Double, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim zProp As String = ""
        Dim qerr As Boolean
        ' setGridDimensions must run first because it allocates a column for a new name, while
        ' setGridProperty only writes to existing grids.
        Call setGridDimensions(zGrid, zType, Nx, Ny, Nz, qerr)
        zProp = dInrad.ToString
        ' The numeric name 19 is used directly as the 1-based index of INRAD, row 18.
        Call setGridProperty(zGrid, 19, zProp, qerr)
        Call setGridParentData(zGrid, zParent, iL, iU, jL, jU, kL, kU, qerr)

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in upDateGridData", qerr)
        Resume Err_Exit

    End Sub

    Public Sub setGridProperty(ByRef zGrid As String, ByRef zPropertyName As String, ByRef zProperty As String, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim iProp, iGrid As Integer
        Dim qerr As Boolean
        ' A numeric name is taken as the 1-based index itself; any other name is mapped, and index
        ' 31, meaning unknown, leaves qOK False, as does a grid that is not found.
        If IsNumeric(zPropertyName) Then
            iProp = Val(zPropertyName)
        Else
            iProp = getGridPropertyIndex(zPropertyName)

        End If
        If iProp = 31 Then
        Else
            iGrid = getGridIndex(zGrid)
            If iGrid > 0 Then
                vGrids_AG(iProp - 1, iGrid - 1) = zProperty
                qOK = True

            End If
        End If
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in setGridProperty", qerr)
        Resume Err_Exit


    End Sub

    Public Function getGridProperty(ByRef zGrid As String, ByRef zProperty As String) As Integer


        On Error GoTo Err_Renamed
        Dim iGridProperty, iGrid As Integer
        iGridProperty = getGridPropertyIndex(zProperty)
        ' Unknown properties take the index 31 branch; any error, such as a missing grid giving
        ' row -1, returns the function's default of 0.
        If iGridProperty = 31 Then
            getGridProperty = System.DBNull.Value.ToString
        Else
            iGrid = getGridIndex(zGrid)
            ' The stored value is converted to Integer on return.
            getGridProperty = vGrids_AG(iGridProperty - 1, iGrid - 1)

        End If

Err_Exit:
        Exit Function
Err_Renamed:
        Resume Err_Exit


    End Function

    Public Function getGridPropertyIndex(zProperty As String) As Integer


        On Error GoTo Err_Renamed
        zProperty = zProperty.ToUpper
        Dim iproperty As Integer
        ' Indexes are 1-based, one more than the vGrids_AG row, matched after uppercasing;
        ' synonyms share an index, e.g. NXFIN and NRFIN both give 15.
        Select Case zProperty
            Case "NAME"
                iproperty = 1
            Case "NX"
                iproperty = 2
            Case "NY"
                iproperty = 3
            Case "NZ"
                iproperty = 4
            Case "PARENT"
                iproperty = 5
            Case "IL"
                iproperty = 6
            Case "IU"
                iproperty = 7
            Case "JL"
                iproperty = 8
            Case "JU"
                iproperty = 9
            Case "KL"
                iproperty = 10
            Case "KU"
                iproperty = 11
            Case "NGX"
                iproperty = 12
            Case "NGY"
                iproperty = 13
            Case "NGZ"
                iproperty = 14
            Case "NXFIN", "NRFIN"
                iproperty = 15
            Case "NYFIN", "NTFIN"
                iproperty = 16
            Case "NZFIN"
                iproperty = 17
            Case "TYPE"
                iproperty = 18
            Case "INRAD"
                iproperty = 19
            Case "OUTRAD"
                iproperty = 20
            Case "DR"
                iproperty = 21
            Case "MINPV", "MINPORV"
                iproperty = 23
            Case "NUMRES"
                iproperty = 22
            Case "NXY"
                iproperty = 27
            Case "NXYZ"
                iproperty = 28
            Case "HXFIN", "HRFIN"
                iproperty = 24
            Case "HYFIN", "HTFIN"
                iproperty = 25
            Case "HZFIN"
                iproperty = 26
            Case "WELLDATA"
                iproperty = 29
            Case "INTEGERDATA"
                iproperty = 30

            Case Else
                ' 31 marks an unknown name, and the setter and getter both test for it.
                iproperty = 31
        End Select
        getGridPropertyIndex = iproperty
Err_Exit:
        Exit Function
Err_Renamed:
        Resume Err_Exit


    End Function

    Public Sub getBoxLimits(ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed
        Dim qerr As Boolean

        ' Reads back the current box last stored by setBoxLimits.
        iL = iboxXL_G
        iU = iboxXU_G
        jL = iboxYL_G
        jU = iboxYU_G
        kL = iboxZL_G
        kU = iboxZU_G
        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in getBoxLimits", qerr)
        Resume Err_Exit

    End Sub

    Public Sub recordRealGlobalKeyword(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef qGlobal As Boolean, ByRef dGlobal As Double, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim iStart, iEnd, nCount, iCount, iOK As Integer
        Dim qtrans As Boolean
        Dim i As Integer
        Dim zLine As String = ""
        Dim zArgs(0) As String
        ' Gets the keyword's line range, then flags the keyword itself as translated.
        Call getEclipseKeywordLimits(iPos, iCount, iStart, iEnd, nCount, qtrans)
        Call FlagKeywordAsTransLated(iPos, iCount, nTrans, nTransKey, qtrans)
        If (nCount > 0) Then
            ' qGlobal is set whenever the keyword has lines, even if none yields a number.
            qGlobal = True
            For i = iStart To iEnd
                zLine = zEclipse_AG(i - 1)
                If Not (checkIfCommentLine(zLine)) Then
                    Call processEclipseArgumentLine(zLine, zArgs, iOK, qtrans)
                    ' Only a line with exactly one numeric argument sets dGlobal, and a later such
                    ' line overwrites an earlier one.
                    If iOK = 1 And IsNumeric(zArgs(0)) Then
                        dGlobal = zArgs(0)
                    End If
                    ' Each non-comment line is flagged as translated, whether or not it supplied a
                    ' value.
                    Call FlagLineAsTransLated(i, nTrans, qtrans)


                End If

            Next

        End If

        qOK = True
Err_Exit:
        Exit Sub
Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeys - TransLateRealGlobalKeyword", qtrans)
        Resume Err_Exit

    End Sub

End Module
