' Builds grid keyword arrays as 3D Single arrays and writes them out through the translation
' routines. getKeywordArray is the core. It overlays specials, reads the keyword's own values into
' the current box, then applies each matching row of the module-level table vModify_AG, recursing
' into itself for COPY sources and, through getREGNUMArray, for region arrays. It finishes with
' porosity and region-number checks. getProcessedArray picks the search position and accumulate
' mode, while the Translate routines flatten a finished array and pass it to TransLateToken and
' TransLateArray, splitting matrix and fracture layer halves when QDPORO_G is set. Runtime errors
' are logged through DataImporterDebug, and the success flag is left False.
Option Strict Off
Option Explicit On
Module ArrayProcessor
    ''' <summary>
    ''' Chooses how far modify rows may apply. If the keyword's own position is within iStop,
    ''' modifications are accumulated up to -|iStop|. Otherwise the keyword's position is used with
    ''' accumulation off.
    ''' </summary>
    Public Sub getProcessedArray(ByRef zKey As String, ByRef zGrid As String, ByRef iSect As Integer, ByRef iStop As Integer, ByRef sarr(,,) As Single, ByRef qFound As Boolean, ByRef qOK As Boolean)

        Dim qSucc As Boolean
        Dim iSearchpos As Integer

        qOK = False
        On Error GoTo Err_
        iSearchpos = CommonKwords.getKwordPos(zKey, zGrid)

        ' Worked example: a position of 5 with iStop 10 gives getKeywordArray(..., -10, True,
        ' ...), while a position of 12 gives getKeywordArray(..., 12, False, ...). Abs on both
        ' sides means negative positions compare by magnitude.
        If System.Math.Abs(iSearchpos) <= System.Math.Abs(iStop) Then
            getKeywordArray(zKey, zGrid, iSect, System.Math.Abs(iStop) * -1, True, sarr, qFound, qSucc)
        Else
            getKeywordArray(zKey, zGrid, iSect, iSearchpos, False, sarr, qFound, qSucc)
        End If

        ' qOK mirrors getKeywordArray's result, which is True only when the keyword or a matching
        ' modify row was found.
        qOK = qSucc
Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - getProcessedArray", qSucc)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Builds the region-number array named by column 21 of modify row iModify into sarr, which
    ''' callers pass as sREGNUM_AG. It reports the chosen keyword in zArray and records iStop in
    ''' iREGNUMPos_G when the keyword is found.
    ''' </summary>
    Public Sub getREGNUMArray(ByRef zGrid As String, ByRef iSect As Integer, ByRef iStop As Integer, ByRef sarr(,,) As Single, ByRef zArray As String, ByRef iModify As Integer, ByRef qFound As Boolean, ByRef qOK As Boolean)

        Dim iImax, jImax, kImax, iIMEXSect As Integer
        Dim qSpecial As Boolean
        Dim ip2Keep As String
        Dim zKey As String

        qOK = False
        On Error GoTo Err_
        Const zType As String = ""
        Call recordEclipseKeys.getGridDimensions(zGrid, zType, iImax, jImax, kImax, qSpecial)
        ' sarr is sized to the full grid before the region keyword is read, so region arrays
        ' always match the grid dimensions.
        Call allocate3DSingleArray(iImax, jImax, kImax, True, 1, sarr, qSpecial)

        ' Modify rows are 1-based for callers but stored 0-based, hence iModify - 1. A numeric
        ' column 21 leaves ip2Keep unset, which falls through to MULTNUM below.
        If Not IsNumeric(vModify_AG(21, iModify - 1)) Then
            ip2Keep = vModify_AG(21, iModify - 1)
        End If
        ' Both the short code and the full name select a keyword. "F" or "FLUXNUM" gives FLUXNUM,
        ' "O" or "OPERNUM" gives OPERNUM, and anything else, including blank, gives MULTNUM.
        If ip2Keep = "F" Or ip2Keep = "FLUXNUM" Then

            zKey = "FLUXNUM"
            Call getProcessedArray(zKey, zGrid, iSect, iStop, sarr, qFound, qSpecial)

            If qFound Then
                iREGNUMPos_G = iStop
                zArray = "FLUXNUM"
            End If

        ElseIf ip2Keep = "O" Or ip2Keep = "OPERNUM" Then
            zKey = "OPERNUM"
            Call getProcessedArray(zKey, zGrid, iSect, iStop, sarr, qFound, qSpecial)

            If qFound Then
                iREGNUMPos_G = iStop
                zArray = "OPERNUM"
            End If

        Else
            zKey = "MULTNUM"
            Call getProcessedArray(zKey, zGrid, iSect, iStop, sarr, qFound, qSpecial)

            If qFound Then
                iREGNUMPos_G = iStop
                zArray = "MULTNUM"
            End If
        End If

        ' qSpecial here holds getProcessedArray's success flag, so the region build succeeds only
        ' if that inner keyword build did.
        qOK = qSpecial

Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - getREGNUMArray", qSpecial)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Tells whether modify row iModify lies at or before the search position. Column 9 of the row
    ''' is compared with the magnitude of iSearchPos.
    ''' </summary>
    Public Function ProcessModify(ByRef iModify As Integer, ByRef iSearchPos As Integer) As Boolean

        Dim qSpecial As Boolean

        On Error GoTo Err_
        ProcessModify = False

        ' With Option Strict Off, the table cell is compared late-bound. For example, column 9 =
        ' 40 and iSearchPos = -50 gives 40 <= 50, so the result is True. A non-numeric cell raises
        ' an error and the result stays False.
        If vModify_AG(9, iModify - 1) <= System.Math.Abs(iSearchPos) Then
            ProcessModify = True
        Else : ProcessModify = False
        End If
