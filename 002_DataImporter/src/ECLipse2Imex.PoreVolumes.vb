' Turns the pore-volume edits stored in the shared vModify_AG table into IMEX keywords. Both
' routines walk rows 1..nModify_G and skip any row whose column 0 or column 12 is empty. Column 0
' holds the keyword, column 2 the operation, columns 3–8 the 1-based box x1,x2,y1,y2,z1,z2, column
' 9 the section number and column 1 a constant value. TransLateEclipseKeyNewMULTPV multiplies
' MULTPV, PORV-multiply and region-multiplier arrays into one global MULTPV array, then empties
' the shared MULTREGP arrays, so it must run after they are filled. TransLateEclipseKeyNewPORV
' writes explicit pore volumes as block-group PORVOL commands, splitting a box between matrix and
' fracture layers when QDPORO_G is set.
Partial Module ECLipse2Imex

    ''' <summary>
    ''' Output goes through TranslateKeywordArray only when some row set qFound or either MULTREGP
    ''' position is positive; otherwise the routine writes nothing, but it still empties the
    ''' MULTREGP arrays.
    ''' </summary>
    Public Sub TransLateEclipseKeyNewMULTPV(ByRef zGrid As String, ByRef qOK As Boolean)
        ' qOK starts False, and only the last step of the normal path sets it True, so any
        ' run-time error routed to L1 returns False.
        qOK = False
        On Error GoTo L1
        Dim nx As Integer, ny As Integer, nz As Integer
        Dim x As Integer, y As Integer, z As Integer
        Dim nOffSet As Integer, iSectionsEdit As Integer
        Dim i As Integer, nSect As Integer
        Dim x1 As Integer, x2 As Integer
        Dim y1 As Integer, y2 As Integer
        Dim z1 As Integer, z2 As Integer
        Dim qx As Boolean
        Dim sMULTPVArr(,,) As Single
        Dim sPORVArr(,,) As Single
        Dim sMULTREGParr(,,) As Single
        Dim qFirst As Boolean


        Dim zGrid1 As String = ""
        Dim zRegnum As String = ""

        ' These are one-cell placeholders; the real sizes come from Allocate3DSingleArray once
        ' getGridDimensions has supplied nx, ny and nz.
        ReDim sMULTPVArr(0, 0, 0)
        ReDim sPORVArr(0, 0, 0)
        ReDim sMULTREGParr(0, 0, 0)
        Call getGridDimensions(zGrid, zGrid1, nx, ny, nz, qFirst)

        Call Allocate3DSingleArray(nx, ny, nz, True, 1, sMULTPVArr, qFirst)
        Call Allocate3DSingleArray(nx, ny, nz, True, 1, sPORVArr, qFirst)
        Call Allocate3DSingleArray(nx, ny, nz, True, 1, sMULTREGParr, qFirst)
        ' nOffSet splits sections between the two arrays: a row whose |section| is at most
        ' |nOffSet| fills sMULTPVArr, and any larger one fills sPORVArr (with nOffSet = 40,
        ' section 25 goes to the first and section 60 to the second).
        nOffSet = iSections_AG(1, 1)

        Dim qFound As Boolean = False

        ' The loop counts rows from 1, while the table is indexed from 0, hence every i - 1.
        For i = 1 To nModify_G
            If Not String.IsNullOrEmpty(vModify_AG(0, i - 1)) And Not String.IsNullOrEmpty(vModify_AG(12, i - 1)) Then
                If vModify_AG(0, i - 1).ToUpper = "MULTPV" Then
                    If Not String.IsNullOrEmpty(vModify_AG(2, i - 1)) Then
                        If vModify_AG(2, i - 1) = "GET" Then
                            ' CInt on non-numeric text raises an error, which jumps to L1 and
                            ' abandons the whole routine with qOK still False.
                            nSect = CInt(vModify_AG(9, i - 1))
                            If Math.Abs(nSect) <= Math.Abs(nOffSet) Then
                                Call setUpArrayFromZMODIFYGET(i, sMULTPVArr, qFirst)
                            Else
                                Call setUpArrayFromZMODIFYGET(i, sPORVArr, qFirst)
                            End If
                        ElseIf vModify_AG(2, i - 1) = "EQUALS" Then

                            nSect = CInt(vModify_AG(9, i - 1))

                            If Math.Abs(nSect) <= Math.Abs(nOffSet) Then
                                Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sMULTPVArr, qFirst)

                            Else
                                Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sPORVArr, qFirst)
                            End If

                        ElseIf vModify_AG(2, i - 1) = "ADDREG" Or vModify_AG(2, i - 1) = "MULTIREG" Or vModify_AG(2, i - 1) = "EQUALREG" Then

                            nSect = CInt(vModify_AG(9, i - 1))

                            If Math.Abs(nSect) <= Math.Abs(nOffSet) Then
                                ' The value from getProcessArrayStopPos is replaced on the next
                                ' line, so getREGNUMArray always receives iSections_AG(1, 1).
                                iSectionsEdit = getProcessArrayStopPos(2, "EDIT")
                                iSectionsEdit = iSections_AG(1, 1)
                                ' getREGNUMArray refreshes the shared sREGNUM_AG for row i, and it
                                ' must run before SetUpArrayFromZMODIFY reads that array for the
                                ' same row.
                                Call getREGNUMArray(zGrid, 2, iSectionsEdit, sREGNUM_AG, zRegnum, i, qx, qFirst)
                                Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sMULTPVArr, qFirst)
                            Else
                                iSectionsEdit = iSections_AG(1, 1)
                                Call getREGNUMArray(zGrid, 2, iSectionsEdit, sREGNUM_AG, zRegnum, i, qx, qFirst)
                                Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sPORVArr, qFirst)
                            End If

                        End If

                    End If
                    ' Any MULTPV row with a non-empty operation sets qFound, even one whose
                    ' operation matches no branch above.
                    qFound = True
                ElseIf vModify_AG(0, i - 1).ToUpper = "PORV" Then

                    If Not String.IsNullOrEmpty(vModify_AG(2, i - 1)) Then
                        If vModify_AG(2, i - 1) = "MULTIPLY" Then
                            Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sMULTREGParr, qFirst)
                            qFound = True
                        ElseIf vModify_AG(2, i - 1) = "GET" Or vModify_AG(2, i - 1) = "EQUAL" Or vModify_AG(2, i - 1) = "EQUALS" Then
                            ' These PORV rows do not set qFound; they only force the multipliers
                            ' to 1 inside their box, so the final product leaves those cells
                            ' unscaled.
                            x1 = CInt(vModify_AG(3, i - 1))
                            x2 = CInt(vModify_AG(4, i - 1))
                            y1 = CInt(vModify_AG(5, i - 1))
                            y2 = CInt(vModify_AG(6, i - 1))
                            z1 = CInt(vModify_AG(7, i - 1))
                            z2 = CInt(vModify_AG(8, i - 1))
                            For z = z1 To z2
                                For y = y1 To y2
                                    For x = x1 To x2
                                        ' The box is 1-based and the arrays are 0-based: x1 = 2,
                                        ' x2 = 3 writes indices 1 and 2.
                                        sMULTREGParr(x - 1, y - 1, z - 1) = 1
                                        sMULTPVArr(x - 1, y - 1, z - 1) = 1
                                        ' sArrMULTREGP is reset only when iMULTREGPPos lies
                                        ' strictly between 0 and nOffSet.
                                        If iMULTREGPPos > 0 And iMULTREGPPos < nOffSet Then
                                            sArrMULTREGP(x - 1, y - 1, z - 1) = 1
                                        End If
                                    Next
                                Next
                            Next
                        ElseIf vModify_AG(2, i - 1) = "MULTIREG" Then
                            iSectionsEdit = iSections_AG(1, 1)
                            Call getREGNUMArray(zGrid, 2, iSectionsEdit, sREGNUM_AG, zRegnum, i, qx, qFirst)
                            Call SetUpArrayFromZMODIFY(i, sREGNUM_AG, sMULTREGParr, qFirst)
                            qFound = True

                        End If

                    End If

                End If
            End If
        Next i


        ' Each cell ends as MULTPV × PORV multiplier × MULTREGP-region multiplier, times
        ' sArrMULTREGP and sArrMULTREGP_E when their positions are positive; for example 1.2 × 1 ×
        ' 0.5 = 0.6, then × 2 from sArrMULTREGP gives 1.2.
        If qFound Or iMULTREGPPos > 0 Or iMULTREGPPos_E > 0 Then
            For z = 1 To nz
                For y = 1 To ny
                    For x = 1 To nx
                        sMULTPVArr(x - 1, y - 1, z - 1) = sMULTPVArr(x - 1, y - 1, z - 1) * sPORVArr(x - 1, y - 1, z - 1) * sMULTREGParr(x - 1, y - 1, z - 1)
                        If iMULTREGPPos > 0 Then
                            sMULTPVArr(x - 1, y - 1, z - 1) = sMULTPVArr(x - 1, y - 1, z - 1) * sArrMULTREGP(x - 1, y - 1, z - 1)
                        End If
                        If iMULTREGPPos_E > 0 Then
                            sMULTPVArr(x - 1, y - 1, z - 1) = sMULTPVArr(x - 1, y - 1, z - 1) * sArrMULTREGP_E(x - 1, y - 1, z - 1)
                        End If
                    Next x
                Next y
            Next z

            ' The combined array is written once as a GLOBAL MULTPV keyword, replacing any per-row
            ' output.
            Call TranslateKeywordArray("MULTPV", "GLOBAL", 2, 0, sMULTPVArr, False, False, qFirst)
            zGrid1 = "WARNING: DataImporter will produce a global *VOLMOD array with existing MULTPV, MULTPLY PORV and MULTREGP."
            ' qSilent_G suppresses only the message box; the same warning is always sent to the
            ' debug log.
            If Not qSilent_G Then
                MsgBox(zGrid1)
            End If
            DataImporterDebug("DEBUG", zGrid1, qFirst)
        End If

        ' Shrinking the shared MULTREGP arrays here means any later code sees one-cell arrays, so
        ' this routine must come after every other user of them.
        ReDim sArrMULTREGP(0, 0, 0)
        ReDim sArrMULTREGP_E(0, 0, 0)

        qOK = True
L0:     Exit Sub
L1:
        DataImporterDebug("DEBUG", CStr(ErrorToString()) & " in ECLipse2Imex - TransLateEclipseKeyNewMULTPV", qFirst)
        ' Resume L0 clears the error state and leaves through the normal exit, skipping qOK =
        ' True.
        Resume L0

    End Sub

    ''' <summary>
    ''' Each matching PORV GET row produces a block group with its values, and each EQUALS row
    ''' produces a block group with one constant; nPORV_G numbers the groups.
    ''' </summary>
    Public Sub TransLateEclipseKeyNewPORV(ByRef zGrid As String, ByRef iSect As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo L1
        Dim zGrid1 As String = ""
        Dim x As Integer
        Dim j As Integer, i As Integer, nSect As Integer
        Dim x1 As Integer, x2 As Integer
        Dim y1 As Integer, y2 As Integer
        Dim z1 As Integer, z2 As Integer
        Dim zCommand As String
        Dim qDPORO As Boolean
        Dim nx As Integer, ny As Integer, nz As Integer, nDataType As Integer
        Dim sArr() As Single
        Dim zPORV As String, qDPORV As String = CStr(False)
        Dim sArr3D(,,) As Single
        Dim nNums As Integer = 0
        Dim qTemp As Boolean
        Dim sArrTemp2 As String = ""
        Dim sArrTemp(0) As Single
        Dim nTemp As Integer
        Dim nGrid As Integer
        Dim nGridPlusFrac As Integer
        Dim nx1 As Integer, ny1 As Integer, ny2 As Integer

        ReDim sArr3D(0, 0, 0)
        ReDim sArr(0)
        qDPORO = False
        For i = 1 To nModify_G
            If Not String.IsNullOrEmpty(vModify_AG(0, i - 1)) And Not String.IsNullOrEmpty(vModify_AG(12, i - 1)) Then
                ' Column 12 is upper-cased but zGrid is compared as passed, so rows match only
                ' when zGrid is in upper case.
                If vModify_AG(0, i - 1).ToUpper = "PORV" And vModify_AG(12, i - 1).ToUpper = zGrid Then
                    qDPORO = True

                    If Not String.IsNullOrEmpty(vModify_AG(2, i - 1)) Then
                        If vModify_AG(2, i - 1) = "GET" Then
                            x1 = CInt(vModify_AG(3, i - 1))
                            x2 = CInt(vModify_AG(4, i - 1))
                            y1 = CInt(vModify_AG(5, i - 1))
                            y2 = CInt(vModify_AG(6, i - 1))
                            z1 = CInt(vModify_AG(7, i - 1))
                            z2 = CInt(vModify_AG(8, i - 1))
                            nSect = CInt(vModify_AG(9, i - 1))
                            ' Box sizes are inclusive counts: x1 = 2, x2 = 4 gives nx = 3, and a 3
                            ' × 2 × 5 box gives nDataType = 30 values.
                            nx = x2 - x1 + 1
                            ny = y2 - y1 + 1
                            nz = z2 - z1 + 1
                            nDataType = nx * ny * nz
                            ReDim sArr(nDataType - 1)
                            ' getEclipseArray fills sArr with nDataType values from section nSect;
                            ' the later slices rely on x varying fastest, then y, then z.
                            Call getEclipseArray(nSect, nDataType, sArr, nNums, qTemp)
                            ' In FIELD units every value read is scaled by 5.614583 before it is
                            ' written or stored.
                            If zUnits_G = "FIELD" Then
                                For x = 1 To nDataType
                                    sArr(x - 1) = CSng(sArr(x - 1) * 5.614583)
                                Next x
                            End If
                            ' nPORV_G is shared and only ever grows, so each block group
                            ' gets its own 'PORV1', 'PORV2', ... name across calls.
                            nPORV_G += 1
                            If QDPORO_G Then
                                ' Integer division splits the layers: with NDIVIZ_G = 20, layers
                                ' 1..10 are written as *MATRIX and layers 11..20 as *FRACTURE.
                                nGrid = NDIVIZ_G \ 2
                                ' The box lies wholly in the matrix half, so its layers are
                                ' written unchanged.
                                If z2 <= nGrid Then
                                    zPORV = "'PORV" & nPORV_G.ToString & "'"
                                    zcommand = "*SBLOCKGROUP " & zPORV & " " & nx.ToString & " " & ny.ToString & _
                                      " " & nz.ToString & System.Environment.NewLine & _
                                        "     " & x1.ToString & ":" & x2.ToString & " " & y1.ToString & ":" & y2.ToString & _
                                        " " & z1.ToString & ":" & z2.ToString & System.Environment.NewLine & _
                                        "*END_SBLOCKGROUP"

                                    zcommand = zcommand & System.Environment.NewLine & "*PORVOL *MATRIX *SBG " & zPORV & " *ALL"
                                    ' TranslateToken writes the block-group header and PORVOL
                                    ' line, and TranslateArray then writes the values that *ALL
                                    ' refers to; the order must stay.
                                    Call TranslateToken(0, 0, 0, zCommand, "", 0, "", 2, nGridPlusFrac, nTemp, qTemp)
                                    Call TranslateArray(sArr, UBound(sArr) + 1, 2, qTemp)
                                ElseIf z1 > nGrid Then

                                    ' Fracture layers are renumbered from 1: with nGrid = 10, z1 =
                                    ' 12 and z2 = 15, the group covers fracture layers 2:5.
                                    ny1 = z1 - nGrid
                                    ny2 = z2 - nGrid

                                    zPORV = "'PORV" & nPORV_G.ToString & "'"
                                    zcommand = "*SBLOCKGROUP " & zPORV & " " & nx.ToString & " " & ny.ToString & _
                                      " " & nz.ToString & System.Environment.NewLine & _
                                        "     " & x1.ToString & ":" & x2.ToString & " " & y1.ToString & ":" & y2.ToString & _
                                        " " & ny1.ToString & ":" & ny2.ToString & System.Environment.NewLine & _
                                        "*END_SBLOCKGROUP"

                                    zcommand = zcommand & System.Environment.NewLine & "*PORVOL *FRACTURE *SBG " & zPORV & " *ALL"
                                    Call TranslateToken(0, 0, 0, zCommand, "", 0, "", 2, nGridPlusFrac, nTemp, qTemp)
                                    Call TranslateArray(sArr, UBound(sArr) + 1, 2, qTemp)
                                Else ' This means has both matrix and fracture
                                    ' A box spanning both halves is split by layer: with nGrid =
                                    ' 10, z1 = 3 and z2 = 17, the first nx*ny*8 values go to matrix
                                    ' layers 3..10 and the next nx*ny*7 to fracture layers 1..7.
                                    ny2 = z2 - nGrid
                                    ' nz is reused here as the matrix layer count, and the matrix
                                    ' block-group header uses this reduced value.
                                    nz = nGrid - z1 + 1
                                    nx1 = nx * ny * nz
                                    ReDim sArrTemp(nx1 - 1)
                                    For j = 1 To nx1
                                        sArrTemp(j - 1) = sArr(j - 1)
                                    Next j

                                    zPORV = "'PORV" & nPORV_G.ToString & "'"
                                    zcommand = "*SBLOCKGROUP " & zPORV & " " & nx.ToString & " " & ny.ToString & _
                                     " " & nz.ToString & System.Environment.NewLine & _
                                        "     " & x1.ToString & ":" & x2.ToString & " " & y1.ToString & ":" & y2.ToString & _
                                        " " & z1.ToString & ":" & nGrid.ToString & System.Environment.NewLine & _
                                        "*END_SBLOCKGROUP"

                                    zcommand = zcommand & System.Environment.NewLine & "*PORVOL *MATRIX *SBG " & zPORV & " *ALL"
                                    Call TranslateToken(0, 0, 0, zCommand, "", 0, "", 2, nGridPlusFrac, nTemp, qTemp)
                                    Call TranslateArray(sArrTemp, UBound(sArrTemp) + 1, 2, qTemp)

                                    ' ny1 is reused as the number of fracture values, nx × ny ×
                                    ' ny2.
                                    ny1 = nx * ny * ny2
                                    ReDim sArrTemp(ny1 - 1)
                                    For j = 1 To ny1
                                        ' The fracture values start right after the matrix ones.
                                        sArrTemp(j - 1) = sArr(j + nx1 - 1)
                                    Next j

                                    ' The fracture part gets its own block group over fracture
                                    ' layers 1..ny2.
                                    nPORV_G += 1
                                    zPORV = "'PORV" & nPORV_G.ToString & "'"
                                    zcommand = "*SBLOCKGROUP " & zPORV & " " & nx.ToString & " " & ny.ToString & _
                                     " " & ny2.ToString & System.Environment.NewLine & _
                                        "     " & x1.ToString & ":" & x2.ToString & " " & y1.ToString & ":" & y2.ToString & _
                                        " 1:" & ny2.ToString & System.Environment.NewLine & _
                                        "*END_SBLOCKGROUP"
                                    zcommand = zcommand & System.Environment.NewLine & "*PORVOL *FRACTURE *SBG " & zPORV & " *ALL"
                                    Call TranslateToken(0, 0, 0, zCommand, "", 0, "", 2, nGridPlusFrac, nTemp, qTemp)
                                    Call TranslateArray(sArrTemp, UBound(sArrTemp) + 1, 2, qTemp)
                                End If
                            Else
                                ' Without dual porosity the header is skipped when the box is
                                ' empty, but TranslateArray still runs on sArr.
                                If nDataType > 0 Then
                                    zPORV = "'PORV" & nPORV_G.ToString & "'"
                                    zcommand = "*SBLOCKGROUP " & zPORV & " " & nx.ToString & " " & ny.ToString & _
                                                    " " & nz.ToString & System.Environment.NewLine & _
                                                    "     " & x1.ToString & ":" & x2.ToString & " " & y1.ToString & ":" & y2.ToString & _
                                                    " " & z1.ToString & ":" & z2.ToString & System.Environment.NewLine & _
                                                    "*END_SBLOCKGROUP"
                                    zcommand = zcommand & System.Environment.NewLine & "*PORVOL *SBG " & zPORV & "    *ALL"
                                    Call TranslateToken(0, 0, 0, zCommand, "", 0, "", 2, nGridPlusFrac, nTemp, qTemp)
                                End If
                                Call TranslateArray(sArr, UBound(sArr) + 1, 2, qTemp)

                            End If
                            ' UpDatePoreVolume gets the full sArr with the original box and the
                            ' last group name; after a matrix/fracture split that name is the
                            ' fracture group's.
                            Call UpDatePoreVolume(sArr, x1, x2, y1, y2, z1, z2, zPORV, qTemp)
                        ElseIf vModify_AG(2, i - 1) = "EQUALS" Then
                            x1 = CInt(vModify_AG(3, i - 1))
                            x2 = CInt(vModify_AG(4, i - 1))
                            y1 = CInt(vModify_AG(5, i - 1))
                            y2 = CInt(vModify_AG(6, i - 1))
                            z1 = CInt(vModify_AG(7, i - 1))
                            z2 = CInt(vModify_AG(8, i - 1))
                            nx = x2 - x1 + 1
                            ny = y2 - y1 + 1
                            nz = z2 - z1 + 1
                            ' Each EQUALS row takes the next group number, and the box is written
                            ' with *CON and one value instead of an array.
                            nPORV_G += 1
                            zPORV = "'PORV" & nPORV_G.ToString & "'"
                            zcommand = "*SBLOCKGROUP " & zPORV & " " & nx.ToString & " " & ny.ToString & _
                                                " " & nz.ToString & System.Environment.NewLine & _
                                                "     " & x1.ToString & ":" & x2.ToString & " " & y1.ToString & ":" & y2.ToString & _
                                                " " & z1.ToString & ":" & z2.ToString & System.Environment.NewLine & _
                                                "*END_SBLOCKGROUP"
                            zcommand = zcommand & System.Environment.NewLine & "*PORVOL *SBG " & zPORV & "    *CON"
                            If zUnits_G = "FIELD" Then
                                ' This scales the entry stored in vModify_AG itself, so the scaled
                                ' value stays in the shared table after this call.
                                vModify_AG(1, i - 1) = vModify_AG(1, i - 1) * 5.614583
                            End If
                            zcommand = zcommand & "  " & vModify_AG(1, i - 1).ToString

                            Call TranslateToken(0, 0, 0, zCommand, "", 0, "", 2, nGridPlusFrac, nTemp, qTemp)
                        End If ' End GET

                    End If
                End If ' Matches PORV Grid Test
            End If ' Matches Length Check
        Next i

        ' qOK becomes True only when every matching row has been translated without error.
        qOK = True
L0:     Exit Sub
L1:
        ' Errors here are logged with qTemp, the flag last set by the translation calls, in place
        ' of the routine's own.
        DataImporterDebug("DEBUG", CStr(ErrorToString()) & " in ECLipse2Imex - TransLateEclipseKeyNewPORV", qTemp)
        Resume L0
    End Sub


End Module
