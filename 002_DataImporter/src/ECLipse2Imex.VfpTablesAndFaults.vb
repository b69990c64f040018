' Post-processes translated run lines and turns fault definitions into segment lists and
' transmissibility modifiers. tidyVFPTables works on the line array zImexRun through its keyword
' index zImexRunKeys, where row 0 holds the entry text, row 1 its 1-based line number and row 2
' the keyword. It measures each PTUBE table, strips ATTACHTO from wells whose group is unknown and
' gathers GROUP lines. It then rebuilds the array so tables appear in number order with dummy
' copies filling gaps, and places the gathered group lines before the first WELL.
' TransLateEclipseKeyFAULTS stores each line of one fault keyword in the global fault arrays and,
' when qIncFaults_G is set, adds a MULTFLT modifier to CommonProcessor. Lines to drop are marked
' "*SSDONE", and both subs log runtime errors and leave qOK False.
Partial Module ECLipse2Imex

    ''' <summary>
    ''' Row 1 of zImexRunKeys is read with Val as a 1-based index into zImexRun. On success zImexRun
    ''' and nImexRun are replaced by the rebuilt array and its count. Table numbers index v
    ''' directly, so they must lie from 1 to NMMVFT_G; any other number raises an error that ends in
    ''' Abort with qOK still False.
    ''' </summary>
    Public Sub tidyVFPTables(ByRef zImexRunKeys(,) As String,
                             ByRef nImexRunKeys As Integer,
                             ByRef zImexRun() As String,
                             ByRef nImexRun As Integer, ByRef qOK As Boolean)

        Dim jj, j, k, nn, ll, nLen, iGroup As Integer
        Dim nTables As Integer
        Dim nBHPTMin As Integer
        Dim nFirstTable As Integer
        Dim nTID As Integer
        Dim n1, n2, nVFPT, nTable, j1 As Integer
        Dim nAdd As Integer
        Dim nCellList As Integer
        Dim nSplit, nSplit2 As Integer
        Dim flag, qAddDummies, qOKLocal As Boolean
        Dim qFirstPTUBE, qFirstWELL As Boolean
        Dim line, key, strValue, keyChar, keyval, strToCheck, strToCheck5, strGroup, modName As String
        Dim c2index() As String
        Dim zImexCopy() As String
        Dim zNewLines() As String
        Dim line1() As String
        Dim line2() As String
        ' v holds one column per table slot: row 0 first line, row 1 last line, row 2 line count
        ' and row 3 table number. Row 3 is 0 while the slot is unseen and negative for a dummy
        ' that copies the table numbered by its absolute value.
        Dim v(,) As Integer
        ' jadd maps each output slot to the table whose lines fill it: the slot number itself when
        ' that table exists, or minus the lowest table number for a dummy.
        Dim jadd() As Integer

        qOK = False
        On Error GoTo Abort

        key = ""
        strValue = ""
        strGroup = ""
        line = ""
        keyChar = ""
        keyval = ""
        strToCheck = ""
        strToCheck5 = ""

        ReDim line1(0)
        modName = ""
        ReDim v(0, 0)
        ReDim jadd(0)

        ' Initial capacity handed to UpdateStringArray for the gathered GROUP lines.
        nTables = 100
        ReDim c2index(nTables - 1)

        ' NMMVFT_G sets how many table slots, 1 to nVFPT, the output must contain; when it is 0, v
        ' and jadd keep their single-element placeholders.
        nVFPT = NMMVFT_G

        If nVFPT > 0 Then
            ReDim v(3, nVFPT - 1)
            ReDim jadd(nVFPT - 1)
        End If

        ' Starts high so the first positive table number lowers it; it ends as the lowest table
        ' number seen, which serves as the template for dummies.
        nBHPTMin = 20000000
        nAdd = 0
        qFirstPTUBE = True
        qFirstWELL = True
        nTID = 0
        modName = ""


        '   first loop to find where to add dummy VFPTABLE for any unreferenced tables

        For j = 1 To nImexRunKeys
            If String.IsNullOrEmpty(zImexRunKeys(2, j - 1)) Then
                nLen = 0
            Else
                nLen = zImexRunKeys(2, j - 1).Length
            End If
            ' Keys shorter than six characters are taken whole, so Substring never runs past the
            ' end.
            If nLen > 5 Then
                key = zImexRunKeys(2, j - 1).Substring(0, 6).Trim
            Else
                key = zImexRunKeys(2, j - 1).Substring(0, nLen).Trim
            End If
            ' strValue keeps its previous value when the entry text is empty.
            If Not String.IsNullOrEmpty(zImexRunKeys(0, j - 1)) Then
                strValue = zImexRunKeys(0, j - 1).Trim
            End If

            If (key = "*PTUBE" Or key = "PTUBE") Then
                ' nFirstTable is the line of the first PTUBE in key order; the rebuilt tables are
                ' inserted there.
                If qFirstPTUBE = True Then
                    nFirstTable = Val(zImexRunKeys(1, j - 1))
                    qFirstPTUBE = False
                End If

                '   end of last table will be start of next TABLE or next keyword
                flag = False
                nAdd = nAdd + 1
                n1 = Val(zImexRunKeys(1, j - 1))
                n2 = nImexRun
                For jj = n1 + 1 To nImexRun
                    line = zImexRun(jj - 1)
                    If Not String.IsNullOrEmpty(line) Then
                        ll = line.Length
                        keyChar = line.Substring(0, 1)
                        If ll > 1 Then
                            keyval = line.Substring(0, 2)
                        Else
                            keyval = ""
                        End If
                        If keyval = "**" Then
                            ' nothing to do
                        Else
                            strToCheck = ""
                            strToCheck5 = ""
                            If ll > 3 Then
                                strToCheck = line.Substring(0, 4)
                                If ll > 4 Then
                                    strToCheck5 = line.Substring(0, 5)
                                End If
                            End If
                            If flag Then
                                If keyChar = "*" Or keyChar Like "[A-Za-z]" Then
                                    n2 = jj - 1
                                    Exit For
                                End If
                            End If
                            If strToCheck = "BHPT" Or strToCheck5 = "*BHPT" Then
                                flag = True
                            End If
                        End If
                    End If
                Next jj

                '   store details of table
                Call splitSeparatedStringIntoArray(strValue, " ", line1, nSplit, qOKLocal)
                ' The entry text is split on spaces: word 2 is the table number, and word 1 is the
                ' name repeated in dummy headers. modName is only set while empty, so it comes
                ' from the first table seen with a positive number.
                nTable = Val(line1(2))
                If nTable < nBHPTMin And nTable > 0 Then
                    nBHPTMin = nTable
                    If modName = "" Then modName = line1(1)
                End If
                k = n2 - n1 + 1
                v(0, nTable - 1) = n1
                v(1, nTable - 1) = n2
                v(2, nTable - 1) = k
                v(3, nTable - 1) = nTable

            ElseIf key = "*WELL" Or key = "WELL" Then
                '   check if wells are attached to groups
                '   find the last word of the entry. Assume it is group name
                If InStr(1, strValue, "ATTACHTO") > 0 Then
                    ' The last word is taken as the group name, its quotes removed, and looked up
                    ' in row 0 of zWellGroupList_AG.
                    Call splitSeparatedStringIntoArray(strValue, " ", line2, nSplit2, qOKLocal)
                    strGroup = line2(nSplit2 - 1)
                    strGroup = Remove(strGroup, "'")
                    iGroup = 0
                    For k = 1 To nWellGroupList_G
                        If strGroup = zWellGroupList_AG(0, k - 1) Then
                            iGroup = k
                            Exit For
                        End If
                    Next

                    ' For an unknown group, the well line is rebuilt from the words before the
                    ' first word containing ATTACHTO. This drops the attachment and everything
                    ' after it, and the kept words are rejoined with single spaces.
                    If iGroup = 0 Then
                        '    group not in list so delete attachment keyword
                        nn = Val(zImexRunKeys(1, j - 1))
                        line = ""

                        For jj = 1 To nSplit2
                            If InStr(1, line2(jj - 1), "ATTACHTO") > 0 Then
                                Exit For
                            End If
                            line = line & " " & line2(jj - 1)
                        Next jj

                        '   replace processed WELL line with modified line
                        zImexRun(nn - 1) = line.Trim
                    End If

                End If

                '   check for earliest WELL keyword
                If qFirstWELL Then
                    ' nTID marks where gathered GROUP lines go; it is recomputed later if the
                    ' tables are moved.
                    nn = Val(zImexRunKeys(1, j - 1))
                    nTID = nn
                    qFirstWELL = False
                End If
            End If
        Next j


        ' Second pass: each GROUP line is handed to UpdateStringArray, with nCellList then used as
        ' the count of entries in c2index. The original line is marked *SSDONE so the later copies
        ' drop it.
        For j = 1 To nImexRunKeys
            If String.IsNullOrEmpty(zImexRunKeys(2, j - 1)) Then
                nLen = 0
            Else
                nLen = zImexRunKeys(2, j - 1).Length
            End If
            If nLen > 5 Then
                key = zImexRunKeys(2, j - 1).Substring(0, 6).Trim
            Else
                key = zImexRunKeys(2, j - 1).Substring(0, nLen).Trim
            End If
            If Not String.IsNullOrEmpty(zImexRunKeys(0, j - 1)) Then
                strValue = zImexRunKeys(0, j - 1).Trim
            End If

            If key = "*GROUP" Or key = "GROUP" Then
                nn = Val(zImexRunKeys(1, j - 1))
                line = zImexRun(nn - 1)
                Call UpdateStringArray(line, c2index, nCellList, nTables, qOKLocal)
                zImexRun(nn - 1) = "*SSDONE"
            End If

        Next j

        '   now write out the new VFPTABLEs if necessary
        If nAdd > 0 Then

            ' A slot with no table of its own copies the extents of the lowest-numbered table and
            ' records that number as negative.
            For j = 1 To nVFPT
                If v(3, j - 1) = 0 Then
                    v(0, j - 1) = v(0, nBHPTMin - 1)
                    v(1, j - 1) = v(1, nBHPTMin - 1)
                    v(2, j - 1) = v(2, nBHPTMin - 1)
                    v(3, j - 1) = 0 - nBHPTMin
                End If
            Next

            nAdd = 0

            ' For a present table, v(3) equals its slot number, so jadd(j - 1) = j; nAdd is
            ' rebuilt as the total line count of these tables.
            For j = 1 To nVFPT
                j1 = v(3, j - 1)
                If j1 > 0 Then
                    jadd(j1 - 1) = j
                    nAdd = nAdd + v(2, j - 1)
                End If
            Next
            '   increment nAdd to allow for delimiting comments
            For j = 1 To nVFPT
                ' Each missing slot adds the template's lines plus 3. Four new lines (three banner
                ' comments and a *PTUBE header) replace the template's own header line. E.g. a
                ' 10-line template adds 13 lines per dummy.
                If jadd(j - 1) = 0 Then
                    jadd(j - 1) = 0 - nBHPTMin
                    nAdd = nAdd + v(2, nBHPTMin - 1) + 3
                End If
            Next

            qAddDummies = False
            ' Rewriting is needed only when some slot lacks its own table. E.g. with NMMVFT_G = 3
            ' and tables 1 and 3 present, jadd is 1, -1, 3 and slot 2 becomes a copy of table 1;
            ' with all tables present the array is left as is.
            For j = 1 To nVFPT
                If j <> jadd(j - 1) Then
                    qAddDummies = True
                    Exit For
                End If
            Next j

            If qAddDummies Then
                ' Reset so the first WELL line is found again at its new position.
                qFirstWELL = True
                ' zImexCopy is the source for the rebuild; every line moved into zNewLines is
                ' marked *SSDONE there so it is not copied twice.
                ReDim zImexCopy(nImexRun - 1)
                For jj = 1 To nImexRun
                    zImexCopy(jj - 1) = zImexRun(jj - 1)
                Next jj
                ReDim zNewLines(nAdd - 1)
                nn = 0
                For j = 1 To nVFPT
                    nTable = Math.Abs(jadd(j - 1))
                    n1 = v(0, nTable - 1)
                    n2 = v(1, nTable - 1)
                    ' A dummy gets banner comments and its own header carrying the slot number,
                    ' then the template's lines after its header, hence n1 + 1.
                    If jadd(j - 1) <= 0 Then
                        '   write comment lines with dummy table name
                        nn = nn + 1
                        zNewLines(nn - 1) = "**********************************************"
                        nn = nn + 1
                        zNewLines(nn - 1) = "**  ADDED DUMMY VFP TABLE " & j.ToString & " *****"
                        nn = nn + 1
                        zNewLines(nn - 1) = "***********************************************"
                        nn = nn + 1
                        zNewLines(nn - 1) = "*PTUBE " & modName & " " & j.ToString
                        n1 = n1 + 1
                    End If
                    For jj = n1 To n2
                        nn = nn + 1
                        zNewLines(nn - 1) = zImexRun(jj - 1)
                        zImexCopy(jj - 1) = "*SSDONE"
                    Next jj
                Next

                ' Sized for the old count plus nAdd as an upper bound. The true count ends as nn,
                ' because table lines are skipped from their old place.
                ReDim zImexRun(nImexRun + nAdd - 1)
                ' Lines before the first table are copied unchanged, *SSDONE marks included.
                For jj = 1 To nFirstTable - 1
                    zImexRun(jj - 1) = zImexCopy(jj - 1)
                Next

                nn = nFirstTable - 1
                For jj = 1 To nAdd
                    zImexRun(nn + jj - 1) = zNewLines(jj - 1)
                Next jj

                nn = nn + nAdd
                ' The remaining lines follow, minus those marked *SSDONE. Each position is checked
                ' for *WELL or WELL to relocate nTID in the shifted array.
                For jj = nFirstTable To nImexRun
                    If zImexCopy(jj - 1) <> "*SSDONE" Then
                        nn = nn + 1
                        zImexRun(nn - 1) = zImexCopy(jj - 1)
                    End If
                    If qFirstWELL Then
                        If Not String.IsNullOrEmpty(zImexRun(nn - 1)) Then
                            ll = zImexRun(nn - 1).Length
                            If ll > 4 Then
                                If zImexRun(nn - 1).Substring(0, 5) = "*WELL" Then
                                    nTID = nn
                                    qFirstWELL = False
                                Else
                                    If zImexRun(nn - 1).Substring(0, 4) = "WELL" Then
                                        nTID = nn
                                        qFirstWELL = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                nImexRun = nn
            End If
        End If

        '   add the GROUP lines ahead of the first WELL keyword

        If nCellList > 0 Then
            ReDim zImexCopy(nImexRun - 1)

            For jj = 1 To nImexRun
                zImexCopy(jj - 1) = zImexRun(jj - 1)
            Next jj

            nn = 0
            ReDim zImexRun(nImexRun + nCellList - 1)

            For jj = 1 To nTID - 1
                If zImexCopy(jj - 1) <> "*SSDONE" Then
                    nn = nn + 1
                    zImexRun(nn - 1) = zImexCopy(jj - 1)
                End If
            Next jj

            For jj = 1 To nCellList
                nn = nn + 1
                zImexRun(nn - 1) = c2index(jj - 1)
            Next

            For jj = nTID To nImexRun
                If zImexCopy(jj - 1) <> "*SSDONE" Then
                    nn = nn + 1
                    zImexRun(nn - 1) = zImexCopy(jj - 1)
                End If
            Next jj

            nImexRun = nImexRun + nCellList
        End If

        ' Reached only when nothing above raised an error, so it sees the reordered array.
        Call OutputVFPTABLE(qOKLocal)

        qOK = True
Done:
        Exit Sub
Abort:
        ' Any runtime error above lands here: it is logged, and the sub leaves with qOK still
        ' False.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - tidyVFPTables", qOKLocal)
        Resume Done
    End Sub

    ''' <summary>
    ''' Handles the one fault keyword at iPos. Each data line needs at least eight fields: name, I1,
    ''' I2, J1, J2, K1, K2 and face. Shorter lines produce no segment, and comment lines are copied
    ''' into zImexGrid_AG instead.
    ''' </summary>
    Public Sub TransLateEclipseKeyFAULTS(ByRef qComments As Boolean,
                                         ByRef iPos As Integer, ByRef nTrans As Integer,
                                         ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim j As Integer
        Dim iKey, jSt, jEnd, nLines As Integer
        Dim iImexMultfla As Integer
        Dim nSplit, iStop, iNb As Integer
        Dim i1, i2, j1, j2, k1, m1 As Integer
        Dim i3, j3, k3 As Integer
        Dim k, k4 As Integer
        Dim zt As Double
        Dim line As String
        Dim strDirection As String
        Dim strFaultName As String
        Dim transComments As String
        Dim strSplit() As String
        Dim qFound, qFound2, qOKLocal As Boolean
        Dim q1 As Boolean
        Dim ACTnum(,,) As Single
        Dim AMULT(,,) As Single


        qOK = False
        On Error GoTo Abort

        line = ""
        strFaultName = ""
        strDirection = ""
        transComments = ""
        ReDim strSplit(0)
        q1 = False
        ReDim ACTnum(0, 0, 0)
        ReDim AMULT(0, 0, 0)

        iImexMultfla = 0


        Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True,
                                   1.0, AMULT, qOKLocal)

        ' ACTnum starts as all 0 and is filled from the ACTNUM keyword in zGrid_G, read up to the
        ' stop position returned for it.
        iStop = getProcessArrayStopPos(2, "ACTNUM")
        Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 0.0, ACTnum, qOKLocal)
        Call getKeywordArray("ACTNUM", zGrid_G, 2, iStop, True, ACTnum, qFound, qOKLocal)

        ' jSt to jEnd is the line range of the keyword's data and nLines its count; nothing is
        ' translated when nLines is 0.
        Call getEclipseKeywordLimits(iPos, iKey, jSt, jEnd, nLines, qOKLocal)

        '   set keyword as processed (if not already)
        Call FlagKeywordAsTransLated(iPos, iKey, nTrans, nTransKey, qOKLocal)

        If nLines > 0 Then
            For j = jSt To jEnd

                line = EclipseDictionaryGlobals.zEclipse_AG(j - 1)

                If checkIfCommentLine(line) Then
                    '   it is a comment line - just add it in
                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexGrid_AG, nImexGrid_G,
                                                 mImexGrid_G, nTrans, qOKLocal)
                Else
                    ' Fields are assigned to Integer variables by implicit conversion, so a
                    ' non-numeric index raises an error and goes to Abort.
                    Call processEclipseArgumentLine(line, strSplit, nSplit, qOKLocal)
                    If nSplit > 0 And nSplit >= 8 Then
                        strFaultName = strSplit(0)
                        i1 = strSplit(1)
                        i2 = strSplit(2)
                        j1 = strSplit(3)
                        j2 = strSplit(4)
                        k1 = strSplit(5)
                        m1 = strSplit(6)
                        strDirection = strSplit(7)

                        '   Some validation of Eclipse data to check for DPORO
                        If QDPORO_G Then
                            ' Under dual porosity the layer count covers two stacked grids, so
                            ' layers in the lower half are mapped back to the upper one. E.g. with
                            ' NDIVIZ_G = 20, k4 = 10 and a K1 of 15 becomes 5.
                            k4 = NDIVIZ_G \ 2
                            If k1 > k4 Then
                                k1 = k1 - k4
                            End If
                            If m1 > k4 Then
                                m1 = m1 - k4
                            End If
                        End If

                        ' MFSEGS_G is the allocated capacity of zFault_AG and NFSEGS_G the number
                        ' of rows in use. UBound gives the top index of the first dimension; when
                        ' it is 0, the array is allocated afresh, because ReDim Preserve can only
                        ' resize the last dimension.
                        NFSEGS_G = NFSEGS_G + 1
                        If NFSEGS_G > MFSEGS_G Then
                            MFSEGS_G = NFSEGS_G
                            If UBound(zFault_AG) + 1 = 1 Then
                                ReDim zFault_AG(7, MFSEGS_G - 1)
                            Else
                                ReDim Preserve zFault_AG(7, MFSEGS_G - 1)
                            End If
                        End If

                        ' Rows 0 to 7 hold name, I1, I2, J1, J2, K1, K2 and face as strings.
                        zFault_AG(0, NFSEGS_G - 1) = strFaultName
                        zFault_AG(1, NFSEGS_G - 1) = i1.ToString
                        zFault_AG(2, NFSEGS_G - 1) = i2.ToString
                        zFault_AG(3, NFSEGS_G - 1) = j1.ToString
                        zFault_AG(4, NFSEGS_G - 1) = j2.ToString
                        zFault_AG(5, NFSEGS_G - 1) = k1.ToString
                        zFault_AG(6, NFSEGS_G - 1) = m1.ToString
                        zFault_AG(7, NFSEGS_G - 1) = strDirection

                        ' zFaultName_AG keeps each distinct fault name once, in order of first
                        ' appearance; q1 is reset after every check.
                        If NFAULTS_G = 0 Then
                            NFAULTS_G = NFAULTS_G + 1
                            ReDim Preserve zFaultName_AG(NFAULTS_G - 1)
                            zFaultName_AG(NFAULTS_G - 1) = strFaultName
                        Else
                            For k = 1 To NFAULTS_G
                                If strFaultName = zFaultName_AG(k - 1) Then
                                    q1 = True
                                End If
                            Next
                            If Not q1 Then
                                NFAULTS_G = NFAULTS_G + 1
                                ReDim Preserve zFaultName_AG(NFAULTS_G - 1)
                                zFaultName_AG(NFAULTS_G - 1) = strFaultName
                            End If
                            q1 = False
                        End If

                        ' For each cell in the box, the neighbours on both sides along the face's
                        ' axis are tested, with or without the minus sign. A neighbour that is
                        ' inactive and thinner than 0.001 increments iImexMultfla. ACTnum is
                        ' 0-based, so ACTnum(i3 - 2, ...) is neighbour i3 - 1, and the bounds
                        ' tests keep neighbours inside the grid.
                        For i3 = i1 To i2
                            For j3 = j1 To j2
                                For k3 = k1 To m1
                                    If strDirection = "X" Or strDirection = "X-" Then
                                        '   transmisibility multipliers in the X direction
                                        If i3 >= 2 Then
                                            iNb = i3 - 1
                                            zt = getBlockThickness(iNb, j3, k3)
                                            If ACTnum(i3 - 2, j3 - 1, k3 - 1) = 0.0 And
                                                zt < 0.001 Then
                                                iImexMultfla = iImexMultfla + 1
                                            End If
                                        End If
                                        If i3 <= NDIVIX_G - 1 Then
                                            iNb = i3 + 1
                                            zt = getBlockThickness(iNb, j3, k3)
                                            If ACTnum(i3, j3 - 1, k3 - 1) = 0.0 And
                                                zt < 0.001 Then
                                                iImexMultfla = iImexMultfla + 1
                                            End If
                                        End If
                                    ElseIf strDirection = "Y" Or strDirection = "Y-" Then
                                        '   transmisibility multipliers in the Y direction
                                        If j3 >= 2 Then
                                            iNb = j3 - 1
                                            zt = getBlockThickness(i3, iNb, k3)
                                            If ACTnum(i3 - 1, j3 - 2, k3 - 1) = 0.0 And
                                                zt < 0.001 Then
                                                iImexMultfla = iImexMultfla + 1
                                            End If
                                        End If
                                        If j3 <= NDIVIY_G - 1 Then
                                            iNb = j3 + 1
                                            zt = getBlockThickness(i3, iNb, k3)
                                            If ACTnum(i3 - 1, j3, k3 - 1) = 0.0 And
                                                zt < 0.001 Then
                                                iImexMultfla = iImexMultfla + 1
                                            End If
                                        End If
                                    ElseIf strDirection = "Z" Or strDirection = "Z-" Then
                                        '   transmisibility multipliers in the Z direction
                                        If k3 >= 2 Then
                                            iNb = k3 - 1
                                            zt = getBlockThickness(i3, j3, iNb)
                                            If ACTnum(i3 - 1, j3 - 1, k3 - 2) = 0.0 And
                                                zt < 0.001 Then
                                                iImexMultfla = iImexMultfla + 1
                                            End If
                                        End If
                                        If k3 <= NDIVIZ_G - 1 Then
                                            iNb = k3 + 1
                                            zt = getBlockThickness(i3, j3, iNb)
                                            If ACTnum(i3 - 1, j3 - 1, k3) = 0.0 And
                                                zt < 0.001 Then
                                                iImexMultfla = iImexMultfla + 1
                                            End If
                                        End If
                                    End If
                                Next k3
                            Next j3
                        Next i3

                        ' A modifier named FAULT plus the face (e.g. FAULTX-) is appended over the
                        ' fault's box. It gets multiplier 1.0, type MULTFLT, source line j in slot
                        ' 9, keyword position in slot 11, scope GLOBAL and the fault name.
                        If qIncFaults_G Then
                            '   add modifier to global
                            transComments = "FAULT" & strDirection
                            CommonProcessor.nModify_G = CommonProcessor.nModify_G + 1
                            Call RedimzModify(CommonProcessor.nModify_G, qOKLocal)
                            CommonProcessor.vModify_AG(0, CommonProcessor.nModify_G - 1) = transComments
                            CommonProcessor.vModify_AG(1, CommonProcessor.nModify_G - 1) = 1.0
                            CommonProcessor.vModify_AG(2, CommonProcessor.nModify_G - 1) = "MULTFLT"
                            CommonProcessor.vModify_AG(3, CommonProcessor.nModify_G - 1) = i1
                            CommonProcessor.vModify_AG(4, CommonProcessor.nModify_G - 1) = i2
                            CommonProcessor.vModify_AG(5, CommonProcessor.nModify_G - 1) = j1
                            CommonProcessor.vModify_AG(6, CommonProcessor.nModify_G - 1) = j2
                            CommonProcessor.vModify_AG(7, CommonProcessor.nModify_G - 1) = k1
                            CommonProcessor.vModify_AG(8, CommonProcessor.nModify_G - 1) = m1
                            CommonProcessor.vModify_AG(9, CommonProcessor.nModify_G - 1) = j
                            CommonProcessor.vModify_AG(11, CommonProcessor.nModify_G - 1) = iPos
                            CommonProcessor.vModify_AG(12, CommonProcessor.nModify_G - 1) = "GLOBAL"
                            CommonProcessor.vModify_AG(13, CommonProcessor.nModify_G - 1) = strFaultName

                            ' Each distinct modifier name is registered once in zKWords_AG and has
                            ' its grid flags set, with the line number passed negated.
                            If Not CommonRecording.CheckZKwords(CommonProcessor.vModify_AG(0, CommonProcessor.nModify_G - 1)) Then
                                Call RedimzKword(CommonProcessor.vModify_AG(0, CommonProcessor.nModify_G - 1),
                                                 CommonProcessor.zKWords_AG, CommonProcessor.nKWords_G, qOKLocal)

                                Call SetArrayKeywordFlags(CStr(CommonProcessor.vModify_AG(0, CommonProcessor.nModify_G - 1)), j * -1, zGrid_G, qFound2, qOKLocal)
                            End If
                        End If
                    End If
                    ' Every non-comment line is flagged translated, including short ones that made
                    ' no segment.
                    Call FlagLineAsTransLated(j, nTrans, qOKLocal)
                End If
            Next j
        End If

        qOK = True
Done:
        Exit Sub
Abort:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in TransLateEclipseKeyFAULTS", qOKLocal)
        Resume Done

    End Sub

End Module