Exit_:
        Exit Function
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - ProcessModify", qSpecial)
        Resume Exit_
    End Function

    ''' <summary>
    ''' Fills sOutArr3d for keyword zEclipse on grid zGrid. Steps: specials overlay, the keyword's
    ''' own box of values, modify-table rows, then value checks. qAccumulate and iSearchPos limit
    ''' which position-dependent modify rows apply. zEclipse and zGrid must be upper case, because
    ''' table cells are uppercased before comparison.
    ''' </summary>
    Public Sub getKeywordArray(ByVal zEclipse As String, ByVal zGrid As String, ByVal iSect As Integer, ByVal iSearchPos As Integer, ByVal qAccumulate As Boolean, ByRef sOutArr3d(,,) As Single, ByRef qFound As Boolean, ByRef qOK As Boolean)

        Dim iModify, iStartPos, iEndPos, iKWord As Integer
        Dim ia1k, iaDir, iaDiff, n, ip1, jp1, kp1, i, k, iDiff As Integer
        Dim zNew As String
        Dim iKOffset, iKOffset2 As Integer
        Dim qSpecial, qMV As Boolean
        Dim iREGNUM As Integer
        Dim zGrid2, zString, zRegType, zImexSect, zImexSect2, zImexKey As String
        Dim aBuff As Boolean
        Dim sWork3D(,,) As Single
        Dim zType As String
        Dim sDiff() As Single
        Dim Ntmp3, Ntmp4, iDirtmp As Integer
        Dim r2sect As Integer
        Dim qDX, qDY, qTranz As Boolean
        Dim BoxStrt, BoxEnd As Boolean
        Dim zWhole As String
        Dim zOp, ip2Keep As String
        Dim zMsg As String

        qOK = False
        On Error GoTo Err_
        zType = ""
        zGrid2 = ""
        zString = ""
        zNew = False
        ' Work buffers start minimal; sWork3D is resized to the grid only when a COPY or COPYREG
        ' row needs it.
        ReDim sWork3D(0, 0, 0)
        ReDim sDiff(0)
        qFound = False
        zWhole = zEclipse

        ' ********************************************************************
        ' First, overlay GLOBAL array on the initialized one where necessary
        ' ********************************************************************

        Call CheckforSpecials(zGrid, zEclipse, iSect, sOutArr3d, qMV, qSpecial)

        ' A position above zero means the keyword itself appears in the input. When it does not,
        ' the array keeps only the specials overlay and any modify rows below.
        iStartPos = getKwordPos(zEclipse, zGrid)

        If iStartPos > 0 Then

            Call getEclipseKeywordLimits(iStartPos, iKOffset, iEndPos, iKOffset2, iModify, qSpecial)

            ' ********************************************************************
            ' Then, get a kword array
            ' ********************************************************************

            Call getCurrentBoxSize(iKOffset, ia1k, iaDir, iaDiff, n, qSpecial)

            ' The -99999 fill marks cells the keyword did not supply; TranslateKeywordArray and
            ' TranslateRefinedArray later look for this value.
            Call AllocateSingleArray(n, True, -99999, sDiff, qSpecial)

            Call getEclipseArray(iKOffset, n, sDiff, iModify, qSpecial)
            ' The values read for the current box are placed using the box origin globals
            ' iboxXL_G, iboxYL_G and iboxZL_G.
            Call copyArrayBox(sDiff, 1, ia1k, 1, iaDir, 1, iaDiff, iboxXL_G, iboxYL_G, iboxZL_G, sOutArr3d, qSpecial)

            If Not qFound Then
                qFound = True
            End If
        End If

        ' This overwrites the box sizes with the full grid dimensions, which are needed to size
        ' sWork3D for copy rows.
        Call getGridDimensions(zGrid, zType, ia1k, iaDir, iaDiff, qSpecial)

        ' Rows are applied in table order, so a later row acts on the result of earlier ones.
        For iKWord = 1 To nModify_G

            ' ********************************************************************
            ' Second, Modify the array if necessary
            ' ********************************************************************

            If Not String.IsNullOrEmpty((vModify_AG(0, iKWord - 1))) And Not String.IsNullOrEmpty((vModify_AG(12, iKWord - 1))) Then ' flag for no modification
                ' Column 0 is the target keyword and column 12 the grid. A matching row marks the
                ' keyword found even when its method column is empty or unrecognised.
                If (vModify_AG(0, iKWord - 1).ToUpper = zEclipse) And (vModify_AG(12, iKWord - 1).ToUpper = zGrid) Then ' if keywords and grids match
                    qFound = True
                    If Not String.IsNullOrEmpty((vModify_AG(2, iKWord - 1))) Then ' check whether there the method column is empty
                        If vModify_AG(2, iKWord - 1) = "GET" Then ' if "GET"
                            ' GET, EQUALS, the arithmetic methods and the region methods need both
                            ' a row position within the search position and qAccumulate. MAXVALUE,
                            ' MINVALUE and COPYBOX check only the position.
                            If ProcessModify(iKWord, iSearchPos) And qAccumulate Then
                                Call setUpArrayFromZMODIFYGET(iKWord, sOutArr3d, qSpecial)
                            End If
                        ElseIf vModify_AG(2, iKWord - 1) = "EQUALS" Then ' if "EQUALS"
                            If ProcessModify(iKWord, iSearchPos) And qAccumulate Then
                                Call SetUpArrayFromZMODIFY(iKWord, sREGNUM_AG, sOutArr3d, qSpecial)
                            End If
                        ElseIf vModify_AG(2, iKWord - 1) = "ADD" Or vModify_AG(2, iKWord - 1) = "MULTIPLY" Or vModify_AG(2, iKWord - 1) = "MULTFLT" Then ' if "ADD" or "MULTIPLY" or "MULTFLT"
                            ' For DX, DY and DZ, ADD, MULTIPLY and MULTFLT rows are applied
                            ' regardless of position and qAccumulate.
                            If (zEclipse = "DX") Or (zEclipse = "DY") Or (zEclipse = "DZ") Then
                                Call SetUpArrayFromZMODIFY(iKWord, sREGNUM_AG, sOutArr3d, qSpecial)
                            ElseIf ProcessModify(iKWord, iSearchPos) And qAccumulate Then
                                Call SetUpArrayFromZMODIFY(iKWord, sREGNUM_AG, sOutArr3d, qSpecial)
                            End If
                        ElseIf vModify_AG(2, iKWord - 1) = "MAXVALUE" Or vModify_AG(2, iKWord - 1) = "MINVALUE" Then
                            If ProcessModify(iKWord, iSearchPos) Then
                                Call SetUpArrayFromZMODIFY(iKWord, sREGNUM_AG, sOutArr3d, qSpecial)
                            End If
                        ElseIf vModify_AG(2, iKWord - 1) = "ADDREG" Or vModify_AG(2, iKWord - 1) = "MULTIREG" Or vModify_AG(2, iKWord - 1) = "EQUALREG" Then
                            If ProcessModify(iKWord, iSearchPos) And qAccumulate Then
                                ' Region methods first rebuild sREGNUM_AG with the region keyword
                                ' up to the same search position; SetUpArrayFromZMODIFY then reads
                                ' that shared array.
                                Call getREGNUMArray(zGrid, iSect, iSearchPos, sREGNUM_AG, zString, iKWord, aBuff, qSpecial)
                                Call SetUpArrayFromZMODIFY(iKWord, sREGNUM_AG, sOutArr3d, qSpecial)
                            End If
                        ElseIf vModify_AG(2, iKWord - 1).ToUpper = "COPYBOX" Then
                            ' Only COPYBOX is matched case-insensitively; the other method names
                            ' must already be upper case in the table.
                            If ProcessModify(iKWord, iSearchPos) Then
                                Call Copy3dBox(iKWord, sREGNUM_AG, sOutArr3d, sOutArr3d, qSpecial)
                            End If
                        End If
                    End If
                Else ' if keywords and grids do not match
                    ' Here this keyword is the destination in column 1, and column 0 names the
                    ' source keyword to copy from.
                    If Not String.IsNullOrEmpty(vModify_AG(1, iKWord - 1)) Then
                        If (vModify_AG(1, iKWord - 1).ToString.ToUpper = zEclipse) And (vModify_AG(12, iKWord - 1).ToUpper = zGrid) Then ' if there is a grid
                            If ProcessModify(iKWord, iSearchPos) And qAccumulate Then
                                If Not String.IsNullOrEmpty(vModify_AG(2, iKWord - 1)) Then ' check whether there the method column is empty
                                    If vModify_AG(2, iKWord - 1).ToUpper = "COPY" Or vModify_AG(2, iKWord - 1).ToUpper = "COPYREG" Then
                                        zGrid2 = vModify_AG(0, iKWord - 1)
                                        iDiff = System.Math.Abs(vModify_AG(9, iKWord - 1))
                                        ' The source keyword is located from the magnitude of the
                                        ' row's column 9 position, and that location becomes the
                                        ' search position for the nested build.
                                        iStartPos = getLastKRecPos(zGrid2, zGrid, iDiff)
                                        ReDim sWork3D(ia1k - 1, iaDir - 1, iaDiff - 1)
                                        ' Seeding sWork3D with the current destination values
                                        ' means cells the source does not cover keep their
                                        ' existing values after the copy back.
                                        Call Copy3dBox(iKWord, sREGNUM_AG, sOutArr3d, sWork3D, qSpecial)
                                        ' The recursive call builds the source keyword with its
                                        ' own modify rows applied, always with accumulation on.
                                        Call getKeywordArray(zGrid2, zGrid, iSect, iStartPos, True, sWork3D, aBuff, qSpecial)
                                        If vModify_AG(2, iKWord - 1).ToUpper = "COPY" Then
                                            Call Copy3dBox(iKWord, sREGNUM_AG, sWork3D, sOutArr3d, qSpecial)
                                        Else
                                            ' COPYREG rebuilds sREGNUM_AG before copying back, so
                                            ' Copy3dBox can select cells by region.
                                            Call getREGNUMArray(zGrid, iSect, iSearchPos, sREGNUM_AG, zString, iKWord, aBuff, qSpecial)
                                            Call Copy3dBox(iKWord, sREGNUM_AG, sWork3D, sOutArr3d, qSpecial)
                                        End If
                                    End If
                                    ' Any destination row with a non-empty method column marks the
                                    ' keyword found, whichever method it names.
                                    qFound = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Dimensions are re-read from the array's bounds so the checks cover whatever size
        ' sOutArr3d ended up with.
        ia1k = UBound(sOutArr3d, 1) + 1
        iaDir = UBound(sOutArr3d, 2) + 1
        iaDiff = UBound(sOutArr3d, 3) + 1

        ' ********************************************************************
        ' Last, Do some checking
        ' ********************************************************************

        'Added 11/30/2005 - to check that PORO is in the range of 0-1
        zNew = False
        ' Porosity values above 1 are set to 0.999; for example, 1.2 becomes 0.999 while 1.0 is
        ' kept.
        If zWhole = "PORO" Then
            For i = 1 To ia1k
                For k = 1 To iaDir
                    For kp1 = 1 To iaDiff
                        If sOutArr3d(i - 1, k - 1, kp1 - 1) > 1 Then
                            sOutArr3d(i - 1, k - 1, kp1 - 1) = 0.999
                            zNew = True
                        End If
                    Next
                Next
            Next
        End If

        If zNew Then
            zMsg = "WARNING: Porosity is out of allowed range 0-0.999. All the values larger than 1 have been changed to 0.999."

            ' The warning appears as a message box only when qSilent_G is False, but it is always
            ' written to the debug log.
            If Not qSilent_G Then MsgBox(zMsg)
            Call DataImporterDebug("DEBUG", zMsg, qSpecial)
        End If

        zNew = False
        ' In region-number arrays, zero cells get one more than that region type's count. For
        ' example, nRMULT_G = 3 turns zero MULTNUM cells into 4.
        If (zWhole = "MULTNUM") Or (zWhole = "FLUXNUM") Or (zWhole = "OPERNUM") Then
            If zWhole = "MULTNUM" Then
                ip1 = nRMULT_G
            ElseIf zWhole = "FLUXNUM" Then
                ip1 = nTFREG_G
            Else
                ip1 = nOPEREG_G
            End If
            For i = 1 To ia1k
                For k = 1 To iaDir
                    For kp1 = 1 To iaDiff
                        If sOutArr3d(i - 1, k - 1, kp1 - 1) = 0 Then
                            sOutArr3d(i - 1, k - 1, kp1 - 1) = ip1 + 1
                            zNew = True
                        End If
                    Next
                Next
            Next

            If zNew Then
                zMsg = "WARNING: Zero value is found in the Eclipse keyword " & zWhole & ", which is changed to " & (ip1 + 1).ToString & "."

                If Not qSilent_G Then MsgBox(zMsg)
                Call DataImporterDebug("DEBUG", zMsg, qSpecial)
            End If
        End If

        ' Success means something was found: the keyword itself, or a matching modify row.
        qOK = qFound

Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - getKeyWordArray", qSpecial)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Writes a finished keyword array. It converts the -99999 fill with sMissing_G, maps the
    ''' keyword through getImexEquivalent, then hands the result to TranslateKwordArray or, for DX
    ''' and DY, TransLateEclipseKeyDXY.
    ''' </summary>
    Public Sub TranslateKeywordArray(ByRef zKey As String, ByRef zGrid As String, ByRef iSect As Integer, ByRef iLastCopyPos As Integer, ByRef sArr3d(,,) As Single, ByRef qDoMods As Boolean, ByRef qByArray As Boolean, ByRef qOK As Boolean)

        Dim zKey2, zKey3, zString, zImexKey As String
        Dim k1 As Integer
        Dim k2 As Integer
        Dim ia1k, iaDir, iaDiff, isectImex As Integer
        Dim qSpecial As Boolean
        Dim n2 As Integer
        Dim qDualPoro As Boolean
        Dim sArr3d2(,,) As Single

        qOK = False
        On Error GoTo Err_
        zKey2 = ""
        zString = ""
        zKey3 = ""
        ReDim sArr3d2(0, 0, 0)
        Call getGridDimensions(zGrid, zKey3, ia1k, iaDir, iaDiff, qSpecial)
        Call getImexEquivalent(zKey, iSect, zKey2, isectImex, qSpecial)

        ' The -99999 fill from getKeywordArray is passed along with sMissing_G before any values
        ' are written.
        Call process3DSingleArray(-99999, sMissing_G, sArr3d, qSpecial)

        If QDPORO_G Then
            ' In dual porosity, the lower half of the layers is the matrix. For example, iaDiff =
            ' 20 gives k1 = 10: layers 1 to 10 are matrix and 11 to 20 fracture.
            k1 = iaDiff \ 2
            qDualPoro = checkIfDualPoroArray(iSect, zKey)

            Call allocate3DSingleArray(ia1k, iaDir, k1, False, 0, sArr3d2, qSpecial)
            Call copy3DArrayBox(sArr3d, 1, ia1k, 1, iaDir, 1, k1, 1, 1, 1, sArr3d2, qSpecial)

            If qDualPoro Then
                ' Arrays that checkIfDualPoroArray accepts are labelled *MATRIX, and only those
                ' also get a *FRACTURE section. Other arrays write just the first half as *ALL.
                zString = zKey2 & " *MATRIX *ALL"
            Else
                zString = zKey2 & " *ALL"
            End If

            Call TranslateKwordArray(zKey, zGrid, iLastCopyPos, zString, isectImex, sArr3d2, _
                     qDoMods, qByArray, qSpecial, False)

            If qDualPoro Then
                k2 = k1 + 1
                ' The fracture half reuses sArr3d2, which already has k1 layers.
                Call copy3DArrayBox(sArr3d, 1, ia1k, 1, iaDir, k2, iaDiff, 1, 1, 1, sArr3d2, qSpecial)
                zString = zKey2 & " *FRACTURE *ALL"
                Call TranslateKwordArray(zKey, zGrid, iLastCopyPos, zString, isectImex, sArr3d2, _
                    qDoMods, qByArray, qSpecial, False)
            End If
        Else
            ' DX and DY go to their own writer with the bare mapped keyword and no *ALL suffix.
            If (zKey = "DX") Or (zKey = "DY") Then
                zString = zKey2
                Call TransLateEclipseKeyDXY(zKey, zGrid, iLastCopyPos, zString, isectImex, _
                    sArr3d, qDoMods, qByArray, qSpecial)
            Else
                zString = zKey2 & " *ALL"
                Call TranslateKwordArray(zKey, zGrid, iLastCopyPos, zString, isectImex, sArr3d, _
                     qDoMods, qByArray, qSpecial, False)
            End If
        End If 'QDPORO_G
        ' qOK reports only that no runtime error occurred; the inner success flags collected in
        ' qSpecial are not checked.
        qOK = True
Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - TransLateKeywordArray", qSpecial)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Flattens the array and writes the keyword line and values. It then builds modification text,
    ''' either one line from CreateStarModLine or per-array lines from CreateArrayStarModLines.
    ''' checkArrayValues runs on the flattened values together with that text before the text is
    ''' written.
    ''' </summary>
    Public Sub TranslateKwordArray(ByRef zKey As String, ByRef zGrid As String, ByRef iLastCopyPos As Integer, _
    ByRef zImexKey As String, ByRef IMEXSect As Integer, ByRef sArr3d(,,) As Single, _
    ByRef qDoMods As Boolean, ByRef qByArray As Boolean, ByRef qOK As Boolean, _
    Optional ByRef qDualPoro As Boolean = False)

        Dim dArr(0) As Single
        Dim ijk As Integer
        Dim iback, idir1, idir2 As Integer
        Dim isType As Boolean
        Dim zString, zStarModExpanded, zKey2 As String
        Dim zType As String
        Dim n2, ia1k, iaDir, iaDiff As Integer
        Dim qSpecial1 As Boolean
        Dim sArrTmp(,,) As Single
        Dim k1, k2 As Integer
        Dim zTmpKey As String

        qOK = False
        On Error GoTo Err_
        zStarModExpanded = ""
        zString = ""
        zType = ""

        Call getGridDimensions(zGrid, zType, ia1k, iaDir, iaDiff, qSpecial1)
        Call put3DSingleArray(sArr3d, dArr, qSpecial1)

        ijk = 0
        iback = 0
        idir1 = 0
        zTmpKey = ""
        n2 = 0

        Call TransLateToken(ijk, iback, idir1, zImexKey, zTmpKey, n2, zString, IMEXSect, k1, k2, qSpecial1)

        ' n2 is taken from dArr's upper bound after put3DSingleArray has filled it, so it counts
        ' every flattened cell.
        n2 = UBound(dArr) + 1
        Call TransLateArray(dArr, n2, IMEXSect, qSpecial1)

        zStarModExpanded = ""
        ' When qDoMods is False, zStarModExpanded stays empty, so the second token call receives
        ' no modification text.
        If Not qByArray Then
            If qDoMods Then
                zStarModExpanded = CreateStarModLine(zKey, iLastCopyPos)
            End If
        Else
            If qDoMods Then
                isType = False ' zKey is not a region regridded array
                Call allocate3DSingleArray(ia1k, iaDir, iaDiff, False, 1, sArrTmp, qSpecial1)
                zStarModExpanded = CreateArrayStarModLines(zKey, zGrid, iLastCopyPos, sArrTmp, qSpecial1)
            End If
        End If
        Call checkArrayValues(zKey, zGrid, dArr, zStarModExpanded, qSpecial1, False)

        ' All token arguments are reset to zero or empty, so the different argument order in the
        ' next call has the same effect; only the fourth argument carries text.
        n2 = 0
        idir1 = 0
        iback = 0
        zString = ""
        ijk = 0
        zTmpKey = ""

        Call TransLateToken(n2, idir1, iback, zStarModExpanded, zString, ijk, zTmpKey, IMEXSect, k1, k2, qSpecial1)

        qOK = True

Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - TransLatekwordArray", qSpecial1)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Writes arrays that need special handling. In dual porosity, each half is written in IJK form
    ''' only if at least one cell differs from sMissing_G. Otherwise the whole array is written as
    ''' *ALL values.
    ''' </summary>
    Public Sub TranslateSpecialKeywordArray(ByRef zKey As String, ByRef zGrid As String, ByRef iSect As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        Dim zKey2 As String
        Dim i, k, kp1, k1, k2, isectImex As Integer
        Dim qSpecial, define, qDualPoro As Boolean
        Dim B(,,) As Single
        Dim ia1k, iaDir, iaDiff, iaKtot As Integer
        Dim dArr() As Single
        Dim iLyrDiff() As Integer
        Dim idir3 As Integer
        Dim sMissing As Single
        Dim zOP As String
        Dim dArr0(,) As Single
        Dim zOp0 As String
        Dim zType, zString As String

        qOK = False
        On Error GoTo Err_
        zKey2 = ""
        zString = ""
        zOP = ""
        zType = ""
        zOp0 = ""
        ReDim dArr(0)
        ReDim B(0, 0, 0)

        Call getGridDimensions(zGrid, zType, ia1k, iaDir, iaKtot, qSpecial)

        k1 = iSections_AG(1, 2)
        Dim s3() As Integer

        If CheckIfSpecialArray(zKey, iSect) Then
            sMissing = DefaultArrayValue(zKey, iSect)
        End If

        Call getImexEquivalent(zKey, iSect, zKey2, isectImex, qSpecial)

        ' MULTPV in section 3 returns at once with nothing written and qOK still False.
        If zKey = "MULTPV" Then
            If iSect = 3 Then Exit Sub
        End If

        If QDPORO_G Then
            k2 = iaKtot \ 2
            qDualPoro = checkIfDualPoroArray(iSect, zKey)

            ' B holds one porosity half, k2 = iaKtot \ 2 layers, and starts filled with
            ' sMissing_G.
            Call allocate3DSingleArray(ia1k, iaDir, k2, True, sMissing_G, B, qSpecial)
            Call copy3DArrayBox(sArr3d, 1, ia1k, 1, iaDir, 1, k2, 1, 1, 1, B, qSpecial)

            zString = zKey2 & " *MATRIX *IJK"

            ' define stays True only if every matrix cell equals sMissing_G. The first differing
            ' cell clears it, and the three Exit For checks leave all three loops.
            define = True

            For i = 1 To ia1k
                For k = 1 To iaDir
                    For kp1 = 1 To k2
                        If B(i - 1, k - 1, kp1 - 1) <> sMissing_G Then
                            define = False
                            Exit For
                        End If
                    Next
                    If Not define Then Exit For
                Next
                If Not define Then Exit For
            Next

            ' An all-missing half writes nothing at all, not even its keyword line.
            If Not define Then
                Call TranslateSpecialKwordArray(zGrid, zString, isectImex, B, zType, zOP, qSpecial)
            End If

            If qDualPoro Then
                k1 = k2 + 1
                ' The fracture half reuses B. Only its first k2 layers are scanned, matching the
                ' matrix half's size.
                Call copy3DArrayBox(sArr3d, 1, ia1k, 1, iaDir, k1, iaKtot, 1, 1, 1, B, qSpecial)
                define = True

                For i = 1 To ia1k
                    For k = 1 To iaDir
                        For kp1 = 1 To k2
                            If B(i - 1, k - 1, kp1 - 1) <> sMissing_G Then
                                define = False
                                Exit For
                            End If
                        Next
                        If Not define Then Exit For
                    Next
                    If Not define Then Exit For
                Next

                If Not define Then
                    zString = zKey2 & " *FRACTURE *IJK"
                    Call TranslateSpecialKwordArray(zGrid, zString, isectImex, B, zType, zOP, qSpecial)
                End If
            End If
        Else
            ' Without dual porosity, the whole flattened array is written under *ALL.
            zString = zKey2 & " *ALL"
            Call put3DSingleArray(sArr3d, dArr, qSpecial)
            Call TransLateToken(0, 0, 0, zString, "", 0, "", isectImex, iaDiff, idir3, qSpecial)
            Call TransLateArray(dArr, UBound(dArr) + 1, isectImex, qSpecial)
        End If

        qOK = True
Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - TranslateSpecialKeyWordArray", qSpecial)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Writes one array in the special line format. It flattens the values, writes the keyword
    ''' token, converts the values into rows of jjk with processArrayToLines, and passes those rows
    ''' to TransLateSpecialMod.
    ''' </summary>
    Public Sub TranslateSpecialKwordArray(ByRef zGrid As String, ByRef zImexKey As String, ByRef iImexSect As Integer, ByRef sArr3d(,,) As Single, ByRef zType As String, ByRef zOP As String, ByRef qOK As Boolean)

        Dim iStopImex As Integer
        Dim ia1k, iaDir, iaKtot As Integer
        Dim iSect, iDim1, iDim2, nLines As Integer
        Dim zString, zKey3, zGridType As String
        Dim qSpecial As Boolean
        Dim dmm() As Single
        Dim jjk(,) As Single
        Dim jArr() As Single

        qOK = False
        On Error GoTo Err_
        zKey3 = ""
        zString = ""
        zGridType = ""
        ReDim dmm(0)
        ReDim jjk(0, 0)

        Call getGridDimensions(zGrid, zGridType, ia1k, iaDir, iaKtot, qSpecial)

        ' Under dual porosity, callers pass one half of the layers, so the layer count is halved
        ' to match the array.
        If QDPORO_G Then
            iaKtot = iaKtot \ 2
        End If

        Call put3DSingleArray(sArr3d, dmm, qSpecial)

        iStopImex = UBound(dmm) + 1
        ' The token and special mod lines are emitted under section 2, set here.
        iSect = 2

        Call TransLateToken(0, 0, 0, zImexKey, "", 0, "", iSect, iDim1, iDim2, qSpecial)

        Call processArrayToLines(dmm, ia1k, iaDir, iaKtot, jjk, nLines, qSpecial)

        Call TransLateSpecialMod(jjk, nLines, zOP, iSect, qSpecial)

        qOK = True
Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - TranslateSpecialKWordArray", qSpecial)
        Resume Exit_
    End Sub

    ''' <summary>
    ''' Writes an array for the refined grid named zGrid, using an *SBG header with the grid name
    ''' quoted.
    ''' </summary>
    Public Sub TranslateRefinedArray(ByRef zKey As String, ByRef zGrid As String, ByRef iSect As Integer, ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)

        Dim zKey2 As String
        Dim i As Integer
        Dim ia1k, iaDir, iaDiff As Integer
        Dim qSpecial As Boolean
        Dim n2 As Integer
        Dim dArr() As Single
        Dim sarr3dworkcopy(,,) As Single
        Dim isectImex As Integer
        Dim zString As String

        qOK = False
        On Error GoTo Err_
        zKey2 = ""
        zString = ""
        ReDim dArr(0)
        ReDim sarr3dworkcopy(0, 0, 0)

        Call getImexEquivalent(zKey, iSect, zKey2, isectImex, qSpecial)
        ' For example, mapped key PERMI and grid LGR1 give "PERMI *SBG 'LGR1'    *ALL".
        zString = zKey2 & " *SBG '" & zGrid & "'    *ALL"

        Call TransLateToken(0, 0, 0, zString, "", 0, "", isectImex, ia1k, iaDir, qSpecial)

        Call put3DSingleArray(sArr3d, dArr, qSpecial)

        n2 = UBound(dArr) + 1

        ' Cells still holding the -99999 fill are written as -100000000; all other values pass
        ' through unchanged.
        For i = 1 To n2
            If dArr(i - 1) = -99999 Then dArr(i - 1) = -100000000
        Next

        Call TransLateArray(dArr, UBound(dArr) + 1, isectImex, qSpecial)

        qOK = True
Exit_:
        Exit Sub
Err_:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - TranslateRefinedArray", qSpecial)
        Resume Exit_
    End Sub

End Module
