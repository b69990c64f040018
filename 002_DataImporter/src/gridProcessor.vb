' Translates the grid part of an ECLIPSE model into IMEX keywords: fault and directional
' transmissibility multipliers, corner-point COORD and ZCORN geometry, the pinchout array, ACTNUM
' taken from binary grid data, and TOPS or MIDS depths. postProcessGRID drives the main path in a
' fixed order: ECLipse2Imex translates the grid keywords, setGridOffsets sets offsets and the
' scale factor, global corner points are written, then the binary ACTNUM, then the general arrays
' for the global grid and the refine list, then depths. Corner-point data flow from per-grid
' buffers in EclipseDictionaryGlobals through getCornerPoints, an optional origin shift, a reorder
' into one flat array and a write, either to an include file or inline. Shared state lives in
' globals of Ecl2ImexGlobals, ECLipse2Imex, EclipseDictionaryGlobals and CommonProcessor, above
' all the modify-statement table vModify_AG, which several routines scan by column. The check
' functions classify keyword names for the general array code.
Imports DataImporter.OutputFile
Imports DataImporter.reDimArrays
Imports DataImporter.ArrayProcessor
Imports DataImporter.CommonProcessor


''' <summary>
''' Every Sub in this module reports through a ByRef qOK flag. It is set False on entry. A runtime
''' error is logged through DataImporterDebug and resumed at PROC_EXIT, so qOK becomes True only
''' when the body runs to its end. Early Exit Sub paths also leave it False.
''' </summary>
Module gridProcessor
    '-------------------------------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeysMULTFLT(ByRef zGrid As String, ByRef zMULT() As String,
            ByRef nMULT As Int32, ByRef mMULT As Int32, ByRef qOK As Boolean)
        '-
        '- translate the fault transmissibility multipliers
        '-

        Dim K As Int32, I As Int32, J As Int32, N As Int32, qSpecial As Boolean, fltMult As Single
        Dim N3 As Int32, qOK2 As Boolean
        Dim zIMEXKey As String, zKey As String
        Dim zDataSet() As String
        Dim ttemp As String, zCom As String
        Dim j1 As Int32, j2 As Int32, k1 As Int32, K2 As Int32, I1 As Int32, I2 As Int32, K3 As Int32
        Dim YesChange As Boolean, zdirection As String
        Dim zMULTTEMP As String
        Dim zOldFaultName As String, zFaultName As String, izamount As String

        qOK = False
        On Error GoTo PROC_ERR

        ttemp = ""
        zCom = ""
        zMULTTEMP = ""
        zFaultName = ""
        zOldFaultName = ""
        izamount = ""
        zdirection = ""
        zIMEXKey = ""
        zKey = ""
        ReDim zDataSet(4)

        'if fault option not set then just go
        If ECLipse2Imex.qIncFaults_G = False Then Exit Sub

        '
        nMULT = 0
        ' When faults are switched off the routine returns above, before this point. zMULT, nMULT
        ' and mMULT then stay as the caller passed them and qOK stays False, so a caller such as
        ' TransLateEclipseKeysMULT keeps its own initial nMULT of 0.
        mMULT = 100
        ' zMULT starts with 100 slots, indices 0 to 99. nMULT counts the slots in use and mMULT
        ' the capacity, and both are passed on to the helpers that grow the array.
        ReDim zMULT(mMULT - 1)
        'allowable fault multipliers
        zOldFaultName = ""
        zOldFaultName = ""
        zCom = ""

        ' The outer loop runs over the declared fault names in order and the inner loop over the
        ' whole modify table. Output is therefore grouped by fault, and within one fault it
        ' follows the order of its MULTFLT statements. A statement whose fault name in column 13
        ' matches no listed fault is never written.
        For N = 1 To Ecl2ImexGlobals.NFAULTS_G
            zFaultName = Ecl2ImexGlobals.zFaultName_AG(N - 1)
            'read the number of each name
            For K = 1 To CommonProcessor.nModify_G
                ' Columns of vModify_AG used here: 2 holds the keyword, 13 the fault name, 0 the
                ' direction text, 1 the multiplier value, and 3 to 8 the three index ranges of the
                ' box.
                zKey = CommonProcessor.vModify_AG(2, K - 1)
                If zKey = "MULTFLT" Then
                    YesChange = False
                    If zFaultName = CommonProcessor.vModify_AG(13, K - 1) Then
                        ' The direction suffix comes from the end of column 0. It is two
                        ' characters when the text ends in + or -, otherwise one; for example
                        ' "MULTX-" gives "X-" and "MULTY" gives "Y". When column 0 is empty or a
                        ' single character, izamount keeps what the previous matching statement
                        ' left in it.
                        zdirection = CommonProcessor.vModify_AG(0, K - 1)
                        'now get the direction
                        If Not (String.IsNullOrEmpty(zdirection)) Then
                            If zdirection.Length > 1 Then
                                If zdirection.EndsWith("+") Then
                                    izamount = zdirection.Substring(zdirection.Length - 2, 2)
                                ElseIf zdirection.EndsWith("-") Then
                                    izamount = zdirection.Substring(zdirection.Length - 2, 2)
                                Else
                                    izamount = zdirection.Substring(zdirection.Length - 1, 1)
                                End If
                            End If
                        End If

                        'the multiplier value may change between statements of the same fault
                        Dim oldfltMult As Single = fltMult
                        ' fltMult is declared outside both loops, so oldfltMult is the value of
                        ' the previous MULTFLT statement processed, even one from another fault.
                        ' It starts at 0. CType raises an error for non-numeric text, which ends
                        ' the whole translation at PROC_ERR with qOK False.
                        fltMult = CType(CommonProcessor.vModify_AG(1, K - 1), Single)

                        If fltMult <> oldfltMult Then
                            YesChange = True
                        End If


                        ' A banner and a new keyword line start when the fault name changes or the
                        ' value differs from the previous statement. Example: fault F1 with values
                        ' 0.1, 0.1, 0.5 gets a banner before its first and third statements only.
                        ' The first statement normally gets one because zOldFaultName starts
                        ' empty.
                        If zFaultName <> zOldFaultName Or YesChange = True Then

                            qSpecial = True
                            zDataSet(0) = "**"
                            zDataSet(1) = "** -------------------------------------------------"
                            zDataSet(2) = "** ECLIPSE Fault " + zFaultName + " multipliers (by value " + fltMult.ToString() + ")"
                            zDataSet(3) = "** -------------------------------------------------"
                            zDataSet(4) = "**"
                            zOldFaultName = zFaultName
                            ' YesChange is forced True so that a name change alone, with an
                            ' unchanged value, still writes a fresh keyword line for the new
                            ' fault.
                            YesChange = True
                        Else
                            qSpecial = False
                        End If
                        zCom = izamount


                        '
                        j1 = CommonProcessor.vModify_AG(3, K - 1)
                        ' The box bounds are stored as text and converted implicitly to Int32; a
                        ' non-numeric entry raises an error handled at PROC_ERR.
                        j2 = CommonProcessor.vModify_AG(4, K - 1)
                        k1 = CommonProcessor.vModify_AG(5, K - 1)
                        K2 = CommonProcessor.vModify_AG(6, K - 1)
                        I1 = CommonProcessor.vModify_AG(7, K - 1)
                        I2 = CommonProcessor.vModify_AG(8, K - 1)

                        If YesChange = True Then
                            ' The keyword line joins the IMEX equivalent of the full direction
                            ' text, the fault name in single quotes and the multiplier; fault F1
                            ' with 0.5 gives the keyword, then 'F1', then 0.5.
                            zMULTTEMP = CommonKwords.getImexKwordEquiv(zdirection) + " '" + zFaultName + "' " + fltMult.ToString
                        End If

                        'put down the first lines
                        If qSpecial Then
                            ' The banner must go in ahead of the keyword line. InsertLinesinIMEX
                            ' receives zMULT together with nMULT and mMULT ByRef, so the five
                            ' comment lines are counted in the same buffer.
                            Call ECLipse2Imex.InsertLinesinIMEX(zDataSet, 5, zMULT, nMULT, mMULT, qOK2)
                        End If

                        'now dimension the array and start filling it in
                        If YesChange = True Then
                            ' nMULT is raised before the capacity check, and one extra slot is
                            ' requested, so slot nMULT - 1 exists when the keyword line is stored.
                            nMULT = nMULT + 1
                            fromLibs.checkLoadStringArray(zMULT, nMULT + 1, 100, mMULT, qOK2)
                            zMULT(nMULT - 1) = zMULTTEMP
                        End If

                        Select Case izamount
                            Case "X", "X+"
                                zIMEXKey = " *IDIR+"
                            Case "I", "I+"
                                zIMEXKey = " *IDIR+"
                            Case "X-", "I-"
                                zIMEXKey = " *IDIR-"
                            Case "Y", "Y+"
                                zIMEXKey = " *JDIR+"
                            Case "J", "J+"
                                zIMEXKey = " *JDIR+"
                            Case "Y-", "J-"
                                zIMEXKey = " *JDIR-"
                            Case "Z", "Z+"
                                zIMEXKey = " *KDIR+"
                            Case "K", "K+"
                                zIMEXKey = " *KDIR+"
                            Case "Z-", "K-"
                                zIMEXKey = " *KDIR-"
                        End Select
                        '
                        'dimension the array for the flux boundaries
                        '-
                        '- what we do here is to simply calculate where the fault should
                        '- lay.
                        '-
                        N3 = (j2 - j1 + 1) * (K2 - k1 + 1) * (I2 - I1 + 1)
                        ' N3 is the number of cells in the box; for example ranges 2-3, 1-1 and
                        ' 4-4 give 2 × 1 × 1 = 2. Room for all N3 cell lines is requested before
                        ' the loop stores them.
                        fromLibs.checkLoadStringArray(zMULT, (nMULT + N3), 100, mMULT, qOK2)

                        ' Each cell line lists the loop indices in the column order 3-4, 5-6, 7-8,
                        ' followed by the face flag. With suffix X the example box writes " 2 1 4
                        ' *IDIR+" and then " 3 1 4 *IDIR+". A range whose upper bound is below its
                        ' lower bound writes no cell lines.
                        For I = j1 To j2
                            For J = k1 To K2
                                For K3 = I1 To I2
                                    nMULT = nMULT + 1
                                    ttemp = " " + I.ToString + " " + J.ToString + " " + K3.ToString + zIMEXKey
                                    zMULT(nMULT - 1) = ttemp
                                Next
                            Next
                        Next
                    End If
                End If
            Next  ' loop through each modify statement
        Next


        'success
        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:

        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in TransLateEclipseKeysMULTFLT", qOK2)
        Resume PROC_EXIT

    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    Public Sub addLGRsToGridList(ByRef qOK As Boolean)
        '-
        '- add the local grid refinements to the grid list
        '-
        Dim I As Integer, qSuccess As Boolean

        ' Each entry of xLGRDef_G is keyed by refined-grid name. The grid is registered with
        ' allocateNewGrid and then sized as a CARTESIAN grid from elements 6, 7 and 8 of the
        ' entry's iCarfin array. iCarfin is reached by late binding on the Object value, so a
        ' value without it raises an error handled at PROC_ERR.
        qOK = False
        On Error GoTo PROC_ERR

        For Each de As KeyValuePair(Of String, Object) In Ecl2ImexGlobals.xLGRDef_G
            ' A failed allocation stops the loop at once. Grids registered earlier in the loop
            ' stay registered, and qOK stays False.
            Call recordEclipseKeys.allocateNewGrid(de.Key, I, qSuccess)
            If Not qSuccess Then
                '
                Exit Sub
            End If
            'now allocate the grid array in the called grid
            Call recordEclipseKeys.setGridDimensions(de.Key, "CARTESIAN", de.Value.iCarfin(6), de.Value.iCarfin(7), de.Value.iCarfin(8), qSuccess)

        Next

        'success
        qOK = True
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - addLGRsToGridList", qSuccess)
        ' The handler sits above PROC_EXIT, so Resume PROC_EXIT falls straight through to End Sub.
        Resume PROC_EXIT

PROC_EXIT:
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------
    Public Sub postProcessGRID(ByRef qComments As Boolean, ByRef nTrans As Int32, ByRef nTransKey As Int32, ByRef qOK As Boolean)
        '
        ' - process array data.  note, the translations for all arrays have to be read first, before the arrays
        ' - can be processed.  this is because arrays have dependencies on other arrays
        '
        ' - simplified to only process grid array data for all grids (including LGRs)
        ' - all grid arrays are global.
        ' - set the grid offset
        '-------------------------------------------------------------------------------------------------------------

        Dim qCorner As Boolean, K As Int32

        ' The call order matters. setGridOffsets must run before the corner points are written,
        ' because TransformToUTM and TransformCoordLinesToUTM read iGridOffset_G and the OffsetX_G
        ' and OffSetY_G values it fills.
        qOK = False
        On Error GoTo PROC_ERR

        ' When no GRID section was recorded (qGRID_G False), the routine returns with qOK False
        ' and writes nothing more.
        Call ECLipse2Imex.TransLateEclipseKeysGRID(qCorner)
        If ECLipse2Imex.qGRID_G = False Then
            '
            Exit Sub
        End If


        'set the grid offset
        Call setGridOffsets(qCorner)

        'on the first pass we translate the corner point data
        If ECLipse2Imex.qCorners_G Then
            ' qCorner is passed ByRef as the qOK argument of setGridOffsets and of each later
            ' call. Each call therefore overwrites it with its own success flag.
            Call processCornerPoints("GLOBAL", qCorner)
        End If

        'translate the binary grid data
        Call TransLateEclipseEGRIDArray("GLOBAL", qCorner)

        ' Section-2 arrays are translated for the global grid first and then for each name in
        ' zRefineList, in list order, read by zero-based index K - 1.
        Call CommonProcessor.TransLateEclipseDataArray("GLOBAL", 2, qCorner)


        'translate for each nested grid
        If Ecl2ImexGlobals.nRefineList > 0 Then
            For K = 1 To Ecl2ImexGlobals.nRefineList
                Call CommonProcessor.TransLateEclipseDataArray(Ecl2ImexGlobals.zRefineList(K - 1), 2, qCorner)

            Next
        End If

        ' Depths are handled last, after every general array translation above has run.
        Call TransLateEclipseKeyTOPS("GLOBAL", qCorner)

        'success
        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:

        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - postProcessGRID", qCorner)
        Resume PROC_EXIT

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------
    Public Function checkIfGRIDSpecialArray(ByRef zKey As String) As Boolean
        '
        ' - check for special grid arrays
        '--------------------------------------------------------------------------------------------------
        checkIfGRIDSpecialArray = False

        ' now grid data
        Select Case zKey
            ' Only the exact name MULTPV is special; Select Case compares the whole string.
            Case "MULTPV"
                checkIfGRIDSpecialArray = True
        End Select

    End Function

    '-----------------------------------------------------------
    Public Sub TransLateCOORD(ByRef zGrid As String, ByRef COORD() As Double, ByRef nCoord As Int32, ByRef qOK As Boolean)
        '
        ' - write the COORD array to an include file
        '--------------------------------------------------------------
        Dim I As Int32, J As Int32, N1 As Int32
        Dim temp As String, zCoord As String, zline As String, oFileID As fromLibs.FILETYPE
        Dim k2 As Int32, ttemp As String
        Dim zMaxRepeat As Int32, qOK2 As Boolean, qMultiWord As Boolean
        Dim zKeyword() As String, zCom() As String

        ' COORD is written to its own include file, named from the output file, the grid name and
        ' "coord". The main output only gets an INCLUDE line pointing to that file, followed by a
        ' blank line.
        qOK = False
        On Error GoTo PROC_ERR
        'Include File
        temp = ""
        zCoord = ""
        zline = ""
        ttemp = ""
        ReDim zCom(9)
        oFileID = Nothing

        ' MaxRepeatCount_G is forced to 0 while the array is formatted and restored at PROC_EXIT,
        ' also after an error. A saved value of 0 or less is not restored, so the global is then
        ' left at 0.
        zMaxRepeat = Ecl2ImexGlobals.MaxRepeatCount_G
        Ecl2ImexGlobals.MaxRepeatCount_G = 0

        'create the include file name
        temp = OutputFile.createIncludeFileName(ECLipse2Imex.zOutFile_G, zGrid, "coord", "GRDECL", qOK2, False)


        'Now create the include line
        zCom(0) = "INCLUDE " + Eclipse2ImexSCHEDULE.setWellName(temp)
        zCom(1) = ""

        Call ECLipse2Imex.InsertLines(zCom, 2, 2, qOK2)

        'Now write out the file

        J = nCoord \ 3 + 2
        k2 = 0
        ' The line buffer allows one line per three values plus two, so nCoord = 54 gives 20
        ' slots. Slot 0 holds the keyword, and k2 = 1 marks it as used before
        ' TransLateDoubleArrayToIMEX fills the rest.
        ReDim zKeyword(J - 1)
        If zGrid = "GLOBAL" Then
            zKeyword(0) = "*COORD"
        Else
            zKeyword(0) = "*COORD *RG"
        End If
        k2 = 1

        ' The call fills zKeyword and k2 and sets qMultiWord. When qMultiWord comes back True, the
        ' prepared lines are not written and the raw values are written below instead.
        Call ECLipse2Imex.TransLateDoubleArrayToIMEX(COORD, nCoord, zKeyword, k2, J, qOK2, qMultiWord)

        'output the line as a multiword

        N1 = InStrRev(ECLipse2Imex.zOutFile_G, "\")

        ' The include file goes in the output file's folder. InStrRev gives the 1-based position
        ' of the last backslash, and Substring(0, N1) keeps the folder with that backslash, so
        ' "runs\case.dat" gives "runs\". With no backslash N1 is 0 and the bare include name is
        ' used.
        zCoord = ECLipse2Imex.zOutFile_G.Substring(0, N1) + temp
        Call fromLibs.OpenFileForOutput(zCoord, oFileID, qOK2)


        If qMultiWord Then

            ' Each value is formatted with Format and inserted into a line of 80 spaces at offsets
            ' 1, 14, 27, 40, 53 and 66. J reaches 7 after the sixth value, which flushes the
            ' trimmed line and starts a new one. The loop bound comes from UBound(COORD), so the
            ' whole array is written.
            PrintLine(oFileID.Unit, "*COORD")
            zline = New String(" "c, 80)
            J = 1
            N1 = 1
            For I = 1 To UBound(COORD) + 1
                ttemp = Format(COORD(I - 1))
                J = J + 1
                zline = zline.Insert(N1, ttemp)
                N1 = N1 + 13
                If J > 6 Then
                    N1 = 1
                    J = 1
                    zline = zline.Trim()
                    PrintLine(oFileID.Unit, zline)
                    zline = New String(" "c, 80)
                End If
            Next
            ' The last, partly filled line is written after the loop. When the value count is a
            ' multiple of six, this writes an empty line.
            zline = zline.Trim()


            PrintLine(oFileID.Unit, zline)

        Else
            ' printOut the array
            For I = 1 To k2

                ' Otherwise the k2 lines prepared by TransLateDoubleArrayToIMEX are written,
                ' starting with the keyword line.
                PrintLine(oFileID.Unit, zKeyword(I - 1))
            Next


        End If

        Call fromLibs.CloseFile(oFileID, qOK2)
        'success
        qOK = True
        GoTo PROC_EXIT


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - TransLateCOORD", qOK2)
        Resume PROC_EXIT

PROC_EXIT:
        '
        If zMaxRepeat > 0 Then
            Ecl2ImexGlobals.MaxRepeatCount_G = zMaxRepeat
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------------
    Public Sub TransLateZCORN(ByRef zGrid As String, ByRef SCORN() As Single,
            ByRef NCORN As Int32, ByRef qOK As Boolean)
        '
        ' - write the ZCORN array to an include file
        '-------------------------------------------------------------------------------------------------------------------------
        Dim I As Int32, J As Int32, N1 As Int32, m1 As Int32
        Dim temp As String, zCoord As String, zline As String, oFileID As fromLibs.FILETYPE
        Dim k2 As Int32, ttemp As String
        Dim zMaxRepeat As Int32, qOK2 As Boolean
        Dim zKeyword() As String, zCom() As String

        ' Follows the same include-file scheme as TransLateCOORD, named with "zcorn". SCORN and
        ' NCORN are ByRef, so the halving below changes the caller's array and count.
        qOK = False
        On Error GoTo PROC_ERR
        temp = ""
        zCoord = ""
        zline = ""
        ttemp = ""
        ReDim zCom(9)
        oFileID = Nothing

        zMaxRepeat = Ecl2ImexGlobals.MaxRepeatCount_G
        Ecl2ImexGlobals.MaxRepeatCount_G = 0

        'create the include file name
        temp = OutputFile.createIncludeFileName(ECLipse2Imex.zOutFile_G, zGrid, "zcorn", "GRDECL", qOK2, False)


        'Now create the include line
        zCom(0) = "INCLUDE " + Eclipse2ImexSCHEDULE.setWellName(temp)
        zCom(1) = ""

        Call ECLipse2Imex.InsertLines(zCom, 2, 2, qOK2)

        'Now write out the file
        If Ecl2ImexGlobals.QDPORO_G Then
            ' With dual porosity only the first half of the corner values is kept. For example,
            ' 8000 values become 4000, and ReDim Preserve drops the rest.
            NCORN = NCORN \ 2
            ReDim Preserve SCORN(NCORN - 1)
        End If
        ' The buffer allows one line per five values plus two, so 4000 values give 802 slots.
        J = NCORN \ 5 + 2
        k2 = 0

        ReDim zKeyword(J - 1)

        If zGrid = "GLOBAL" Then
            zKeyword(0) = "*ZCORN"
        Else
            zKeyword(0) = "*ZCORN *RG"
        End If
        k2 = 1

        Dim qMultiWord As Boolean

        ' Above one million values, the line-buffer translation is skipped and the six-per-line
        ' writer below is used directly.
        If NCORN > 1000000 Then
            qMultiWord = True
        Else
            Call ECLipse2Imex.TransLateArrayToIMEX(SCORN, NCORN, zKeyword, k2, J, qOK2, qMultiWord)
        End If


        ' The folder is taken from the output file the same way as in TransLateCOORD.
        m1 = InStrRev(ECLipse2Imex.zOutFile_G, "\")
        zCoord = ECLipse2Imex.zOutFile_G.Substring(0, m1) + temp


        Call fromLibs.OpenFileForOutput(zCoord, oFileID, qOK2)


        ' Values are written six per line as in TransLateCOORD. The loop uses UBound(SCORN), so
        ' after a dual-porosity ReDim it writes the halved array.
        If qMultiWord Then
            PrintLine(oFileID.Unit, "*ZCORN")
            zline = New String(" "c, 80)
            J = 1
            N1 = 1
            For I = 1 To UBound(SCORN) + 1
                ttemp = Format(SCORN(I - 1))
                J = J + 1
                zline = zline.Insert(N1, ttemp)
                N1 = N1 + 13
                If J > 6 Then
                    N1 = 1
                    J = 1
                    zline = zline.Trim()
                    PrintLine(oFileID.Unit, zline)
                    zline = New String(" "c, 80)
                End If
            Next
            zline = zline.Trim()


            PrintLine(oFileID.Unit, zline)

        Else
            ' printOut the array
            For I = 1 To k2

                PrintLine(oFileID.Unit, zKeyword(I - 1))
            Next


        End If
        Call fromLibs.CloseFile(oFileID, qOK2)
        'success
        qOK = True
        GoTo PROC_EXIT


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - TransLateZCORN", qOK2)
        Resume PROC_EXIT

PROC_EXIT:
        '
        If zMaxRepeat > 0 Then
            Ecl2ImexGlobals.MaxRepeatCount_G = zMaxRepeat
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Sub TransLatePINCHOUTArray(ByRef qOK As Boolean)
        '
        ' - build the pinchout array from the ACTNUM, thickness and pore volume data
        '
        ' - cells marked inactive and thinner than the pinchout thickness are pinched out.
        ' - with the GAP option the pore volume is checked against the minimum pore volume,
        ' - giving a unified treatment of matrix and fractures.
        ' - cells thicker than the maximum gap are cleared from ACTNUM.
        '---------------------------------------------------------------------------------------------------------

        Dim I As Int32, J As Int32, K As Int32, N As Int32, zToken As String, zArray As String
        Dim N1 As Int32, N2 As Int32, N4 As Int32, N5 As Int32
        Dim NDIVIX As Int32, NDIVIY As Int32, NDIVIZ As Int32, qOK2 As Boolean
        Dim qFound As Boolean, nArrPos As Int32
        Dim ZMIN As Single, dblThick As Double

        ' sPinchout receives the final flattened flags. sDZ here is a per-cell flag array that
        ' starts at 1.0 and is set to 0.0 or 1.0 by the rules below; sGRO holds ACTNUM.
        Dim sPinchout(0) As Single
        Dim sGRO(0, 0, 0) As Single
        Dim sNTG(0, 0, 0) As Single
        Dim sPORO(0, 0, 0) As Single
        Dim sTempPV(0, 0, 0) As Single
        Dim sDZ(0, 0, 0) As Single
        Dim sMULTPV(0, 0, 0) As Single
        Dim sPoreVol(0, 0, 0) As Single

        qOK = False
        On Error GoTo PROC_ERR

        zToken = ""
        ' The dimensions come from the global NDIVIX_G, NDIVIY_G and NDIVIZ_G, and "GLOBAL" is
        ' used for the modify statements, so the routine works on the global grid.
        NDIVIX = Ecl2ImexGlobals.NDIVIX_G
        NDIVIY = Ecl2ImexGlobals.NDIVIY_G
        NDIVIZ = Ecl2ImexGlobals.NDIVIZ_G


        ' Each allocate3DSingleArray call gives a fill value: 1.0 for the flags, NTG and MULTPV,
        ' 0.0 for ACTNUM, PORO and the temporary box, and -99999 for the pore volume.
        Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sDZ, qOK2)

        'get the ACTNUM array data
        nArrPos = CommonProcessor.getProcessArrayStopPos(2, "ACTNUM")
        Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 0.0F, sGRO, qOK2)

        ' ACTNUM is looked up in the section-2 keyword data up to the stop position nArrPos, and
        ' qFound reports whether it was there.
        Call ArrayProcessor.getKeywordArray("ACTNUM", Ecl2ImexGlobals.zGrid_G, 2, nArrPos, True, sGRO, qFound, qOK2)

        ' Without keyword ACTNUM, the EGRID ACTNUM is copied as NX × NY × NZ singles of 4 bytes
        ' each, unless qACTNUM_G says ACTNUM came from GRDECL. If neither source applies, sGRO
        ' keeps its fill of 0.
        If Not qFound Then
            'take the ACTNUM from the binary grid data
            For N = 1 To EclipseDictionaryGlobals.nEGRIDArrayData_G
                zArray = EclipseDictionaryGlobals.tEGRIDArrayData_AG(N - 1).zArray
                If zArray = "ACTNUM" Then
                    If Not Ecl2ImexGlobals.qACTNUM_G Then
                        Call fromLibs.CopyMemorySingle(sGRO(0, 0, 0), EclipseDictionaryGlobals.tEGRIDArrayData_AG(N - 1).sArray(0), Ecl2ImexGlobals.NDIVIX_G * Ecl2ImexGlobals.NDIVIY_G * Ecl2ImexGlobals.NDIVIZ_G * 4)
                    End If
                End If
            Next
        End If

        'make the pinchout array
        For I = 1 To NDIVIX
            For J = 1 To NDIVIY
                For K = 1 To NDIVIZ
                    dblThick = ECLipse2Imex.getBlockThickness(I, J, K)
                    ' A cell is flagged 0 when ACTNUM is 0 and its thickness is below
                    ' PinchThickness. With PinchThickness 0.1, an inactive cell 0.05 thick gets 0,
                    ' while an active cell of the same thickness stays 1.
                    If (sGRO(I - 1, J - 1, K - 1) = 0) And (dblThick < Ecl2ImexGlobals.PinchThickness) Then
                        sDZ(I - 1, J - 1, K - 1) = 0.0F
                    End If
                Next
            Next
        Next


        ' With the GAP option, flags are reset from pore volume compared with MINPVcont. Pore
        ' volume is built from cell volume, PORO and NTG, after the PORV and MULTPV modify
        ' statements are applied.
        If Ecl2ImexGlobals.PinchOption = "GAP" Then
            'get the porosity and ntg arrays
            nArrPos = CommonProcessor.getProcessArrayStopPos(2, "PORO")
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 0.0F, sPORO, qOK2)
            Call ArrayProcessor.getKeywordArray("PORO", Ecl2ImexGlobals.zGrid_G, 2, nArrPos, True, sPORO, qFound, qOK2)
            nArrPos = CommonProcessor.getProcessArrayStopPos(2, "NTG")
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sNTG, qOK2)
            Call ArrayProcessor.getKeywordArray("NTG", Ecl2ImexGlobals.zGrid_G, 2, nArrPos, True, sNTG, qFound, qOK2)

            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, -99999.0F, sPoreVol, qOK2)
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTPV, qOK2)


            'note PORV = PORO * DZ * NTG * DX * DY

            'now get the pore volume
            For K = 1 To NDIVIZ
                For I = 1 To NDIVIX
                    For J = 1 To NDIVIY
                        ' qFound here holds the result of the NTG lookup, the last getKeywordArray
                        ' call, so NTG enters the product only when it was found. Volume 1000 with
                        ' PORO 0.2 and NTG 0.5 gives 100, or 200 without NTG.
                        If qFound Then
                            sPoreVol(I - 1, J - 1, K - 1) = Math.Abs(ECLipse2Imex.getBlockCV(I, J, K)) * sPORO(I - 1, J - 1, K - 1) * sNTG(I - 1, J - 1, K - 1)
                        Else
                            sPoreVol(I - 1, J - 1, K - 1) = Math.Abs(ECLipse2Imex.getBlockCV(I, J, K)) * sPORO(I - 1, J - 1, K - 1)
                        End If
                    Next J
                Next I
            Next K

            'apply the pore volume modifications
            Call PostprocessPoreVolume("PORV", "GLOBAL", sPoreVol, qOK2)

            'put the pore volume multiplier
            Call PostprocessPoreVolume("MULTPV", "GLOBAL", sMULTPV, qOK2)

            'put pore vol multipliers
            For K = 1 To NDIVIZ
                ' The PORV modify statements act on the computed pore volumes. The MULTPV
                ' statements act on a separate array that starts at 1.0, and the two are
                ' multiplied cell by cell here, with the absolute value keeping the result
                ' non-negative.
                For I = 1 To NDIVIX
                    For J = 1 To NDIVIY
                        sPoreVol(I - 1, J - 1, K - 1) = Math.Abs(sPoreVol(I - 1, J - 1, K - 1) * sMULTPV(I - 1, J - 1, K - 1))
                    Next J
                Next I
            Next K

            'do the minimum pore volume cut off here
            If Ecl2ImexGlobals.QDPORO_G Then
                '
                ' - pay attention here for the dual system
                '
                N4 = CInt(NDIVIZ / 2)


                ' N4 is the layer count of the first half. CInt rounds halves to even, so NDIVIZ 6
                ' gives 3, NDIVIZ 5 gives 2 and NDIVIZ 7 gives 4. sTempPV is sized NDIVIX × NDIVIY
                ' × N4 and receives the box of layers 1 to N4.
                Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, N4, False, 0.0F, sTempPV, qOK2)
                Call CommonProcessor.copy3DArrayBox(sPoreVol, 1, NDIVIX, 1, NDIVIY, 1, N4, 1, 1, 1, sTempPV, qOK2)

                For K = 1 To N4
                    For I = 1 To NDIVIX
                        For J = 1 To NDIVIY

                            ' Each layer K of the first half is tested against the pore volume of
                            ' layer N4 + K in the second half; with NDIVIZ 6, layer 2 pairs with
                            ' layer 5.
                            ZMIN = sPoreVol(I - 1, J - 1, N4 + K - 1)

                            ' A cell whose ACTNUM still holds -99999 is counted as active.
                            If (sGRO(I - 1, J - 1, K - 1) = -99999.0F) Then
                                sGRO(I - 1, J - 1, K - 1) = 1.0F
                            End If
                            'only work with active cells
                            If (sGRO(I - 1, J - 1, K - 1) = 1.0F) And ZMIN < Ecl2ImexGlobals.MINPVcont Then
                                ' Only active cells whose paired pore volume is below MINPVcont
                                ' are re-flagged. Zero pore volume gives 1, pore volume under 1e-6
                                ' with the paired layer thicker than PinchThickness also gives 1,
                                ' and anything else gives 0. Other cells keep their flag from the
                                ' first pass.
                                N5 = N4 + K
                                dblThick = ECLipse2Imex.getBlockThickness(I, J, N5)
                                If (sPoreVol(I - 1, J - 1, N4 + K - 1) = 0.0F) Then
                                    sDZ(I - 1, J - 1, K - 1) = 1.0F
                                    'pinch it out this next cell
                                ElseIf (sPoreVol(I - 1, J - 1, N4 + K - 1) < 0.000001) And (dblThick > Ecl2ImexGlobals.PinchThickness) Then

                                    sDZ(I - 1, J - 1, K - 1) = 1.0F
                                Else
                                    sDZ(I - 1, J - 1, K - 1) = 0.0F
                                End If

                            End If

                        Next J
                    Next I
                Next K

                'now copy the pinchout flags back out
                Call CommonProcessor.copy3DArrayBox(sDZ, 1, NDIVIX, 1, NDIVIY, 1, N4, 1, 1, 1, sTempPV, qOK2)

                ' The flags of the first N4 layers were just copied into sTempPV over the pore
                ' volumes. That box becomes the pinchout array, so its size is NDIVIX × NDIVIY ×
                ' N4.
                s3dllext.put3DSingleArray(sTempPV, sPinchout, qOK2)


            Else
                'single system
                For K = 1 To NDIVIZ
                    For I = 1 To NDIVIX
                        For J = 1 To NDIVIY
                            dblThick = ECLipse2Imex.getBlockThickness(I, J, K)
                            ' Single porosity applies the same three-way rule to each cell, using
                            ' that cell's own pore volume and thickness.
                            If (sGRO(I - 1, J - 1, K - 1) = 1.0F) And (sPoreVol(I - 1, J - 1, K - 1) < Ecl2ImexGlobals.MINPVcont) Then
                                If sPoreVol(I - 1, J - 1, K - 1) = 0.0F Then
                                    sDZ(I - 1, J - 1, K - 1) = 1.0F

                                ElseIf (sPoreVol(I - 1, J - 1, K - 1) < 0.000001) And (dblThick > Ecl2ImexGlobals.PinchThickness) Then

                                    sDZ(I - 1, J - 1, K - 1) = 1.0F

                                Else
                                    sDZ(I - 1, J - 1, K - 1) = 0.0F
                                End If

                            End If
                        Next J
                    Next I
                Next K
                s3dllext.put3DSingleArray(sDZ, sPinchout, qOK2)
            End If

        Else 'not GAP option

            If Ecl2ImexGlobals.QDPORO_G Then
                '
                ' - NOTE:  only take the first half of the pinchout array
                '

                N4 = CInt(NDIVIZ / 2)

                ' Without GAP, the dual-porosity pinchout array is the first N4 layers of the
                ' flags; otherwise all layers are used.
                Call CommonProcessor.copy3DArrayBox(sDZ, 1, NDIVIX, 1, NDIVIY, 1, N4, 1, 1, 1, sTempPV, qOK2)

                s3dllext.put3DSingleArray(sTempPV, sPinchout, qOK2)
            Else
                s3dllext.put3DSingleArray(sDZ, sPinchout, qOK2)
            End If

        End If

        'now flag all cells that are thicker than the maximum gap to inactive
        ' - note - this is only for the cells whose pinchout flag is zero
        '
        If Ecl2ImexGlobals.MaxGap > 0.0# Then
            ' When MaxGap is set, cells still flagged 0 and thicker than MaxGap become inactive in
            ' sGRO; MaxGap 50 makes a flagged cell 60 thick inactive. This loop covers all NDIVIZ
            ' layers, even with dual porosity.
            For K = 1 To NDIVIZ
                For J = 1 To NDIVIY
                    For I = 1 To NDIVIX
                        If sDZ(I - 1, J - 1, K - 1) = 0.0F Then
                            dblThick = ECLipse2Imex.getBlockThickness(I, J, K)
                            If dblThick > Ecl2ImexGlobals.MaxGap Then
                                ' The modified ACTNUM is written right after this loop.
                                ' checkIfGRIDArray reports ACTNUM as not a grid array whenever
                                ' MaxGap is positive, which is exactly when this write happens.
                                sGRO(I - 1, J - 1, K - 1) = 0.0F
                            End If
                        End If
                    Next I
                Next J
            Next K


            'output the modified ACTNUM array
            Call ArrayProcessor.TranslateKeywordArray("ACTNUM", "GLOBAL", 2, nArrPos, sGRO, True, False, qOK2)


        End If


        'now output the IMEX card
        zToken = "*PINCHOUTARRAY *ALL"
        ' The *PINCHOUTARRAY *ALL card goes out before the values. TransLateArray then writes
        ' UBound(sPinchout) + 1 values.
        Call ECLipse2Imex.TransLateToken(0, 0, 0, zToken, "", 0, "", 2, N1, N2, qOK2)


        'now output the array
        Call ECLipse2Imex.TransLateArray(sPinchout, UBound(sPinchout) + 1, 2, qOK2)

        'success
        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - TransLatePINCHOUTArray", qOK2)
        Resume PROC_EXIT

    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------------------------------
    Public Sub processCornerPoints(ByRef zGrid As String, ByRef qOK As Boolean)
        '
        ' - process the corner point data of a grid.
        ' - note that these routines are designed to work with LGRs which are grids themselves.
        ' -
        ' - Note:  coord array is stored in RESINSIGHT units
        '------------------------------------------------------------------------------------------------------
        Dim SCORN() As Single, COORD() As Double, sGridCoord(,,,) As Double, iSys(,) As Int32, qUTM As Boolean
        Dim I As Int32, J As Int32, K As Int32, ZtotalCount As Int32
        Dim NDIVIX As Int32, NDIVIY As Int32, NDIVIZ As Int32, qOK2 As Boolean
        Dim temp As String, zCom() As String, N As Int32, zFieldName As String

        ' getCornerPoints loads the pillar and corner arrays, and TransformToUTM shifts the
        ' pillars when a grid offset is active. The pillars are then reordered into one flat
        ' array, and both arrays are written: to include files for GLOBAL, inline with the *RG
        ' header otherwise. Nothing is written when the grid lacks COORD or ZCORN.
        qOK = False
        On Error GoTo PROC_ERR
        zFieldName = ""
        temp = ""
        ReDim zCom(9)
        ReDim COORD(0)
        ReDim sGridCoord(0, 0, 0, 0)
        ReDim SCORN(0)
        ' N saves MaxRepeatCount_G, which is forced to 0 before the writes and restored at
        ' PROC_EXIT when positive. TransLateCOORD and TransLateZCORN then find 0 and restore
        ' nothing themselves, so the value is brought back only here.
        ReDim iSys(0, 0)

        'Note:  in this routine don't break up the ZCORN
        'into small chunks since the information comes
        'grouped together in blocks.

        N = Ecl2ImexGlobals.MaxRepeatCount_G
        '


        Call getCornerPoints(zGrid, False, sGridCoord, SCORN, iSys, qUTM, qOK2)
        '


        If qUTM Then
            '
            ' - convert all the points to UTM
            '
            Call TransformToUTM(sGridCoord, qOK2)
            ' qUTM receives getCornerPoints' qCornData flag, so this block runs exactly when COORD
            ' and ZCORN exist for the grid.
            Dim cellCountSize As Integer

            'data size in bytes
            Dim zdataWidth As Integer
            'x by y by z
            Dim ileft As Integer
            ' The dimensions are read again here because getCornerPoints does not return them.
            Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, NDIVIX, NDIVIY, NDIVIZ, qOK2)


            Dim NDIVIXP1 As Integer, NDIVIYP1 As Integer, NUMRES As Integer


            NDIVIXP1 = NDIVIX + 1
            NDIVIYP1 = NDIVIY + 1

            ' A NUMRES of 0 is treated as one reservoir, the same rule getCOORDGridArray uses.
            NUMRES = recordEclipseKeys.getGridProperty(zGrid, "NUMRES")
            If NUMRES = 0 Then
                NUMRES = 1
            End If
            'number of pillar values: ni+1 by nj+1 by 6 for each reservoir
            cellCountSize = 6 * NDIVIXP1 * NDIVIYP1 * NUMRES
            'number of corners.  ni by nj by nk x 8
            ileft = 8 * NDIVIX * NDIVIY * NDIVIZ

            ' A 2 × 2 × 3 grid with one reservoir has 3 × 3 pillars of 6 values, so cellCountSize
            ' is 54 (432 bytes), and ileft is 8 × 2 × 2 × 3 = 96 corner values.
            ReDim COORD(cellCountSize - 1)
            'data size in bytes for i/o.

            zdataWidth = cellCountSize * 8


            ' sCOORD reverses the transposition in getCOORDGridArray, with index order reservoir,
            ' Y pillar, X pillar, value. Buffer.BlockCopy copies in row-major order, last index
            ' fastest, so COORD keeps each pillar's six values together, runs pillars along X then
            ' Y, and puts reservoirs last.
            Dim sCOORD(NUMRES - 1, NDIVIYP1 - 1, NDIVIXP1 - 1, 5) As Double

            'reorder the points
            For ZtotalCount = 0 To 5
                For J = 0 To NDIVIXP1 - 1
                    For I = 0 To NDIVIYP1 - 1
                        For K = 0 To NUMRES - 1

                            sCOORD(K, I, J, ZtotalCount) = sGridCoord(ZtotalCount, J, I, K)
                        Next
                    Next
                Next
            Next

            Buffer.BlockCopy(sCOORD, 0, COORD, 0, zdataWidth)


            If zGrid = "GLOBAL" Then
                temp = ""
            Else
                temp = " *RG"
            End If

            'write the array out

            Ecl2ImexGlobals.MaxRepeatCount_G = 0

            ' GLOBAL goes into an include file. Other grids go straight into the main output after
            ' a blank line and a "*COORD" header ending in *RG; temp starts with a space, so the
            ' header has two spaces before *RG.
            If zGrid = "GLOBAL" Then
                Call TransLateCOORD(zGrid, COORD, cellCountSize, qOK2)
            Else
                zCom(0) = ""
                zCom(1) = "*COORD " + temp

                Call ECLipse2Imex.InsertLines(zCom, 2, 2, qOK2)
                Call ECLipse2Imex.TransLateDoubleArray(COORD, cellCountSize, 2, qOK2)
                '
            End If

            If zGrid = "GLOBAL" Then
                ' ileft sets the ZCORN count at 8 values per cell, and TransLateZCORN may halve it
                ' for dual porosity.
                Call TransLateZCORN(zGrid, SCORN, ileft, qOK2)
            Else
                zCom(0) = ""
                zCom(1) = "*ZCORN " + temp

                Call ECLipse2Imex.InsertLines(zCom, 2, 2, qOK2)
                Call ECLipse2Imex.TransLateArray(SCORN, ileft, 2, qOK2)
            End If

            '
        End If 'qutm coordinate

        qOK = True
        GoTo PROC_EXIT


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - processCornerPoints", qOK2)
        Resume PROC_EXIT

PROC_EXIT:
        If N > 0 Then
            Ecl2ImexGlobals.MaxRepeatCount_G = N
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub PostprocessPoreVolume(ByRef zEclipse As String, ByRef zGrid As String, ByRef sarrPoreVolume As Single(,,), ByRef qOK As Boolean)

        Dim I As Integer, nsec As Integer, qOK2 As Boolean, qOK3 As Boolean
        Dim qFound As Boolean

        ' Modify statements are applied to sarrPoreVolume in list order. A statement applies when
        ' column 0 upper-cased equals zEclipse and column 12 upper-cased equals zGrid, so both
        ' arguments must be upper case, as "PORV", "MULTPV" and "GLOBAL" are.
        qOK = False
        On Error GoTo PROC_ERR
        '
        nsec = EclipseDictionaryGlobals.iSections_AG(1, 2)
        qOK2 = True
        qFound = False

        For I = 1 To CommonProcessor.nModify_G

            If Not String.IsNullOrEmpty(CommonProcessor.vModify_AG(0, I - 1)) And Not String.IsNullOrEmpty(CommonProcessor.vModify_AG(12, I - 1)) Then
                If (CommonProcessor.vModify_AG(0, I - 1).ToUpper() = zEclipse) And (CommonProcessor.vModify_AG(12, I - 1).ToUpper() = zGrid) Then
                    qFound = True
                    If Not String.IsNullOrEmpty(CommonProcessor.vModify_AG(2, I - 1)) Then
                        ' GET statements go through setUpArrayFromZMODIFYGET. EQUALS, ADD,
                        ' MULTIPLY and MULTFLT go through SetUpArrayFromZMODIFY with the region
                        ' array sREGNUM_AG. Any other operation is skipped, and so is any
                        ' statement for which ProcessModify returns False.
                        If CommonProcessor.vModify_AG(2, I - 1) = "GET" Then
                            'Set the array values
                            If ArrayProcessor.ProcessModify(I, nsec) And qOK2 Then
                                Call CommonProcessor.setUpArrayFromZMODIFYGET(I, sarrPoreVolume, qOK3)
                            End If
                        ElseIf CommonProcessor.vModify_AG(2, I - 1) = "EQUALS" Then
                            If ArrayProcessor.ProcessModify(I, nsec) And qOK2 Then
                                'Set the array values
                                Call CommonProcessor.SetUpArrayFromZMODIFY(I, Ecl2ImexGlobals.sREGNUM_AG, sarrPoreVolume, qOK3)
                            End If
                        ElseIf CommonProcessor.vModify_AG(2, I - 1) = "ADD" Or CommonProcessor.vModify_AG(2, I - 1) = "MULTIPLY" Or CommonProcessor.vModify_AG(2, I - 1) = "MULTFLT" Then
                            If ArrayProcessor.ProcessModify(I, nsec) And qOK2 Then
                                'Set the array values
                                Call CommonProcessor.SetUpArrayFromZMODIFY(I, Ecl2ImexGlobals.sREGNUM_AG, sarrPoreVolume, qOK3)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - PostprocessPoreVolume", qOK3)
        Resume PROC_EXIT
    End Sub

    '-------------------------------------------------------------------------------------------------
    Private Sub TransformToUTM(ByRef scoor(,,,) As Double, ByRef qOK As Boolean)
        'Purpose:
        '
        'Transform grid coordinates from normal topological space to
        'UTM coordinate space before processing (if NOT done already)
        '
        'Declaration part:
        '
        Dim sMapAxes(,) As Double
        Dim m1 As Int32, N1 As Int32, n2 As Int32, qOK2 As Boolean
        Dim sTempCoord(,,) As Double
        Dim sUTMCoord(,,) As Double

        ' The shift works on a 6 × (NX+1) × (NY+1) slab copied from the start of scoor. The map
        ' axes are first brought into grid units by checkMAPAXES, the slab goes through
        ' TransformCoordLinesToUTM, and the result is copied back over the same bytes. With
        ' iGridOffset_G 0 the coordinates are left untouched and qOK is still set True.
        qOK = False
        On Error GoTo PROC_ERR

        'only convert if a grid offset option is set
        If ECLipse2Imex.iGridOffset_G <> 0 Then
            '
            'copy the array

            m1 = UBound(scoor, 2) + 1
            n2 = UBound(scoor, 3) + 1
            ReDim sTempCoord(5, m1 - 1, n2 - 1)
            ' N1 is a byte count, 6 values × m1 × n2 pillars × 8 bytes, so 3 × 3 pillars give 432
            ' bytes. The copy starts at scoor(0,0,0,0) and covers the whole array when NUMRES is
            ' 1.
            N1 = 6 * m1 * n2 * 8
            Call fromLibs.CopyMemoryDouble(sTempCoord(0, 0, 0), scoor(0, 0, 0, 0), N1)
            '
            'get the map axes
            '
            Call checkMAPAXES(sMapAxes, qOK2)
            '
            '     now transform them to UTM before we start processing
            '
            Call TransformCoordLinesToUTM(ECLipse2Imex.iGridOffset_G, sMapAxes, sTempCoord, sUTMCoord, qOK2)
            Call fromLibs.CopyMemoryDouble(scoor(0, 0, 0, 0), sUTMCoord(0, 0, 0), N1)

        End If


        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " gridProcessor in TransformToUTM", qOK2)
        Resume PROC_EXIT
    End Sub

    '----------------------------------------------------------------------------------------

    Private Sub checkMAPAXES(ByRef sMapAxes(,) As Double, ByRef qOK As Boolean)
        '
        ' - copy the map axes and convert them from the map units into the grid units
        '
        Dim I As Int32, J As Int32, m1 As Int32, n2 As Int32, conV As Double, qOK2 As Boolean
        Dim zConvert As Double, xConvert As Double, zUnit1 As String, zGRID2 As String

        ' Returns a scaled copy of MAPAXES; the global sMAPAXES_AG is only read.
        qOK = False
        On Error GoTo PROC_ERR
        zUnit1 = ""
        zGRID2 = ""

        m1 = UBound(Ecl2ImexGlobals.sMAPAXES_AG, 1) + 1
        n2 = UBound(Ecl2ImexGlobals.sMAPAXES_AG, 2) + 1
        ReDim sMapAxes(m1 - 1, n2 - 1)
        For J = 1 To n2
            For I = 1 To m1
                sMapAxes(I - 1, J - 1) = Ecl2ImexGlobals.sMAPAXES_AG(I - 1, J - 1)
            Next
        Next
        '
        If Ecl2ImexGlobals.qMAPUNITS_G Then
            zUnit1 = Ecl2ImexGlobals.zMAPUNITS_G
            ' Grid units come from GRIDUNIT when it is given. Otherwise they follow the run units:
            ' FIELD gives FEET, METRIC METRES, LAB CM, and anything else METRES.
            If Ecl2ImexGlobals.qGRIDUNIT_G Then
                zGRID2 = Ecl2ImexGlobals.zGRIDUNIT_G
            Else
                If Ecl2ImexGlobals.zUnits_G = "FIELD" Then
                    zGRID2 = "FEET"
                ElseIf Ecl2ImexGlobals.zUnits_G = "METRIC" Then
                    zGRID2 = "METRES"
                ElseIf Ecl2ImexGlobals.zUnits_G = "LAB" Then
                    zGRID2 = "CM"
                Else
                    zGRID2 = "METRES"
                End If
            End If

            ' - now convert into Gridunits from mapunits


            If zUnit1.ToUpper <> zGRID2.ToUpper Then
                ' The conversion goes through feet, from map units to feet and then from feet to
                ' grid units. METRES map units with FEET grid units give 3.28084 × 1, and CM with
                ' METRES give 0.0328084 × 0.3048, about 0.01. Unrecognised names count as feet.
                If zUnit1 = "METRES" Then
                    xConvert = 3.28084
                ElseIf zUnit1 = "FEET" Then
                    xConvert = 1.0
                ElseIf zUnit1 = "CM" Then
                    xConvert = 0.0328084
                Else
                    xConvert = 1.0
                End If
                'next convert feet to grid units

                If zGRID2 = "METRES" Then
                    zConvert = 0.3048
                ElseIf zGRID2 = "FEET" Then
                    zConvert = 1.0
                ElseIf zGRID2 = "CM" Then
                    zConvert = 30.48
                Else
                    zConvert = 1.0
                End If
                'transform the map axes now
                conV = xConvert * zConvert
                ' Every element of the copy is scaled by the same factor conV.
                For I = 1 To m1
                    For J = 1 To n2
                        sMapAxes(I - 1, J - 1) = sMapAxes(I - 1, J - 1) * conV
                    Next
                Next

            End If
        End If


        'success
        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in checkMAPAXES", qOK2)
        Resume PROC_EXIT

    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub TransformCoordLinesToUTM(ByRef iGridType As Int32, ByRef sMapAxes(,) As Double, ByRef scoor(,,) As Double,
            ByRef sUTMCoor(,,) As Double, ByRef qOK As Boolean)
        '------------------------------------------------------------------
        'Purpose:
        '
        'Transform grid coordinates from normal topological space to
        'UTM coordinate space before processing (if NOT done already)
        '
        'parameters:
        'GridType    - integer code showing the coordinate type, this is that origin in our case
        '-----------------------------------------------------------------

        Dim I As Int32, J As Int32, K As Int32, K3 As Int32, m1 As Int32, N1 As Int32, n2 As Int32
        Dim iX As Int32, iY As Int32, iZ As Int32

        Dim dblXori As Double    'UTM origin in X coordinates
        Dim dblYori As Double    'UTM origin in Y coordinates
        Dim dblDegRot As Double  'Degrees to rotate
        Dim dblXdir As Int32     'If grid has a reverse X direction
        Dim dblYdir As Int32     'If grid has a reverse Y direction
        Dim dblRadAngle As Double
        Dim dblRadius As Double
        Dim qOK2 As Boolean

        ' scoor is copied into sUTMCoor, then iGridType chooses the origin shift. Type 0 clears
        ' the global offsets and shifts nothing; type 1 and any unlisted code subtract OffsetX_G
        ' and OffSetY_G; type 2 adds them and then clears the globals; type 3 shifts nothing.
        qOK = False
        On Error GoTo PROC_ERR

        m1 = UBound(scoor, 2) + 1
        n2 = UBound(scoor, 3) + 1
        ReDim sUTMCoor(5, m1 - 1, n2 - 1)
        'now copy the points
        N1 = 6 * m1 * n2 * 8
        Call fromLibs.CopyMemoryDouble(sUTMCoor(0, 0, 0), scoor(0, 0, 0), N1)

        ' - check the coordinate type

        Select Case iGridType
            Case 0          'None
                dblXori = 0.0
                dblYori = 0.0
                ECLipse2Imex.OffsetX_G = 0.0
                ECLipse2Imex.OffSetY_G = 0.0

            ' With type 1 and offsets 1000 and 2000, a pillar point at (1500, 2600, z) becomes
            ' (500, 600, z).
            Case 1          'Local
                dblXori = -ECLipse2Imex.OffsetX_G
                dblYori = -ECLipse2Imex.OffSetY_G

            Case 2          'Corner
                dblXori = ECLipse2Imex.OffsetX_G
                dblYori = ECLipse2Imex.OffSetY_G
                ' Clearing the globals after taking them means the offset is applied to the
                ' coordinates once, and later readers of OffsetX_G and OffSetY_G see 0.
                ECLipse2Imex.OffsetX_G = 0.0
                ECLipse2Imex.OffSetY_G = 0.0
            Case 3          ' UTM
                dblXori = 0.0
                dblYori = 0.0
            Case Else       'Local
                dblXori = -ECLipse2Imex.OffsetX_G
                dblYori = -ECLipse2Imex.OffSetY_G
        End Select

        ' dblDegRot is 0, so the translation branch is the one taken. The shift happens only when
        ' both origin components are non-zero; if either is 0, sUTMCoor stays an exact copy.
        dblDegRot = 0.0

        If iGridType <> 0 Then
            If dblDegRot = 0 Then
                If dblXori <> 0 Then
                    If dblYori <> 0 Then

                        'Just a simple move of the coordinates (origin change)
                        For K = 0 To 1
                            ' Each pillar holds two points of three values: K = 0 covers rows 0 to
                            ' 2 and K = 1 rows 3 to 5. x and y are shifted, and z is copied
                            ' unchanged.
                            K3 = 3 * K
                            iX = K3 + 1
                            iY = K3 + 2
                            iZ = K3 + 3
                            For J = 1 To m1
                                'Coordinates:  Easting/Northing coordinates
                                For I = 1 To n2
                                    sUTMCoor(iX - 1, J - 1, I - 1) = scoor(iX - 1, J - 1, I - 1) + dblXori
                                    sUTMCoor(iY - 1, J - 1, I - 1) = scoor(iY - 1, J - 1, I - 1) + dblYori
                                    sUTMCoor(iZ - 1, J - 1, I - 1) = scoor(iZ - 1, J - 1, I - 1)
                                Next I
                            Next J
                        Next K
                    End If
                End If
            Else


                dblXdir = Math.Sign(sMapAxes(0, 2) - sMapAxes(0, 1))
                dblYdir = Math.Sign(sMapAxes(1, 2) - sMapAxes(1, 1))


                For K = 0 To 1
                    K3 = 3 * K
                    iX = K3 + 1
                    iY = K3 + 2
                    iZ = K3 + 3
                    For I = 1 To n2
                        For J = 1 To m1
                            dblRadAngle = Math.Atan(Math.Abs(scoor(iY - 1, J - 1, I - 1) / scoor(iX - 1, J - 1, I - 1)))
                            dblRadius = Math.Sqrt(Math.Pow(scoor(iX - 1, J - 1, I - 1), 2) + Math.Pow(scoor(iY - 1, J - 1, I - 1), 2))
                            sUTMCoor(iX - 1, J - 1, I - 1) = dblXori + dblXdir * Math.Sign(scoor(iX - 1, J - 1, I - 1)) * dblRadius * Math.Cos(dblRadAngle + dblDegRot)
                            sUTMCoor(iY - 1, J - 1, I - 1) = dblYori + dblYdir * Math.Sign(scoor(iY - 1, J - 1, I - 1)) * dblRadius * Math.Sin(dblRadAngle + dblDegRot)
                            sUTMCoor(iZ - 1, J - 1, I - 1) = scoor(iZ - 1, J - 1, I - 1)

                        Next J
                    Next I
                Next K
            End If
        End If


        '

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in s3gridProcessor - TransformCoordLinesToUTM", qOK2)
        Resume PROC_EXIT
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Sub getCornerPoints(ByRef zGrid As String, ByRef qPreserve As Boolean, ByRef COORD(,,,) As Double, ByRef SCORN() As Single,
            ByRef iSys(,) As Int32, ByRef qCornData As Boolean, ByRef qOK As Boolean)
        '
        ' Read and get the corner point data
        '
        ' - the coordinate data are given in resinsight units and
        ' - can hold several reservoirs (numres).

        Dim qComment As Boolean

        ' qCornData is cleared first. A grid without both COORD and ZCORN therefore returns with
        ' the output arrays untouched, qCornData False and qOK True.
        qOK = False
        On Error GoTo PROC_ERR
        '
        qCornData = False


        ' - if grid includes COORD and ZCORN data
        ' - get the Corner point data
        If checkifCornerPointGrid(zGrid) Then
            ' - get the Coord system here
            Call getCOORDGridArray(zGrid, qPreserve, COORD, qComment)

            ' The three loaders read the per-grid buffers at the index that
            ' recordEclipseKeys.getGridIndex gives for zGrid.
            Call getZCORNGridArray(zGrid, qPreserve, SCORN, qComment)

            Call getISYSGridArray(zGrid, iSys, qComment)
            qCornData = True
        End If


        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in getCornerPoints", qComment)
        Resume PROC_EXIT
    End Sub

    '------------------------------------------------------------------------------
    Public Sub TransLateNNCS(ByRef qOK As Boolean)
        '
        ' - translate the connection data aside from the main grid data sections
        '---------------------------------------------------------------------------------

        Dim qOK2 As Boolean

        qOK = False
        On Error GoTo PROC_ERR
        '
        If Ecl2ImexGlobals.nSCONNECT_G > 0 Then
            ' Lines collected earlier in zSCONNECT_AG are copied out unchanged, with 2 as the
            ' section argument; a count of 0 writes nothing.
            Call ECLipse2Imex.InsertLines(Ecl2ImexGlobals.zSCONNECT_AG, Ecl2ImexGlobals.nSCONNECT_G, 2, qOK2)
        End If

        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - TransLateNNCS", qOK2)
        Resume PROC_EXIT

    End Sub

    '------------------------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeysMULT(ByRef zGrid As String, ByRef iSect As Int32, ByRef qOK As Boolean)

        ' - process the transmissibility multiplier data
        ' - only follow regular output for refined grids.
        ' - multx - and y - are all defaulted up to 1
        ' - and the existence is determined separately from entry of essentially NULL values.
        '----------------------------------------------------------------------------------------------

        Dim N As Int32, nMULT As Int32, mMULT As Int32
        Dim sMULTX(0, 0, 0) As Single
        Dim N2 As Int32, zFieldName As String, qFound As Boolean, qOK2 As Boolean
        Dim zDUM() As String
        Dim NDIVIX As Int32, NDIVIY As Int32, NDIVIZ As Int32

        qOK = False
        On Error GoTo PROC_ERR
        zFieldName = ""


        ' The fault multiplier lines are built into zDUM first but inserted only after the
        ' directional arrays. When faults are off, zDUM stays unallocated and nMULT stays 0.
        Call TransLateEclipseKeysMULTFLT(zGrid, zDUM, nMULT, mMULT, qOK2)

        Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, NDIVIX, NDIVIY, NDIVIZ, qOK2)


        '-
        '- find the current location in the section list
        '-
        N2 = EclipseDictionaryGlobals.iSections_AG(1, iSect - 1)
        'not found, use the previous section
        If N2 = 0 Then
            ' A zero in row 1 of iSections_AG means no recorded position for the section, so the
            ' previous section's position is used. iSect must then be at least 2, or index -1
            ' raises an error.
            N2 = EclipseDictionaryGlobals.iSections_AG(1, iSect - 2)
        End If


        ' N is the IMEX section that receives the fault lines and the closing blank line.
        N = CommonKwords.getImexSectionEquiv("MULTX", iSect)
        If Ecl2ImexGlobals.qMULTX_G Then
            ' sMULTX is reused for each direction and refilled with 1.0 before every read, so no
            ' values carry over from the previous direction.
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTX, qOK2)
            Call ArrayProcessor.getKeywordArray("MULTX", zGrid, iSect, N2, True, sMULTX, qFound, qOK2)
            If qFound Then
                ' processMULTXYZTables resets to 1.0 the boxes covered by GET or EQUALS statements
                ' named TRANX, TRANY or TRANZ before the array is written. The negative-direction
                ' arrays below skip this step.
                Call processMULTXYZTables("TRANX", sMULTX, qOK2)


                If zGrid = "GLOBAL" Then

                    ' The global grid is written with section position N2; refined grids go
                    ' through TranslateRefinedArray instead.
                    Call ArrayProcessor.TranslateKeywordArray("MULTX", zGrid, iSect, N2, sMULTX, True, False, qOK2)
                Else

                    Call ArrayProcessor.TranslateRefinedArray("MULTX", zGrid, iSect, sMULTX, qOK2)
                End If


            End If
        End If

        'now do the MULTY
        If Ecl2ImexGlobals.qMULTY_G Then
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTX, qOK2)
            Call ArrayProcessor.getKeywordArray("MULTY", zGrid, iSect, N2, True, sMULTX, qFound, qOK2)
            If qFound Then
                Call processMULTXYZTables("TRANY", sMULTX, qOK2)


                If zGrid = "GLOBAL" Then

                    Call ArrayProcessor.TranslateKeywordArray("MULTY", zGrid, iSect, N2, sMULTX, True, False, qOK2)
                Else

                    Call ArrayProcessor.TranslateRefinedArray("MULTY", zGrid, iSect, sMULTX, qOK2)
                End If


            End If
        End If

        'now do the MULTZ
        If Ecl2ImexGlobals.qMULTZ_G Then
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTX, qOK2)
            Call ArrayProcessor.getKeywordArray("MULTZ", zGrid, iSect, N2, True, sMULTX, qFound, qOK2)
            If qFound Then
                Call processMULTXYZTables("TRANZ", sMULTX, qOK2)


                If zGrid = "GLOBAL" Then

                    Call ArrayProcessor.TranslateKeywordArray("MULTZ", zGrid, iSect, N2, sMULTX, True, False, qOK2)
                Else

                    Call ArrayProcessor.TranslateRefinedArray("MULTZ", zGrid, iSect, sMULTX, qOK2)
                End If


            End If
        End If


        'do the NEGATIVE values.
        '-

        If Ecl2ImexGlobals.qMULTXm_G Then
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTX, qOK2)

            Call ArrayProcessor.getKeywordArray("MULTX-", zGrid, iSect, N2, True, sMULTX, qFound, qOK2)
            If qFound Then
                If zGrid = "GLOBAL" Then

                    Call ArrayProcessor.TranslateKeywordArray("MULTX-", zGrid, iSect, N2, sMULTX, True, False, qOK2)
                Else

                    Call ArrayProcessor.TranslateRefinedArray("MULTX-", zGrid, iSect, sMULTX, qOK2)
                End If


            End If
        End If


        If Ecl2ImexGlobals.qMULTYm_G Then
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTX, qOK2)

            Call ArrayProcessor.getKeywordArray("MULTY-", zGrid, iSect, N2, True, sMULTX, qFound, qOK2)
            If qFound Then
                If zGrid = "GLOBAL" Then

                    Call ArrayProcessor.TranslateKeywordArray("MULTY-", zGrid, iSect, N2, sMULTX, True, False, qOK2)
                Else

                    Call ArrayProcessor.TranslateRefinedArray("MULTY-", zGrid, iSect, sMULTX, qOK2)
                End If


            End If
        End If

        If Ecl2ImexGlobals.qMULTZm_G Then
            Call reDimArrays.allocate3DSingleArray(NDIVIX, NDIVIY, NDIVIZ, True, 1.0F, sMULTX, qOK2)

            Call ArrayProcessor.getKeywordArray("MULTZ-", zGrid, iSect, N2, True, sMULTX, qFound, qOK2)
            If qFound Then
                If zGrid = "GLOBAL" Then

                    Call ArrayProcessor.TranslateKeywordArray("MULTZ-", zGrid, iSect, N2, sMULTX, True, False, qOK2)
                Else

                    Call ArrayProcessor.TranslateRefinedArray("MULTZ-", zGrid, iSect, sMULTX, qOK2)
                End If


            End If
        End If

        'close off the MULT's

        If Ecl2ImexGlobals.qMULTX_G Or Ecl2ImexGlobals.qMULTY_G Or Ecl2ImexGlobals.qMULTZ_G Or Ecl2ImexGlobals.qMULTXm_G Or Ecl2ImexGlobals.qMULTYm_G Or Ecl2ImexGlobals.qMULTZm_G Or nMULT > 0 Then
            ' The fault lines are inserted when any MULT flag is set or fault lines exist; nMULT 0
            ' passes a zero count.
            Call ECLipse2Imex.InsertLines(zDUM, nMULT, N, qOK2)
        End If

        'make the data block break
        ReDim zDUM(0)
        ' A single-space line closes the multiplier block in section N.
        zDUM(0) = " "
        Call ECLipse2Imex.InsertLines(zDUM, 1, N, qOK2)

        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - TransLateEclipseKeysMULT", qOK2)
        Resume PROC_EXIT

    End Sub

    '------------------------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseEGRIDArray(ByRef zGrid As String, ByRef qOK As Boolean)
        '
        ' - translate the binary array data (no dimension check required)
        ' - transfer over ACTNUM data
        '---------------------------------------------------------------------------------
        Dim I As Int32, zToken As String, temp As String, zArray As String, qOK2 As Boolean
        Dim m1 As Int32, n3 As Int32, n5To As Int32, zFieldName As String
        Dim sACTNUM(,,) As Single, nx As Int32, ny As Int32, nz As Int32

        qOK = False
        On Error GoTo PROC_ERR
        zArray = ""
        temp = ""
        zFieldName = ""

        ' ACTNUM is written from the binary grid data under its IMEX equivalent keyword, unless
        ' ACTNUM was already given in GRDECL. In that case only a warning is produced. Every EGRID
        ' entry named ACTNUM is handled this way.
        ReDim sACTNUM(0, 0, 0)
        Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, nx, ny, nz, qOK2)

        For I = 1 To EclipseDictionaryGlobals.nEGRIDArrayData_G
            zArray = EclipseDictionaryGlobals.tEGRIDArrayData_AG(I - 1).zArray
            If zArray = "ACTNUM" Then
                '
                '
                If Not Ecl2ImexGlobals.qACTNUM_G Then
                    ' getImexEquivalent supplies the IMEX keyword in temp and its section in m1,
                    ' and both the token write and the array write use them.
                    Call CommonKwords.getImexEquivalent(zArray, 2, temp, m1, qOK2)

                    Call ECLipse2Imex.TransLateToken(0, 0, 0, temp, "", 0, "", m1, n3, n5To, qOK2)
                    Call ECLipse2Imex.TransLateArray(EclipseDictionaryGlobals.tEGRIDArrayData_AG(I - 1).sArray, UBound(EclipseDictionaryGlobals.tEGRIDArrayData_AG(I - 1).sArray) + 1, m1, qOK2)


                Else

                    zToken = "WARNING: ACTNUM keyword is defined twice in both EGRID and GRDECL files, DI would keep the GRDECL one only."
                    ' The message box is suppressed in silent mode, but the warning is logged
                    ' either way.
                    If Not ECLipse2Imex.qSilent_G Then
                        MsgBox(zToken)
                    End If

                    Call ECLipse2Imex.DataImporterDebug("DEBUG", zToken, qOK2)

                End If
            End If


        Next

        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in CommonProcessor - TransLateEclipseEGRIDArray", qOK2)
        Resume PROC_EXIT

    End Sub
    Public Sub processMULTXYZTables(ByRef zName As String, ByRef zMult(,,) As Single, ByRef qOK As Boolean)
        '
        ' - reset the multipliers in the boxes given by GET and EQUALS statements
        '
        Dim I As Int32, J As Int32, N As Int32, K As Int32, m1 As Int32, K2 As Int32, J2 As Int32
        Dim iCell As Int32, jCell As Int32, kCell As Int32
        Dim qFound As Boolean, qOK2 As Boolean

        qOK = False
        On Error GoTo PROC_ERR

        'process the modify statement here
        qFound = False
        ' A statement matches when column 0 upper-cased equals zName and column 12 is non-empty;
        ' the content of column 12 is not compared.
        For I = 1 To CommonProcessor.nModify_G
            If Not String.IsNullOrEmpty(CommonProcessor.vModify_AG(0, I - 1)) And Not String.IsNullOrEmpty(CommonProcessor.vModify_AG(12, I - 1)) Then
                If CommonProcessor.vModify_AG(0, I - 1).ToUpper() = zName Then
                    qFound = True
                    If Not (String.IsNullOrEmpty(CommonProcessor.vModify_AG(2, I - 1))) Then
                        '
                        If (CommonProcessor.vModify_AG(2, I - 1) = "GET") Or (CommonProcessor.vModify_AG(2, I - 1) = "EQUALS") Then
                            'Set the array values
                            '   For the MULTX, MULTY, and MULTZ values, do not worry about the region data.
                            N = CommonProcessor.vModify_AG(3, I - 1)
                            ' Columns 3-4, 5-6 and 7-8 give the first, second and third index
                            ' ranges, 1-based. For example, 3-4, 1-2 and 1-1 reset four cells to
                            ' 1.0. A range outside the array raises an error that ends at PROC_ERR
                            ' with qOK False.
                            K = CommonProcessor.vModify_AG(4, I - 1)
                            J = CommonProcessor.vModify_AG(5, I - 1)
                            m1 = CommonProcessor.vModify_AG(6, I - 1)
                            J2 = CommonProcessor.vModify_AG(7, I - 1)
                            K2 = CommonProcessor.vModify_AG(8, I - 1)

                            For iCell = N To K
                                For jCell = J To m1
                                    For kCell = J2 To K2
                                        zMult(iCell - 1, jCell - 1, kCell - 1) = 1.0F
                                    Next kCell
                                Next jCell
                            Next iCell
                        End If

                    End If
                End If
            End If
        Next

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - processMULTXYZTables", qOK2)
        Resume PROC_EXIT

    End Sub
    '------------------------------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeyTOPS(ByRef zGrid As String, ByRef qOK As Boolean)

        '- process the TOPS or MIDS depth data
        '-
        ' - missing layer tops are filled in from the layer above and its thickness.
        ' - the top and bottom of the reservoir are reset.
        '--------------------------------------------------------------------------------------

        Dim I As Int32, J As Int32, N As Int32, K As Int32, N2 As Int32, N3 As Int32, zFieldName As String
        Dim qFound As Boolean, qDZ As Boolean, qLayers As Boolean
        Dim N1 As Int32, qOK2 As Boolean, zKey As String
        Dim sREF As Single

        qOK = False
        On Error GoTo PROC_ERR
        zFieldName = ""
        '
        ECLipse2Imex.sTOPS_AG = New Single(0, 0, 0) {}
        ECLipse2Imex.sDZ = New Single(0, 0, 0) {}
        ' The depth globals are reset to one-cell arrays with qRefDepthTOPS_G False first, so
        ' later readers see no depth data when neither TOPS nor MIDS is set.
        ECLipse2Imex.qRefDepthTOPS_G = False

        If Ecl2ImexGlobals.qTOPS_G Then
            ECLipse2Imex.qRefDepthTOPS_G = True

            'make sure it exists
            Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, N1, N2, N3, qOK2)

            ' -99999 marks cells with no TOPS value; the fill and extent loops below test for it.
            Call reDimArrays.allocate3DSingleArray(N1, N2, N3, True, -99999.0F, ECLipse2Imex.sTOPS_AG, qOK2)
            '
            N = EclipseDictionaryGlobals.iSections_AG(1, 1)
            'reload the TOPS.
            Call ArrayProcessor.getKeywordArray("TOPS", zGrid, 2, N, True, ECLipse2Imex.sTOPS_AG, qFound, qOK2)


            ' If TOPS is not found, sTOPS_AG stays filled with -99999 and nothing is written,
            ' though qRefDepthTOPS_G is already True.
            If qFound Then
                '
                ' - now get the DZ array
                Call reDimArrays.allocate3DSingleArray(N1, N2, N3, True, 1.0F, ECLipse2Imex.sDZ, qOK2)
                ' DZ defaults to 1.0 where it is absent, and qDZ reports whether DZ was found at
                ' all; the fill below needs it.
                Call ArrayProcessor.getKeywordArray("DZ", zGrid, 2, N, True, ECLipse2Imex.sDZ, qDZ, qOK2)


                If N3 > 1 Then
                    '
                    '
                    qLayers = True

                    ' - fill in the missing tops from the layer above
                    If qLayers And qDZ Then
                        ' Filling runs downward so that a filled layer can feed the next. A top of
                        ' 1000 with DZ 10 gives layer 2 a top of 1010, and with DZ 12 in layer 2,
                        ' a missing layer 3 becomes 1022.
                        For K = 2 To N3
                            For J = 1 To N2
                                For I = 1 To N1
                                    If ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 1) = -99999.0F Then
                                        ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 1) = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 2) + ECLipse2Imex.sDZ(I - 1, J - 1, K - 2)
                                    End If
                                Next I
                            Next J
                        Next K
                    End If

                End If

                '
                For J = 1 To N2
                    For I = 1 To N1
                        ' The reservoir extents only widen and are not reset here: dRESTOP_G drops
                        ' to the smallest first-layer top, and dRESBOT_G rises to the largest,
                        ' skipping -99999 cells.
                        If (ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0) <> -99999.0F) Then
                            If (ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0) < Ecl2ImexGlobals.dRESTOP_G) Then
                                Ecl2ImexGlobals.dRESTOP_G = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0)
                            End If
                            If (ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0) > Ecl2ImexGlobals.dRESBOT_G) Then
                                Ecl2ImexGlobals.dRESBOT_G = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0)
                            End If
                        End If
                    Next
                Next
                '
                ' - reset the bottom of the reservoir
                For J = 1 To N2
                    For I = 1 To N1
                        ' The bottom then rises to the deepest last-layer top plus its DZ when DZ
                        ' was found; a top of 1050 with DZ 8 gives 1058.
                        If ECLipse2Imex.sTOPS_AG(I - 1, J - 1, N3 - 1) <> -99999.0F Then
                            If qDZ Then
                                sREF = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, N3 - 1) + ECLipse2Imex.sDZ(I - 1, J - 1, N3 - 1)
                            Else
                                sREF = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, N3 - 1)
                            End If
                            If sREF > Ecl2ImexGlobals.dRESBOT_G Then
                                Ecl2ImexGlobals.dRESBOT_G = sREF
                            End If
                        End If

                    Next
                Next

                'output the tops values
                zKey = "TOPS"
                ' The filled array is written under TOPS for section 2.
                Call ArrayProcessor.TranslateKeywordArray(zKey, zGrid, 2, N, ECLipse2Imex.sTOPS_AG, False, False, qOK2)
            End If
        End If
        '
        ' - if mids is set then get the MIDS data
        '
        If Ecl2ImexGlobals.qMIDS_G Then
            ' MIDS reuses sTOPS_AG and also writes its result as TOPS. When both TOPS and MIDS are
            ' set, this pass replaces the TOPS values.
            ECLipse2Imex.qRefDepthTOPS_G = True

            'make sure it exists
            Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, N1, N2, N3, qOK2)

            Call reDimArrays.allocate3DSingleArray(N1, N2, N3, True, -99999.0F, ECLipse2Imex.sTOPS_AG, qOK2)
            '
            N = EclipseDictionaryGlobals.iSections_AG(1, 1)
            'reload the MIDS.
            Call ArrayProcessor.getKeywordArray("MIDS", zGrid, 2, N, True, ECLipse2Imex.sTOPS_AG, qFound, qOK2)


            If qFound Then
                '
                ' - now get the DZ array
                Call reDimArrays.allocate3DSingleArray(N1, N2, N3, True, 1.0F, ECLipse2Imex.sDZ, qOK2)
                Call ArrayProcessor.getKeywordArray("DZ", zGrid, 2, N, True, ECLipse2Imex.sDZ, qDZ, qOK2)


                If N3 > 1 Then
                    '
                    '
                    qLayers = True

                    If qDZ Then
                        ' With DZ, each layer below the first is recomputed from the layer above
                        ' as that value plus half its thickness: 1005 with DZ 10 gives 1010 in
                        ' layer 2.
                        For K = 2 To N3
                            For J = 1 To N2
                                For I = 1 To N1
                                    ' - first correct MID value to get the present layer element.
                                    ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 1) = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 2) + ECLipse2Imex.sDZ(I - 1, J - 1, K - 2) / 2.0F
                                Next I
                            Next J
                        Next K
                    End If
                    If qLayers And qDZ Then
                        For K = 2 To N3
                            For J = 1 To N2
                                For I = 1 To N1
                                    If ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 1) = -99999.0F Then
                                        ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 1) = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, K - 2) + ECLipse2Imex.sDZ(I - 1, J - 1, K - 2)
                                    End If
                                Next I
                            Next J
                        Next K
                    End If

                End If

                '
                For J = 1 To N2
                    For I = 1 To N1
                        If (ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0) <> -99999.0F) Then
                            If (ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0) < Ecl2ImexGlobals.dRESTOP_G) Then
                                Ecl2ImexGlobals.dRESTOP_G = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0)
                            End If
                            If (ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0) > Ecl2ImexGlobals.dRESBOT_G) Then
                                Ecl2ImexGlobals.dRESBOT_G = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, 0)
                            End If
                        End If
                    Next
                Next
                '
                ' - reset the bottom of the reservoir
                For J = 1 To N2
                    For I = 1 To N1
                        If ECLipse2Imex.sTOPS_AG(I - 1, J - 1, N3 - 1) <> -99999.0F Then
                            If qDZ Then
                                sREF = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, N3 - 1) + ECLipse2Imex.sDZ(I - 1, J - 1, N3 - 1)
                            Else
                                sREF = ECLipse2Imex.sTOPS_AG(I - 1, J - 1, N3 - 1)
                            End If
                            If sREF > Ecl2ImexGlobals.dRESBOT_G Then
                                Ecl2ImexGlobals.dRESBOT_G = sREF
                            End If
                        End If

                    Next
                Next

                'output the depth values as tops
                zKey = "TOPS"
                ' The MIDS-based depths go out under the TOPS keyword.
                Call ArrayProcessor.TranslateKeywordArray(zKey, zGrid, 2, N, ECLipse2Imex.sTOPS_AG, False, False, qOK2)
            End If
        End If
        '
        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        zKey = "DEBUG"
        Call ECLipse2Imex.DataImporterDebug(zKey, ErrorToString() + " in gridProcessor - TransLateEclipseKeyTOPS", qOK2)
        Resume PROC_EXIT

    End Sub

    '-----------------------------------------------------------------------------------------
    Private Sub GridOffsets(ByRef OffSetX As Double, ByRef OffSetY As Double, ByRef OffSetZ As Double, ByRef qOK As Boolean)
        '
        ' Compare the coordinates of all COORD blocks to find the
        ' offsets to be used in coordinate transformations.
        '-------------------------------------------------------------

        Dim dblAbsXori As Double, dblAbsYori As Double
        Dim dblTempXori As Double, dblTempYori As Double
        Dim I As Int32
        Dim qIsError As Boolean


        ' Begin
        qOK = False
        ' With no grid offset option, all three offsets stay 0 and qOK stays False. OffSetZ is
        ' only ever set to 0 here.
        On Error GoTo PROC_ERR
        OffSetX = 0.0
        OffSetY = 0.0
        OffSetZ = 0.0


        If ECLipse2Imex.iGridOffset_G = 0 Then
            '

            Exit Sub
        End If
        ' Starting at 1.0E+30 lets the first COORD block win the first comparison. Each axis then
        ' keeps the block offset with the smallest magnitude, chosen independently, so OffX values
        ' -500, 200 and 300 give 200. With no COORD blocks, both offsets stay 0.
        dblAbsXori = 1.0E+30
        dblAbsYori = 1.0E+30

        ' Loop through all COORD blocks

        For I = 1 To EclipseDictionaryGlobals.nCOORD_G

            dblTempXori = Math.Abs(EclipseDictionaryGlobals.tCOORD_AG(I - 1).OffX)
            dblTempYori = Math.Abs(EclipseDictionaryGlobals.tCOORD_AG(I - 1).OffY)

            If dblTempXori < dblAbsXori Then
                dblAbsXori = dblTempXori
                OffSetX = EclipseDictionaryGlobals.tCOORD_AG(I - 1).OffX
            End If
            If dblTempYori < dblAbsYori Then
                dblAbsYori = dblTempYori
                OffSetY = EclipseDictionaryGlobals.tCOORD_AG(I - 1).OffY
            End If
        Next I

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridprocessor - GridOffsets", qIsError)
        Resume PROC_EXIT
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    Private Sub setGridOffsets(ByRef qOK As Boolean)
        '
        ' - set the grid offset and determine the grid scale factor
        '

        Dim qOK2 As Boolean

        ' Begin
        qOK = False
        On Error GoTo PROC_ERR

        ' The scale factor is recomputed and the offsets are zeroed on every call, so values from
        ' an earlier call do not carry over.
        ECLipse2Imex.GridScaleFactor_G = GridScaleFactor()
        ECLipse2Imex.OffsetX_G = 0.0
        ECLipse2Imex.OffSetY_G = 0.0
        ECLipse2Imex.OffSetZ_G = 0.0


        '
        If ECLipse2Imex.iGridOffset_G <> 0 Then
            If Ecl2ImexGlobals.qMAPAXES_G Then
                ' With MAPAXES, the offset is the point in column 1 of sMAPAXES_AG, with x in row
                ' 0 and y in row 1. Otherwise GridOffsets derives it from the COORD blocks.
                ECLipse2Imex.OffsetX_G = Ecl2ImexGlobals.sMAPAXES_AG(0, 1)
                ECLipse2Imex.OffSetY_G = Ecl2ImexGlobals.sMAPAXES_AG(1, 1)
            Else
                Call GridOffsets(ECLipse2Imex.OffsetX_G, ECLipse2Imex.OffSetY_G, ECLipse2Imex.OffSetZ_G, qOK2)
            End If
        End If

        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridprocessor - setGridOffsets", qOK2)
        Resume PROC_EXIT

    End Sub


    '--------------------------------------------------------------------------------------------------------------
    Private Function GridScaleFactor() As Single
        '
        ' - get the grid scale factor from the grid units
        '
        Dim sConvert As Single, qOK2 As Boolean

        On Error GoTo PROC_ERR

        ' Default scaling factor.
        GridScaleFactor = 1.0F
        ' The result is 1 unless GRIDUNIT is set and differs from the run units.
        Call checkGRIDUNIT(sConvert, qOK2)
        GridScaleFactor = sConvert

PROC_EXIT:
        Exit Function

PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - setGridScaleFactor", qOK2)
        Resume PROC_EXIT

    End Function
    '-----------------------------------------------------------------------------
    Private Sub checkGRIDUNIT(ByRef sConvert As Single, ByRef qOK As Boolean)
        '
        'Purpose:
        '
        'get the conversion factor from the grid units to the units of the run
        '
        Dim zgridUNITS As String, zUnit1 As String
        Dim xToft As Single, zToft As Single, qOK2 As Boolean

        'Begin
        qOK = False
        On Error GoTo PROC_ERR

        zUnit1 = ""
        zgridUNITS = ""
        'if the GRDECL units are not entered then
        'do not convert anything since we have no information
        sConvert = 1.0F


        If Ecl2ImexGlobals.qGRIDUNIT_G Then
            ' Grid units are upper-cased before matching. Run units map FIELD to FEET, METRIC to
            ' METRES, LAB to CM, and anything else to METRES.
            zgridUNITS = Ecl2ImexGlobals.zGRIDUNIT_G.ToUpper()

            If Ecl2ImexGlobals.zUnits_G = "FIELD" Then
                zUnit1 = "FEET"
            ElseIf Ecl2ImexGlobals.zUnits_G = "METRIC" Then
                zUnit1 = "METRES"
            ElseIf Ecl2ImexGlobals.zUnits_G = "LAB" Then
                zUnit1 = "CM"
            Else
                zUnit1 = "METRES"
            End If


            ' The factor goes from grid units to feet and then from feet to run units. METRES in a
            ' FIELD run gives 3.28084 × 1; FEET in a METRIC run gives 1 × 0.3048; CM in a METRIC
            ' run gives 0.0328084 × 0.3048, about 0.01. Unknown grid unit names count as feet.
            If zUnit1.ToUpper <> zgridUNITS.ToUpper Then
                'from grid units to feet
                If zgridUNITS = "METRES" Then
                    xToft = 3.28084F
                ElseIf zgridUNITS = "FEET" Then
                    xToft = 1.0F
                ElseIf zgridUNITS = "CM" Then
                    xToft = 0.0328084F
                Else
                    xToft = 1.0F
                End If
                'next convert feet to the units of the run

                If zUnit1 = "METRES" Then
                    zToft = 0.3048F
                ElseIf zUnit1 = "FEET" Then
                    zToft = 1.0F
                ElseIf zUnit1 = "CM" Then
                    zToft = 30.48F
                Else
                    zToft = 1.0F
                End If
                sConvert = zToft * xToft
            End If

        End If

        'success

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - checkGRIDUNIT", qOK2)
        Resume PROC_EXIT

    End Sub

    Public Function checkifEraseableGRIDArray(ByRef zKey As String) As Boolean
        '
        ' - routine to determine if an array can be reused without being erased by the general
        ' - algorithm.
        '
        Dim qOK2 As Boolean

        On Error GoTo PROC_ERR

        ' Returns True for every name except the listed ones, which return False; matching is
        ' exact. Several listed arrays (ACTNUM, PORO, NTG, TOPS, DZ and the MULT arrays) are
        ' fetched again by getKeywordArray in this module.
        checkifEraseableGRIDArray = True

        Select Case zKey
            Case "FLUXNUM"
                checkifEraseableGRIDArray = False
            Case "MULTNUM"
                checkifEraseableGRIDArray = False
            Case "OPERNUM"
                checkifEraseableGRIDArray = False


            Case "PERMX"
                checkifEraseableGRIDArray = False
            Case "PERMY"
                checkifEraseableGRIDArray = False
            Case "PERMZ"
                checkifEraseableGRIDArray = False


            Case "TOPS"
                checkifEraseableGRIDArray = False
            Case "DZ"
                checkifEraseableGRIDArray = False


            Case "MULTX"
                checkifEraseableGRIDArray = False
            Case "MULTR"
                checkifEraseableGRIDArray = False

            Case "MULTY", "MULTTHT"
                checkifEraseableGRIDArray = False
            Case "MULTZ"
                checkifEraseableGRIDArray = False


            Case "MULTX-"
                checkifEraseableGRIDArray = False
            Case "MULTR-"
                checkifEraseableGRIDArray = False


            Case "MULTY-", "MULTTHT-"
                checkifEraseableGRIDArray = False

            Case "MULTZ-"
                checkifEraseableGRIDArray = False

            Case "ACTNUM"
                checkifEraseableGRIDArray = False
            Case "PORO"
                checkifEraseableGRIDArray = False

            Case "NTG"
                checkifEraseableGRIDArray = False

        End Select


PROC_EXIT:
        Exit Function

PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - checkifEraseableGRIDArray", qOK2)
        Resume PROC_EXIT

    End Function


    '---------------------------------------------------------------------------------------------------------------
    Public Function checkIfGRIDArray(ByRef zKey As String) As Boolean
        '
        ' - check the name for grid data
        '
        Dim qOK2 As Boolean

        On Error GoTo PROC_ERR
        ' Returns True only for the listed grid keywords. Unlisted names, such as TOPS, MULTX or
        ' MULTPV, return False.
        checkIfGRIDArray = False
        'now grid data
        Select Case zKey
            Case "COPY"
                checkIfGRIDArray = True
            Case "DX", "DY"
                checkIfGRIDArray = True
            Case "DZ"
                checkIfGRIDArray = True

            'zPerm
            Case "PERMX", "PERMR"
                checkIfGRIDArray = True
            Case "PERMY", "PERMTHT"
                checkIfGRIDArray = True
            Case "PERMZ"
                checkIfGRIDArray = True


            'zLayer
            Case "PORO"
                checkIfGRIDArray = True
            ' now layer data
            Case "LX"
                checkIfGRIDArray = True
            Case "LY"
                checkIfGRIDArray = True
            Case "LZ"
                checkIfGRIDArray = True

            Case "ACTNUM"
                ' When MaxGap is positive, TransLatePINCHOUTArray writes a modified ACTNUM after
                ' clearing cells thicker than MaxGap.
                If Ecl2ImexGlobals.MaxGap > 0.0 Then
                    checkIfGRIDArray = False
                Else
                    checkIfGRIDArray = True
                End If

            Case "NTG"
                checkIfGRIDArray = True

            Case "DZNET"
                checkIfGRIDArray = True


            Case "DTHETA"
                checkIfGRIDArray = True

            Case "DR"
                checkIfGRIDArray = True


            ' now multipliers
            Case "MULTNUM"
                checkIfGRIDArray = True
            Case "FLUXNUM"
                checkIfGRIDArray = True
            Case "OPERNUM"
                checkIfGRIDArray = True
            Case "DPNUM"
                checkIfGRIDArray = True

                ' - fracture pore volume multipliers are not grid related.

        End Select


PROC_EXIT:
        Exit Function

PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - checkifGRIDArray", qOK2)
        Resume PROC_EXIT

    End Function

    '--------------------------------------------------------------------------------------------------
    Private Function checkifCornerPointGrid(ByRef zGrid As String) As Boolean
        '
        ' - return corner point true if the COORD and ZCORN data exist for the grid.
        '
        Dim Z As Int32, I As Int32, J As Int32, qOK2 As Boolean

        On Error GoTo PROC_ERR
        '
        checkifCornerPointGrid = False

        ' getGridIndex is 1-based. An index of 0 or below, or one beyond either flag array,
        ' returns False without indexing the arrays. Both COORD and ZCORN must be flagged for the
        ' grid.
        Z = recordEclipseKeys.getGridIndex(zGrid)
        I = UBound(Ecl2ImexGlobals.qCOORD_AG) + 1
        J = UBound(Ecl2ImexGlobals.qZCORN_AG) + 1
        If (Z <= I) And (Z <= J) Then
            If (Z > 0) Then
                If (Ecl2ImexGlobals.qCOORD_AG(Z - 1) And Ecl2ImexGlobals.qZCORN_AG(Z - 1)) Then
                    checkifCornerPointGrid = True
                End If
            End If
        End If


PROC_EXIT:
        Exit Function
PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - checkifCornerPointGrid", qOK2)
        Resume PROC_EXIT

    End Function

    '-------------------------------------------------------------------------------------------------------------------------
    Public Sub getCOORDGridArray(ByRef zGrid As String, ByRef qPreserve As Boolean, ByRef scoor(,,,) As Double, ByRef qOK As Boolean)
        '
        ' - load the coord array of a grid
        ' - this is the grid data to be used in the structured grid system
        ' - conversion
        '
        Dim I As Int32, J2 As Int32, K3 As Int32, J As Int32, K As Int32
        Dim NCOORD As Int32, recid As Int32
        Dim ZtotalCount As Int32, NUMRES As Int32, qOK2 As Boolean

        ' The grid's sCoords buffer holds (NX+1)(NY+1) pillars of 6 doubles per reservoir. It is
        ' copied into sCoord, ordered reservoir, Y pillar, X pillar, value, and then transposed
        ' into scoor, ordered value, X pillar, Y pillar, reservoir.
        qOK = False
        On Error GoTo PROC_ERR

        ' - the grid index is the position of the grid array in the coord listing.

        Dim NDIVIX As Int32, NDIVIY As Int32, NDIVIZ As Int32
        Dim zFieldName As String

        zFieldName = ""

        '-
        Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, NDIVIX, NDIVIY, NDIVIZ, qOK2)

        'recordindex
        recid = recordEclipseKeys.getGridIndex(zGrid)

        J2 = NDIVIX + 1
        K3 = NDIVIY + 1


        NUMRES = recordEclipseKeys.getGridProperty(zGrid, "NUMRES")
        If NUMRES = 0 Then
            NUMRES = 1
        End If

        ReDim scoor(5, J2 - 1, K3 - 1, NUMRES - 1)
        ' NCOORD is a byte count for Buffer.BlockCopy. A 2 × 3 grid with one reservoir has 3 × 4
        ' pillars, which is 72 doubles or 576 bytes. A source buffer shorter than this makes
        ' BlockCopy throw, ending with qOK False.
        NCOORD = 6 * J2 * K3 * NUMRES * 8


        ' now dimension the source array
        Dim sCoord(NUMRES - 1, K3 - 1, J2 - 1, 5) As Double

        'do the copy here since we are working block x by block y by 6 points.
        Buffer.BlockCopy(EclipseDictionaryGlobals.tCORNERDATA_AG(recid - 1).sCoords, 0, sCoord, 0, NCOORD)

        'now copy it out one at a time

        For ZtotalCount = 0 To 5

            For J = 0 To J2 - 1
                For I = 0 To K3 - 1
                    For K = 0 To NUMRES - 1
                        scoor(ZtotalCount, J, I, K) = sCoord(K, I, J, ZtotalCount)

                    Next K
                Next I
            Next J
        Next ZtotalCount


        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in  gridProcessor - getCOORDGridArray", qOK2)
        Resume PROC_EXIT

    End Sub

    '-----------------------------------------------------------------------------------
    Public Sub getISYSGridArray(ByRef zGrid As String, ByRef iSys(,) As Int32, ByRef qOK As Boolean)
        '
        ' - get the reservoir layer system of a grid
        ' - only the global grid can hold several reservoirs
        ' -

        Dim I As Int32, J As Int32, N As Int32, N1 As Int32, K As Int32, NZ As Int32, qOK2 As Boolean
        Dim zFieldName As String

        qOK = False
        On Error GoTo PROC_ERR

        zFieldName = ""

        Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, I, N, NZ, qOK2)

        ' Grid index 1 takes NUMRES_G rows, at least one, from the global iSYS_AG. Any other grid
        ' gets one reservoir spanning layers 1 to NZ, with 0 in the third entry.
        J = recordEclipseKeys.getGridIndex(zGrid)

        'number of reservoirs
        If J = 1 Then
            N1 = Ecl2ImexGlobals.NUMRES_G
        Else
            N1 = 1
        End If
        If N1 < 1 Then
            N1 = 1
        End If

        ReDim iSys(2, N1 - 1)
        If J = 1 Then
            For K = 1 To N1
                iSys(0, K - 1) = Ecl2ImexGlobals.iSYS_AG(0, K - 1)
                iSys(1, K - 1) = Ecl2ImexGlobals.iSYS_AG(1, K - 1)
                iSys(2, K - 1) = Ecl2ImexGlobals.iSYS_AG(2, K - 1)

            Next K
        Else
            iSys(0, 0) = 1
            iSys(1, 0) = NZ
            iSys(2, 0) = 0
        End If

        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - getISYSGridArray", qOK2)
        Resume PROC_EXIT

    End Sub

    Private Sub getZCORNGridArray(ByRef zGrid As String, ByRef qPreserve As Boolean, ByRef SCORN() As Single, ByRef qOK As Boolean)
        '
        ' - load the Zcorn array information of a grid
        '
        Dim zFieldName As String
        Dim NDIVIX As Int32, NDIVIY As Int32, NZ As Int32, qOK2 As Boolean
        Dim N5 As Int32, n4 As Int32, recid As Int32

        qOK = False
        On Error GoTo PROC_ERR

        zFieldName = ""

        'recordindex comes from indexing into the refinement data
        recid = recordEclipseKeys.getGridIndex(zGrid)

        Call recordEclipseKeys.getGridDimensions(zGrid, zFieldName, NDIVIX, NDIVIY, NZ, qOK2)

        ' A cell has eight corner depths. A 2 × 2 × 3 grid gives 96 singles, copied as 384 bytes
        ' from the grid's sCorner buffer in stored order.
        n4 = 8 * NDIVIX * NDIVIY * NZ


        ReDim SCORN(n4 - 1)
        N5 = n4 * 4
        Buffer.BlockCopy(EclipseDictionaryGlobals.tCORNERDATA_AG(recid - 1).sCorner, 0, SCORN, 0, N5)


        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in  gridProcessor - getZCORNGridArray", qOK2)
        Resume PROC_EXIT

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    Public Function checkIfDPGRIDArray(ByRef zKey As String) As Boolean
        '
        ' - check the name for dual porosity grid data
        '
        ' - the ACTNUM array is used to determine the active cells to clip the pinchout
        ' - array.  on dual porosity grids you have to fit the grid to the actnum.
        Dim qOK2 As Boolean

        On Error GoTo PROC_ERR
        ' Keyword matching happens only when QDPGRD_G is set. ACTNUM is accepted separately
        ' whenever QDPORO_G is set, even if QDPGRD_G is not.
        checkIfDPGRIDArray = False
        'now grid data
        If Ecl2ImexGlobals.QDPGRD_G Then
            Select Case zKey
                Case "DX", "DY", "DZ"
                    checkIfDPGRIDArray = True
                Case "PERMX", "PERMY", "PERMZ", "PERMR", "PERMTHT"
                    checkIfDPGRIDArray = True
                Case "PORO"
                    checkIfDPGRIDArray = True

                    ' now layer data
                Case "TOPS"
                    checkIfDPGRIDArray = True
                Case "NTG"
                    checkIfDPGRIDArray = True
                Case "DZNET"
                    checkIfDPGRIDArray = True

                Case "ZCORN"
                    checkIfDPGRIDArray = True


            End Select
        End If
        ' - also send through the actnum if dual porosity is specified

        If Ecl2ImexGlobals.QDPORO_G And (zKey = "ACTNUM") Then
            checkIfDPGRIDArray = True
        End If


PROC_EXIT:
        Exit Function

PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - checkifDPGRIDArray", qOK2)
        Resume PROC_EXIT

    End Function

    '-------------------------------------------------------------------------------------
    Public Sub gridOffSet(ByRef COORD() As Double, ByRef nArr As Int32, ByRef OffSetX As Double, ByRef OffSetY As Double, ByRef qOK As Boolean)
        '

        ' Purpose:
        '    Get the offset from the COORD arrays.  Essentially, if the
        '    minimum value for Xori and Yori is > 0, then set the
        '    offset for UTM transformation to that minimum value.
        '
        '
        ' Parameters:
        '    COORD       - Array of the coordinate data
        '    nArr        - size of the COORD array
        '
        ' Declarations:

        Dim dblMinXval As Double, dblMaxXval As Double
        Dim dblMinYval As Double, dblMaxYval As Double

        Dim dblXVal As Double, dblYVal As Double
        Dim I As Int32
        Dim qIsError As Boolean
        ' Begin
        qOK = False
        On Error GoTo PROC_ERR
        OffSetX = 0.0
        OffSetY = 0.0
        'Initial Values in case there is nothing
        'better later.

        dblMinXval = 1.0E+20
        dblMaxXval = -1.0E+20
        dblMinYval = 1.0E+20
        dblMaxYval = -1.0E+20

        ' Get maximum and minimum X and Y from the
        ' coordinates.
        For I = 1 To nArr - 1 Step 3

            ' COORD is scanned in steps of 3, reading x at index I - 1 and y at index I, which
            ' gives the index pairs 0-1, 3-4, 6-7 and so on.
            dblXVal = COORD(I - 1)
            dblYVal = COORD(I)

            If dblXVal < dblMinXval Then dblMinXval = dblXVal
            If dblYVal < dblMinYval Then dblMinYval = dblYVal
            If dblXVal > dblMaxXval Then dblMaxXval = dblXVal
            If dblYVal > dblMaxYval Then dblMaxYval = dblYVal

        Next I

        ' Select the offset

        If dblMaxXval < 0 Then
            ' The offset is the value nearest zero only when all values share a sign. x from 1000
            ' to 5000 gives 1000, x from -300 to -100 gives -100, and -50 to 50 gives 0. If
            ' nothing is read (nArr below 2), the maximum stays -1.0E+20, and both offsets become
            ' -1.0E+20.
            OffSetX = dblMaxXval
        ElseIf dblMinXval > 0.0 Then
            OffSetX = dblMinXval
        End If


        If dblMaxYval < 0.0 Then
            OffSetY = dblMaxYval
        ElseIf dblMinYval > 0.0 Then
            OffSetY = dblMinYval
        End If
        qOK = True

PROC_EXIT:
        Exit Sub


PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in  gridProcessor - gridOffset", qIsError)
        Resume PROC_EXIT

    End Sub


    '-----------------------------------------------------------------------------------------------
    Public Sub TransLateAdditionalGridData(ByRef qOK As Boolean)
        '
        ' - specific for the PERMX, PERMY and PERMZ data
        ' - if the number of divisions in a direction is one and the permeability
        ' - is missing, copy it from another direction.
        '----------------------------------------------------------------------------------------------------------------------------------------------------

        Dim I As Int32, N3 As Int32, N2 As Int32, zToken As String
        Dim zTemp As String, zKey As String, qOK2 As Boolean, zCom() As String, nz As Int32
        Dim zKeyword() As String

        qOK = False
        On Error GoTo PROC_ERR

        ' - now do the copy perm options here

        zTemp = ""
        zToken = ""
        zKey = ""

        ReDim zCom(2)
        ReDim zKeyword(2)
        ' For each axis with one division and no permeability given, an *EQUALS copy from another
        ' given direction is queued, preferring the earlier axis. For example, NDIVIX 1 without
        ' PERMX but with both PERMY and PERMZ gives "*PERMI *EQUALSJ". At most three cards are
        ' queued.
        nz = 0

        If Not Ecl2ImexGlobals.qPERMX_G And (Ecl2ImexGlobals.NDIVIX_G = 1) Then

            If Ecl2ImexGlobals.qPERMY_G Then
                zTemp = "*EQUALSJ"
            ElseIf Ecl2ImexGlobals.qPERMZ_G Then
                zTemp = "*EQUALSK"
            End If

        End If

        If Not String.IsNullOrEmpty(zTemp) Then
            nz = nz + 1
            zCom(nz - 1) = zTemp
            zKeyword(nz - 1) = "*PERMI " + zTemp

        End If

        zTemp = ""

        If Not Ecl2ImexGlobals.qPERMY_G And (Ecl2ImexGlobals.NDIVIY_G = 1) Then
            If Ecl2ImexGlobals.qPERMX_G Then
                zTemp = "*EQUALSI"
            ElseIf Ecl2ImexGlobals.qPERMZ_G Then
                zTemp = "*EQUALSK"
            End If


        End If

        If Not String.IsNullOrEmpty(zTemp) Then
            nz = nz + 1
            zCom(nz - 1) = zTemp
            zKeyword(nz - 1) = "*PERMJ " + zTemp

        End If


        zTemp = ""
        If Not Ecl2ImexGlobals.qPERMZ_G And (Ecl2ImexGlobals.NDIVIZ_G = 1) Then

            If Ecl2ImexGlobals.qPERMX_G Then
                zTemp = "*EQUALSI"
            ElseIf Ecl2ImexGlobals.qPERMY_G Then
                zTemp = "*EQUALSJ"
            End If


        End If

        If Not String.IsNullOrEmpty(zTemp) Then
            nz = nz + 1
            zCom(nz - 1) = zTemp

            zKeyword(nz - 1) = "*PERMK " + zTemp

        End If


        For I = 1 To nz
            zTemp = zCom(I - 1)
            zToken = zKeyword(I - 1)
            zKey = ""
            ' Each queued card goes out through TransLateToken with section 2, in the order I, J,
            ' K.
            Call ECLipse2Imex.TransLateToken(0, 0, 0, zToken, zKey, 0, "", 2, N2, N3, qOK2)
        Next


        qOK = True

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - TransLateAdditionalGRIDData", qOK2)
        Resume PROC_EXIT

    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------
    Public Function checkIfDualPoroGRIDArray(ByRef zKey As String) As Boolean
        '
        ' - check the name for grid data
        ' - this routine is used only with the dual porosity code and writing on
        ' - the IMEX file
        Dim qOK2 As Boolean

        On Error GoTo PROC_ERR
        ' Compared with checkIfGRIDArray, this list adds MULTPV, accepts ACTNUM without the MaxGap
        ' test, and leaves out COPY, DX, DY, DZ, DTHETA, DR and DPNUM.
        checkIfDualPoroGRIDArray = False
        'now grid data
        Select Case zKey

            'zPerm
            Case "PERMX", "PERMR"
                checkIfDualPoroGRIDArray = True
            Case "PERMY", "PERMTHT"
                checkIfDualPoroGRIDArray = True
            Case "PERMZ"
                checkIfDualPoroGRIDArray = True


            'zLayer
            Case "PORO"
                checkIfDualPoroGRIDArray = True

            ' now layer data
            Case "LX"
                checkIfDualPoroGRIDArray = True
            Case "LY"
                checkIfDualPoroGRIDArray = True
            Case "LZ"
                checkIfDualPoroGRIDArray = True
            Case "ACTNUM"
                checkIfDualPoroGRIDArray = True

            Case "NTG"
                checkIfDualPoroGRIDArray = True

            Case "DZNET"
                checkIfDualPoroGRIDArray = True

            ' now multipliers
            Case "MULTPV"
                checkIfDualPoroGRIDArray = True
            Case "MULTNUM"
                checkIfDualPoroGRIDArray = True
            Case "FLUXNUM"
                checkIfDualPoroGRIDArray = True
            Case "OPERNUM"
                checkIfDualPoroGRIDArray = True


        End Select


PROC_EXIT:
        Exit Function

PROC_ERR:
        '
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in gridProcessor - checkifDualPoroGRIDArray", qOK2)
        Resume PROC_EXIT

    End Function


End Module
