Option Strict Off
Option Explicit On

Partial Module ECLipse2Imex
    'This module contains the main of subroutines for eclipse TO Impex conversion and is contaied into main class file Prog
    'Sections:
    '1.SUBROUTINE original may be futune division is needed
    Private f As fromLibs.FILETYPE

    'Version 2013.12 Build #200
    Sub TransLateEclipseKeyCOORDSYS(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef qTrans As Boolean,
                                    ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Sub
        'CATCH ALL errors on this sub

        '*************************************************************************
        'PURPOSE: To translate ECLipse COORDSYS Keyword in RUNSPEC Section to
        '         the equivalent RERUN groups in the RESULTS OPTIONS Section
        '         of IMEX run data file.
        'INPUT  : zSect_AG = name of the Eclipse Section Keyword was found
        '         zSect_AG is used to determined what IMEX Section the
        '         Eclipse Keyword associated to STOP should be added to.
        '         Combined RUNSPEC and GRID sections
        '         iPos is a paramtere passed from Parent subroutine
        '         nTrans is the number of trans lation passed from parent subroutine Place in the zImexArr_AG
        'OUTPUT : zImrexArr_AG() in Globals
        'Dictionary: "COORDSYS ", "COMP "
        'Note:     The COORDSYS keyword in Eclipse is transated to the RERUN keyword in Imex
        'MODIFIED: 9-15-11

        'LIST VARIABLES
        '==============
        Dim zRec As String = ""
        Dim zVar(0 To 0) As String
        Dim i, j As Integer
        Dim n1, n2 As Integer
        Dim nFirst, nLast As Integer
        Dim nVar As Integer
        Dim nCount As Integer
        Dim qCoodSys As Boolean
        Dim qDebugOn As Boolean = False
        Dim zKey As String = ""


        '========================== MAIN Body of Subroutine ======================

        If NUMRES_G > 1 Then
            ' With more than one reservoir entry the table is collapsed to a single entry covering
            ' layers 1 to NDIVIZ_G and the sub returns at once. The COORDSYS cards are then
            ' neither read nor flagged, and qOK stays False.
            NUMRES_G = 1
            ReDim iSYS_AG(0 To 2, 0 To NUMRES_G - 1)
            iSYS_AG(0, 0) = 1
            iSYS_AG(1, 0) = NDIVIZ_G
            iSYS_AG(2, 0) = 0
            qTrans = False
            Exit Sub
        End If
        'Get postiton of keywrod on data card for reading

        'Detremine corners and archive number in Eclpise
        Call getEclipseData.getEclipseKeywordLimits(iPos, n1, n2, i, j, qDebugOn)
        Call FlagKeywordAsTransLated(iPos, n1, nTrans, nTransKey, qDebugOn)

        If j > 0 Then 'nCount represents number of data cards found
            nCount = 0
            qCoodSys = True

            ' n1 is reused as the loop counter, starting from the first card found by
            ' getEclipseKeywordLimits. Card positions are 1-based, hence the n1 - 1 index.
            For n1 = n1 To n2 'for each data card 
                zRec = zEclipse_AG(n1 - 1) 'get next data record
                'Get Archvie number and copy option
                If zRec <> "/" Then
                    If checkIfCommentLine(zRec) Then
                        Call TransLateCommentsToImex(qComments, n1 + 1, n1, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qDebugOn)
                    Else

                        Call getEclipseData.processEclipseArgumentLine(zRec, zVar, nVar, qDebugOn)
                        ' These defaults apply to any item the record omits or gives as
                        ' non-numeric: first layer 1, last layer NDIVIZ_G, mode INCOMP.
                        nFirst = 1
                        nLast = NDIVIZ_G
                        zKey = "INCOMP"
                        ' When QDPORO_G is set the default last layer is halved with integer
                        ' division, e.g. NDIVIZ_G = 11 gives 5.
                        If QDPORO_G Then
                            nLast = nLast \ 2
                        End If
                        If nVar > 0 Then
                            If IsNumeric(zVar(0)) Then nFirst = CInt(zVar(0))
                        End If
                        If nVar > 1 Then
                            If IsNumeric(zVar(1)) Then nLast = CInt(zVar(1))
                        End If
                        If nVar > 2 Then
                            zKey = zVar(2)
                        End If

                        nCount = (nCount + 1)
                        ' Only the first NUMRES_G records are stored. Past the early exit NUMRES_G
                        ' is at most 1, so later records are read and flagged but dropped.
                        If nCount <= NUMRES_G Then
                            iSYS_AG(0, nCount - 1) = nFirst
                            iSYS_AG(1, nCount - 1) = nLast
                            If zKey = "COMP" Then
                                ' Row 2 holds -1 for COMP; every other mode, INCOMP included,
                                ' stores 0.
                                iSYS_AG(2, nCount - 1) = -1
                                If qCoodSys And QRDIAL_G Then
                                    qCoodSys = False
                                End If
                            Else
                                iSYS_AG(2, nCount - 1) = 0
                            End If
                        End If
                    End If
                End If
                ' The terminating slash and comment cards are flagged as well, so every card in
                ' the range counts as translated.
                Call FlagLineAsTransLated(n1, nTrans, qDebugOn)
            Next
        End If

        ' Whatever the records stored above, the table is reset here to one entry of 1, NDIVIZ_G,
        ' 0 before returning, and qTrans is always left False.
        qTrans = False
        NUMRES_G = 1
        ReDim iSYS_AG(0 To 2, 0 To NUMRES_G - 1)
        iSYS_AG(0, 0) = 1
        iSYS_AG(1, 0) = NDIVIZ_G
        iSYS_AG(2, 0) = 0
        qOK = True
Exit_Sub:
        Exit Sub

Err_Sub:
        ' Any runtime error lands here and is only logged; qOK stays False for the caller to
        ' check.
        DataImporterDebug("DEBUG", ErrorToString() & " in Eclipse2Imex - TransLateEclipseKeyCOORDSYS", qDebugOn)
        Resume Exit_Sub

    End Sub

    'Version 2013.12 Build #201
    Sub TransLateEclipseKeyCOARSEN(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Sub
        'CATCH ALL errors on this sub

        '*************************************************************************
        'PURPOSE: To translate Eclipse COARSEN Record to the equivalent
        '         Imex Record.
        'INPUT  : zSect_AG - name of the Eclipse Section Keyword was found
        '         zSect_AG is used to determined what IMEX Section the
        '         Eclipse Keyword associated to COARSEN should be added to.
        'GLOBAL : setZImexArrGlobals
        'OUTPUT : zImrexArr_AG() in Globals

        'LIST VARIABLES
        '==============
        Dim zI1, zI2, zJ1, zJ2, zK1, zK2, zNX, zNY, zNZ, zNewNx, zNewNy, zNewNz, zCoarsen As String
        Dim i, nIMEX As Integer
        Dim qDebugOn As Boolean
        Dim iGridType As Integer = 0
        Dim n As Integer = 0
        Dim zKey As String
        Dim zCoarsenTwo As String = ""
        Dim d1 As Double

        '========================== MAIN Body of Subroutine ======================


        zCoarsen = ""
        zKey = ""

        ' Each column of vGridCoarsen_AG is one COARSEN record. Rows 0 to 5 hold the I, J and K
        ' box bounds, and rows 6 to 8 the coarse cell counts.
        For i = 1 To nCoarsenArgs
            zI1 = vGridCoarsen_AG(0, i - 1).ToString
            zI2 = vGridCoarsen_AG(1, i - 1).ToString
            zJ1 = vGridCoarsen_AG(2, i - 1).ToString
            zJ2 = vGridCoarsen_AG(3, i - 1).ToString
            zK1 = vGridCoarsen_AG(4, i - 1).ToString
            zK2 = vGridCoarsen_AG(5, i - 1).ToString
            zNX = vGridCoarsen_AG(6, i - 1).ToString
            zNY = vGridCoarsen_AG(7, i - 1).ToString
            zNZ = vGridCoarsen_AG(8, i - 1).ToString
            ' The box extent is divided by the coarse count with floating division, e.g. I1 = 1,
            ' I2 = 10, NX = 5 gives 2. An uneven split such as 10 / 4 is written as 2.5.
            d1 = (CInt(zI2) - CInt(zI1) + 1) / CInt(zNX)
            zNewNx = d1.ToString
            d1 = (CInt(zJ2) - CInt(zJ1) + 1) / CInt(zNY)
            zNewNy = d1.ToString
            d1 = (CInt(zK2) - CInt(zK1) + 1) / CInt(zNZ)
            zNewNz = d1.ToString

            zCoarsenTwo = "*DYNAGRID *AMALGAMATE *INTO " & zNewNx & " " & zNewNy & " " & zNewNz
            ' The second line gives the box as ranges, e.g. 1:10 1:4 1:3.
            zCoarsenTwo = zCoarsenTwo & Environment.NewLine & zI1 & ":" & zI2 & " " & zJ1 & ":" & zJ2 & " " & zK1 & ":" & zK2


            ' nIMEX is reset before each call, so no count carries over between records.
            nIMEX = 0
            TransLateTokenToImex(0, 0, 0, zCoarsenTwo, zCoarsen, nIMEX, zKey, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, n, iGridType, qDebugOn)

        Next

        ' Cleared only after every record is written; an error jumps past this line and leaves
        ' qCoasen_G set.
        qCoasen_G = False

        qOK = True

Exit_Sub:
        Exit Sub

Err_Sub:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in Eclipse2Imex - TransLateEclipseKeyCOARSEN", qDebugOn)
        Resume Exit_Sub

    End Sub
    'Version 2013.12 Revision A
    Sub TransLateEclipseKeyDXY(ByRef zKey As String, ByRef zGrid As String, ByRef iLastCopyPos As Integer,
                               ByRef zImexKey As String, ByRef IMEXSect As Integer,
                               ByRef sArr3d(,,) As Single, ByRef qDoMods As Boolean, ByRef qByArray As Boolean,
                               ByRef qOK As Boolean)

        'PURPOSE: To translate Eclipse DX A DY ARRAY to the equivalent
        '         IMEX Record/*IVAR or Keywords to IMEX Arrays
        '         MAIN, SUB-GRID, AND/OR LOCAL GRID REFINEMENTS ARE TRANSLATED AS EDITS
        '         GRID ARRAYS ARE PASSED IN BY REFERENCE WHILE NON-ARRAYS ARE PASSED BY VALUE
        'INPUT  : zKey = "X" or "Y" or "Z" - NO OTHER PARAMETERS ARE ALLOWED, NO DEFAULT VALUES ARE HANDLED
        '         iLastCopy as integer number of average reference lines
        '         IMEXSECT as integer - determines where in the IMEX data deck to write to file
        '         sArr3d as sngle, Parameter is passed By reference
        '         qDoMods as Boolean - overwrite what is passed in zImexkey if Sector modifications are present
        '         qByArray as boolean - write values to file in array format, not on a cell by cell basis
        '         zImexKey - No default Values!
        'OUTPUT : zImexArr_AG() in Globals
        'Notes  : Called by putImexDataAndKeyword

        'LIST VARIABLES
        Dim t As Integer
        qOK = False
        On Error GoTo Err_Sub
        'CATCH ALL errors on this sub

        Dim qError, qAll As Boolean
        Dim zGrid1 As String = ""
        Dim dTemp1(0 To 0) As Single
        Dim i, j, k, iExtra As Integer
        Dim IMEXSect1 As Integer
        Dim nIX, nJY, nKZ As Integer
        Dim zMsg As String = ""
        Dim zTitle As String = ""
        '************************** ReWrite CODE

        Call recordEclipseKeys.getGridDimensions(zGrid, zGrid1, nIX, nJY, nKZ, qError)

        'BypassOptions we are here becuase the values in sArr3d are not the same for all cells
        'No need to use contour eg. "*IVAR *CON" so know we run the value to see if the are the same
        qAll = True

        For i = 0 To nIX - 1
            For j = 0 To nJY - 1
                For k = 0 To nKZ - 1
                    If (zKey = "DY" AndAlso sArr3d(0, j, 0) = sArr3d(i, j, k)) OrElse (zKey <> "DY" AndAlso sArr3d(i, 0, 0) = sArr3d(i, j, k)) Then
                    Else
                        qAll = False
                        GoTo FoundAll
                    End If
                Next k
            Next j
        Next i
FoundAll:


        'This keyword is treated separately from the MULTREGT array
        If qAll = True Then
            ' For DY the values are read along J at I = 0, and when qAll is True every column
            ' matches them. A zKey other than DX or DY leaves dTemp1 as its single initial zero.
            If zKey = "DX" Then
                zImexKey = zImexKey & " *IVAR"
                ReDim dTemp1(0 To nIX - 1)
                For i = 0 To nIX - 1
                    dTemp1(i) = sArr3d(i, 0, 0)
                Next i
            ElseIf zKey = "DY" Then
                zImexKey = zImexKey & " *JVAR"
                ReDim dTemp1(0 To nJY - 1)
                For i = 0 To nJY - 1
                    dTemp1(i) = sArr3d(0, i, 0)
                Next i
            End If
        Else
            zImexKey = zImexKey & " *ALL"
            Call reDimArrays.allocate3DSingleArray(nIX, nJY, nKZ, True, CSng(1), sArrMULTREGP, qError)
            For i = 1 To nModify_G
                If Not String.IsNullOrEmpty(CStr(vModify_AG(0, i - 1))) And Not String.IsNullOrEmpty(CStr(vModify_AG(12, i - 1))) Then
                    ' Only the record side is upper-cased; zKey and zGrid are compared as passed,
                    ' so they must arrive in upper case to match anything.
                    If (vModify_AG(0, i - 1).ToUpper = zKey) And (vModify_AG(12, i - 1).ToUpper = zGrid) Then
                        If Not String.IsNullOrEmpty(CStr(vModify_AG(2, i - 1))) Then
                            ' GET records rewrite sArr3d itself, while ADD, MULTIPLY and MULTFLT
                            ' are gathered into sArrMULTREGP through the region numbers. Any other
                            ' operation is ignored.
                            If vModify_AG(2, i - 1) = "GET" Then
                                Call setUpArrayFromZMODIFYGET(i, sArr3d, qError)
                            ElseIf vModify_AG(2, i - 1) = "ADD" Or vModify_AG(2, i - 1) = "MULTIPLY" _
                                        Or vModify_AG(2, i - 1) = "MULTFLT" Then
                                Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sArrMULTREGP, qError)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Call TransLateToken(0, 0, 0, zImexKey, "", 0, "", IMEXSect, t, IMEXSect1, qError)
        ' Order matters here. The keyword line goes first, then the full array with any GET edits
        ' applied, then *VOLMOD *ALL with the multipliers collected above.
        If qAll = False Then
            zMsg = "Warning: Extra data for " & zKey & " keyword. Please check the Eclipse data set."
            If qSilent_G = False Then
                MsgBox(zMsg)
            End If
            zTitle = "DEBUG"
            Call DataImporterDebug(zTitle, zMsg, qError)
            s3dllext.put3DSingleArray(sArr3d, dTemp1, qError)
            ' dTemp1 is zero-based, so its element count is UBound + 1.
            iExtra = UBound(dTemp1) + 1
            TransLateArray(dTemp1, iExtra, IMEXSect, qError)

            zImexKey = "*VOLMOD *ALL"
            iExtra = 0
            Call TransLateToken(iExtra, 0, 0, zImexKey, "", 0, "", IMEXSect, t, IMEXSect1, qError)
            s3dllext.put3DSingleArray(sArrMULTREGP, dTemp1, qError)
            iExtra = UBound(dTemp1) + 1
            TransLateArray(dTemp1, iExtra, IMEXSect, qError)
        Else
            iExtra = UBound(dTemp1) + 1
            TransLateArray(dTemp1, iExtra, IMEXSect, qError)
        End If

        qOK = True

Exit_Sub:
        Exit Sub

Err_Sub:
        zTitle = "DEBUG"
        zMsg = ErrorToString() & " in Eclipse2Imex - TransLateEclipseKeyDXY"
        Call DataImporterDebug(zTitle, zMsg, qError)
        Resume Exit_Sub

    End Sub
    'Version 2013.12 Revision A
    Sub TransLateEclipseKeyDRSDT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                 ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Sub
        'CATCH ALL errors on this sub

        '*************************************************************************
        'PURPOSE: To translate Eclipse DRSDT Record in SCHEDULE Section to
        '         the equivalent IMEX Record in the COMPONENT Properties Section
        '         of IMEX run data file.
        'INPUT  : iPos - Position in zEclipse_AG() of first line of DRSDT Record
        '         zSect_AG = name of the Eclipse Section Keyword was found
        '         zSect_AG is used to determine what zEclipse_AG data belonged
        '         zSect_AG is called from - the SCHEDULE section
        '         zSect_AG is used to determined what IMEX Section the
        '         Eclipse Keyword associated to DRSDT should be added to.
        'GLOBAL : setZImexArrGlobals
        'OUTPUT : zImrexArr_AG() in Globals
        'MODIFIED: 6-17-13

        'LIST VARIABLES
        Dim qDebugOn As Boolean
        Dim zNRec As String = ""
        Dim zDummy As String = ""
        Dim zFlagList As String = ""
        Dim i As Integer
        Dim zMsg As String = ""
        Dim zTitle As String
        Dim nImx As Integer

        '========================== MAIN Body of Subroutine ======================
        If qDRSDT_G = False Then Exit Sub

        'When convert to IMEX we set disdx and bubp and drsdt to constants
        'for translation by PUTIMexDataAndKeyword dims must be one

        If zUnits_G = "FIELD" Then
            ' DRSDT_G is scaled in place, so this must run only once per deck or the values are
            ' multiplied again, e.g. 0.0004 becomes 0.4 on the first pass.
            For i = 1 To nDRSDT
                DRSDT_G(i - 1) = DRSDT_G(i - 1) * 1000 'convert to cp.tends to zero or is very small!
            Next
        End If

        For i = 1 To nDRSDT
            ' Only the first record becomes a live keyword: option ALL gives *DRSDT, any other
            ' option gives *DRSDT *FREEGAS.
            If i = 1 Then
                If zDRSDT_G(i - 1) = "ALL" Then
                    zNRec = "*DRSDT " & DRSDT_G(i - 1).ToString
                    ' Clearing qDRSDT_G makes any later call return at the top. With nDRSDT = 0
                    ' this loop never runs and the flag stays set.
                    qDRSDT_G = False
                    zDummy = ""
                    nImx = 0
                    Call TransLateTokenToImex(0, 0, 0, zNRec, zDummy, nImx, zFlagList, zImexModelKeys_AG, nImexModelKeys_G, mImexModelKeys_G, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, nTransKey, qDebugOn)
                Else
                    zNRec = "*DRSDT *FREEGAS " & DRSDT_G(i - 1).ToString
                    qDRSDT_G = False
                    zDummy = ""
                    nImx = 0
                    Call TransLateTokenToImex(0, 0, 0, zNRec, zDummy, nImx, zFlagList, zImexModelKeys_AG, nImexModelKeys_G, mImexModelKeys_G, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, nTransKey, qDebugOn)
                End If
            Else
                ' Records after the first are written behind ** so IMEX reads them as comments.
                ' The warning below asks the user to pick the one to keep.
                zNRec = "**DRSDT " & DRSDT_G(i - 1).ToString
                zDummy = ""
                nImx = 0
                Call TransLateTokenToImex(0, 0, 0, zNRec, zDummy, nImx, zFlagList, zImexModelKeys_AG, nImexModelKeys_G, mImexModelKeys_G, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, nTransKey, qDebugOn)
            End If

        Next

        If nDRSDT > 1 Then
            zMsg = "WARNING: Keyword DRSDT is defined more than once in the SCHEDULE section. Please select the correct one into IMEX COMPONENT section. "
            If qSilent_G = False Then
                MsgBox(zMsg)
            End If
            zTitle = "DEBUG"
            Call DataImporterDebug(zTitle, zMsg, qDebugOn)
        End If

        If QAPITRACK_G = True Then
            zMsg = "WARNING: The *DRSDT or *DPBDT keywords cannot be used with the API tracking options."
            If qSilent_G = False Then
                MsgBox(zMsg)
            End If
            zTitle = "DEBUG"
            Call DataImporterDebug(zTitle, zMsg, qDebugOn)
        End If

        qOK = True
Exit_Sub:
        Exit Sub

Err_Sub:
        zTitle = "DEBUG"
        zMsg = ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyDRSDT"
        Call DataImporterDebug(zTitle, zMsg, qDebugOn)
        Resume Exit_Sub

    End Sub
    'Version 2013.12 Revision A
    Sub TransLateEclipseKeyGRIDUNIT(ByRef qComments As Boolean, ByRef iPos As Integer,
                                    ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Sub
        'CATCH ALL errors on this sub

        '*************************************************************************
        'PURPOSE: To translate ECLipse GRIDUNIT Keyword in GRID Section to
        '         to define units selected by user (FIELD or METRIC) and
        '         placed in the zGRIDUNIT_G variable
        'GLOBAL : setZImexArrGlobals
        'OUTPUT : zImrexArr_AG() in Globals
        'MODIFIED: 9-15-11

        'LIST VARIABLES
        Dim qDebugOn As Boolean
        Dim zNRec As String = ""
        Dim zDummy As String = ""

        Dim zVar(0 To 0) As String
        Dim i, j As Integer
        Dim n1, n2 As Integer
        Dim nVar As Integer
        Dim zMsg, zTitle As String

        '========================== MAIN Body of Subroutine ======================

        Dim nTemp As Integer

        Call getEclipseData.getEclipseKeywordLimits(iPos, n1, n2, i, j, qDebugOn)
        Call FlagKeywordAsTransLated(iPos, n1, nTrans, nTransKey, qDebugOn)

        If j > 0 Then
            ' Each argument line overwrites zGRIDUNIT_G, so the last one wins. The value is
            ' upper-cased, and a line with no arguments leaves both the unit and qGRIDUNIT_G
            ' unchanged.
            For nTemp = i To j 'we process each line of data
                zNRec = zEclipse_AG(nTemp - 1) 'get next data record
                If checkIfCommentLine(zNRec) Then
                    Call TransLateCommentsToImex(qComments, nTemp + 1, nTemp, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qDebugOn)
                Else
                    Call getEclipseData.processEclipseArgumentLine(zNRec, zVar, nVar, qDebugOn)
                    If nVar >= 1 Then
                        zDummy = zVar(0)
                        zGRIDUNIT_G = zDummy.ToUpper
                        qGRIDUNIT_G = True
                    End If
                    ' Only argument lines are flagged here; comment lines are handed to
                    ' TransLateCommentsToImex instead.
                    Call FlagLineAsTransLated(nTemp, nTrans, qDebugOn)
                End If
            Next
        End If

        qOK = True
Exit_Sub:
        Exit Sub

Err_Sub:
        zTitle = "DEBUG"
        zMsg = ErrorToString() & " in TransLateEclipseKeyGRIDUNIT"
        Call DataImporterDebug(zTitle, zMsg, qDebugOn)
        Resume Exit_Sub

    End Sub

    'BEFORE APRIL 2010 - TOO OLD TO BOTHER WITH!!!
    'Version 2013.12 Revision A
    Sub TransLateEclipseKeyJFUNC(ByRef zKey As String, ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                 ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Sub
        'CATCH ALL errors on this sub

        '*************************************************************************
        ' PURPOSE : To translate ECLIPSE JFUNC so that a correct USER-DEFINED
        '           relperm option functions correctly in IMEX.
        ' INPUT   : Value of iPos at time of call which value points to OptiONs Section keyword
        '           ZSECT_AG =   name of the Eclipse Section Keyword was found
        '                       Note should be  RUNSPEC or PROPS AND ??possibly??
        '                        from GRID to EDIT BLOCKS SECTIONS IN IMEX apply the
        '           zImexArr_AG() - HB property to the layer SPEC in caller Sub
        '           zImexLayer_AG() - pass to get eclipse variables
        ' GLOBAL  : nImexGrid_G()
        ' MODIFIED: 2-22-10
        'LIST VARIABLES
        '==============
        Dim zNRec As String = ""
        Dim zKeyImx As String = ""
        Dim zValImx As String = ""
        Dim zFlagList As String = ""
        Dim zOptionList(0 To 5) As String
        Dim zValList(0 To 5) As String
        Dim zValDef(0 To 5) As String
        Dim i, j As Integer
        Dim n1, n2 As Integer
        Dim nVar As Integer

        Dim nImx As Integer
        Dim OptionValue As String = ""
        Dim zMsg, zTitle As String
        Dim qDebugOn As Boolean
        '========================== MAIN Body of Subroutine ======================

        zValDef(0) = "BOTH"
        zValDef(1) = "1.0"
        zValDef(2) = "1.0"
        zValDef(3) = "0.5"
        zValDef(4) = "0.5"
        zValDef(5) = "XY"

        Call getEclipseData.getEclipseKeywordLimits(iPos, n1, n2, i, j, qDebugOn)
        Call FlagKeywordAsTransLated(iPos, n1, nTrans, nTransKey, qDebugOn)

        If zKey = "JFUNCR" Then
            zMsg = "WARNING: Table based J-Function keyword JFUNCR is not supported. Only the first table is translated."
            If qSilent_G = False Then
                MsgBox(zMsg)
            End If
            zTitle = "DEBUG"
            Call DataImporterDebug(zTitle, zMsg, qDebugOn)
        End If

        'these keyword appear in RUNSPEC
        If j > 0 Then
            For n1 = i To j 'we process each line of data
                zNRec = zEclipse_AG(n1 - 1)
                ' Empty lines are skipped without being flagged.
                If String.IsNullOrEmpty(zNRec) = False Then
                    If checkIfCommentLine(zNRec) Then
                        Call TransLateCommentsToImex(qComments, n1 + 1, n1, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebugOn)
                    Else
                        Call getEclipseData.processEclipseArgumentLine(zNRec, zOptionList, nVar, qDebugOn)
                        If nVar > 0 Then

                            Call upDateArguments(zOptionList, nVar, zValDef, 6, zValList, qDebugOn)
                            OptionValue = zValList(0)
                            zKeyImx = "*JFUNC" & " " & "*" & OptionValue
                            qJFUNC_G = True

                            'Process Keyword
                            zValImx = ""
                            nImx = 0
                            Call TransLateTokenToImex(0, 0, 0, zKeyImx, zValImx, nImx, zFlagList, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qDebugOn)

                            Dim nOWSTN As String = "*SRFTNW *CON "
                            Dim nOGSTN As String = "*SRFTNG *CON "
                            ' The option is matched case-sensitively. A value other than BOTH,
                            ' WATER or GAS still writes the *JFUNC line, but no surface tension
                            ' keyword.
                            If OptionValue = "BOTH" Then
                                owstens_G = CDbl(zValList(1))
                                ogstens_G = CDbl(zValList(2))
                                nOWSTN = nOWSTN & owstens_G
                                nOGSTN = nOGSTN & ogstens_G
                                zValImx = ""
                                nImx = 0
                                Call TransLateTokenToImex(0, 0, 0, nOWSTN, zValImx, nImx, zFlagList, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qDebugOn)
                                Call TransLateTokenToImex(0, 0, 0, nOGSTN, zValImx, nImx, zFlagList, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qDebugOn)
                            ElseIf OptionValue = "WATER" Then
                                owstens_G = CDbl(zValList(1))
                                nOWSTN = nOWSTN & owstens_G
                                zValImx = ""
                                nImx = 0
                                Call TransLateTokenToImex(0, 0, 0, nOWSTN, zValImx, nImx, zFlagList, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qDebugOn)
                            ElseIf OptionValue = "GAS" Then
                                ogstens_G = CDbl(zValList(2))
                                nOGSTN = nOGSTN & ogstens_G
                                zValImx = ""
                                nImx = 0
                                Call TransLateTokenToImex(0, 0, 0, nOGSTN, zValImx, nImx, zFlagList, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qDebugOn)
                            End If

                            ' Compared as text, so 0.50 raises the warning even though it equals
                            ' the 0.5 default.
                            If zValList(3) <> "0.5" Or zValList(4) <> "0.5" Or zValList(5) <> "XY" Then
                                zMsg = "WARNING: The changes to the power of the porosity and permeability or permeability direction are not supported"
                                If qSilent_G = False Then
                                    MsgBox(zMsg)
                                End If
                                zTitle = "DEBUG"
                                Call DataImporterDebug(zTitle, zMsg, qDebugOn)
                            End If

                            Call FlagLineAsTransLated(n1, nTrans, qDebugOn)
                            ' qJFUNC_G was set just above, so the loop always stops after the
                            ' first argument line. Later lines, such as further JFUNCR tables, are
                            ' neither read nor flagged.
                            If qJFUNC_G = True Then Exit For
                        End If
                    End If
                End If
            Next
        End If

        qOK = True
Exit_Sub:
        Exit Sub

Err_Sub:
        zTitle = "DEBUG"
        zMsg = ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyJFUNC"
        Call DataImporterDebug(zTitle, zMsg, qDebugOn)
        Resume Exit_Sub

    End Sub

End Module
