' Turns the transmissibility entries of the shared MODIFY table that belong to one grid into
' output keyword text, with one named sub-block group per entry. TransLateEclipseKeyNewTRANXYZ
' walks vModify_AG once. GET entries read an array of values through
' getEclipseData.getEclipseArray. EQUALS entries write a constant, then gather later MULTIPLY
' entries on the matching multiplier keyword as *MOD lines. All text goes out through
' TransLateToken and all value arrays through TransLateArray, in the order built here, and the
' global counter nTRANXYZ_G, kept across calls, numbers each group so group names stay distinct.
Option Explicit On
Imports System.Math
Imports DataImporter.ECLipse2IMEXClassifications

Partial Module ECLipse2Imex


    ''' <summary>
    ''' Selects entries whose grid cell (row 12) equals zGrid after upper-casing only the cell, so
    ''' zGrid must already be upper case to match. qOK comes back True only if the whole loop
    ''' finishes without a run-time error.
    ''' </summary>
    Sub TransLateEclipseKeyNewTRANXYZ(ByRef zGrid As String, ByRef iSect As Integer, ByRef qOK As Boolean)

        qOK = False

        ' Any run-time error, including a failed string-to-number conversion of a table cell,
        ' jumps to the handler at the end, which logs it and leaves with qOK still False.
        On Error GoTo ErrorEclipse2Imex

        Dim i As Integer ' work variable
        Dim n As Integer ' loop variable

        '       MODIFY Option Variables
        Dim b As Integer ' variable index
        Dim c1 As Integer ' col names index
        Dim c2 As Integer ' col value index
        Dim c3 As Integer ' token index
        Dim b3 As String ' temp Eclipse 100 keyword
        Dim b4 As String ' first part of Eclipse 100 keyword
        Dim b5 As String ' second part of Eclipse 100 keyword
        Dim zA3 As String
        Dim zB3 As String
        Dim qEnd_MF As Boolean = False ' flag last token

        Dim nI1 As Integer
        Dim nI2 As Integer
        Dim nJ1 As Integer
        Dim nJ2 As Integer
        Dim nK1 As Integer
        Dim nK2 As Integer
        Dim z As String

        Dim ni As Integer
        Dim nj As Integer
        Dim nk As Integer
        Dim nK1a As Integer
        Dim nK2a As Integer

        Dim nia As Integer
        Dim nIb As Integer
        Dim nJa As Integer
        Dim nJB As Integer
        Dim nKa As Integer
        Dim nKb As Integer
        Dim nM1 As Integer
        Dim nM2 As Integer
        Dim nM3 As Integer
        Dim nM4 As Integer
        Dim nM5 As Integer
        Dim nM6 As Integer

        Dim nj0 As Integer
        Dim nBlankLast As Integer
        Dim nBandLast As Integer

        Dim jj As Integer
        Dim jjj As Integer
        Dim id As Integer


        Dim nc As Integer
        Dim nTRAN As Integer

        Dim nValues As Integer
        Dim nm As Integer
        Dim zLine As String
        Dim band1() As Single
        Dim band2() As Single
        Dim nLines As Integer

        Dim nFault As Integer
        Dim band4 As String
        Dim band3 As String
        Dim band5 As String
        Dim band2b As String


        Dim nva As Integer
        Dim bandB(,,) As Single
        Dim band As String
        Dim nBand As Integer
        Dim band1_g(0) As Single
        Dim BandFault As Integer
        Dim BandC As String = ""
        Dim bandD As String = ""
        Dim bandE As String = ""
        Dim bandF As String = ""

        Dim bandPreGroups() As Single
        Dim zHeaderA As String
        Dim zHeaderB As String
        Dim zHeaderC As String
        Dim nValuesSG As Integer
        Dim nValuesName As Integer
        Dim nMiddle As Integer
        Dim nFine As Integer
        Dim nNumGrids As Integer
        Dim zEnd As String
        Dim iBP1 As Integer
        Dim iBP2 As Integer
        Dim iBP3 As Integer

        Dim iBlock As Integer
        Dim bTranX As String

        bTranX = ""
        bandD = ""
        zHeaderA = ""
        zHeaderC = ""
        zHeaderB = ""

        nBand = 2

        ReDim bandB(0, 0, 0)
        nValues = 0

        nFault = 0


        ReDim bandPreGroups(0)


        BandFault = 0 ' flag for possibly TRANFAULTS

        Dim qSkip As Boolean

        qSkip = False




        ReDim band1_g(0)

        ' Rows of vModify_AG hold the fields of one entry: 0 keyword, 1 value, 2 operation, 3 to 8
        ' the I, J, K bounds, 9 the band passed to the reader, 12 the grid name. Columns are
        ' entries and are zero-based, hence iBlock - 1.
        For iBlock = 1 To nModify_G
            ' Both cells are tested first because ToUpper on an empty Nothing cell would raise an
            ' error.
            If Not String.IsNullOrEmpty(vModify_AG(0, iBlock - 1)) And Not String.IsNullOrEmpty(vModify_AG(12, iBlock - 1)) Then
                If (vModify_AG(0, iBlock - 1).ToUpper = "TRANX" Or vModify_AG(0, iBlock - 1).ToUpper = "TRANY" Or vModify_AG(0, iBlock - 1).ToUpper = "TRANZ" Or vModify_AG(0, iBlock - 1).ToUpper = "TRANR" Or
       vModify_AG(0, iBlock - 1).ToUpper = "TRANTHT") And vModify_AG(12, iBlock - 1).ToUpper = zGrid Then

                    qSkip = True

                    ' bandD is the output transmissibility keyword written after the group, and
                    ' bandE is the multiplier keyword whose MULTIPLY entries are folded in under
                    ' EQUALS. TRANR and TRANTHT reuse the X and Y pairs.
                    If vModify_AG(0, iBlock - 1).ToUpper = "TRANX" Then
                        bTranX = "TRANX"
                        bandD = "TRANVI"
                        bandE = "MULTX"

                    ElseIf vModify_AG(0, iBlock - 1).ToUpper = "TRANY" Then
                        bTranX = "TRANY"
                        bandD = "TRANVJ"
                        bandE = "MULTY"


                    ElseIf vModify_AG(0, iBlock - 1).ToUpper = "TRANZ" Then
                        bTranX = "TRANZ"
                        bandD = "TRANVK"
                        bandE = "MULTZ"


                    ElseIf vModify_AG(0, iBlock - 1).ToUpper = "TRANR" Then
                        bTranX = "TRANR"
                        bandD = "TRANVI"
                        bandE = "MULTX"

                    ElseIf vModify_AG(0, iBlock - 1).ToUpper = "TRANTHT" Then
                        bTranX = "TRANTHT"
                        bandD = "TRANVJ"
                        bandE = "MULTY"

                    End If ' vModify_AG(0, iBlock - 1).ToUpper = "TRANX" Then

                    ' An entry with an empty operation, or one other than GET or EQUALS, produces
                    ' no output.
                    If Not String.IsNullOrEmpty(vModify_AG(2, iBlock - 1)) Then
                        If vModify_AG(2, iBlock - 1) = "GET" Then
                            ' Bounds are stored as strings and are converted to Integer on
                            ' assignment.
                            nI1 = vModify_AG(3, iBlock - 1)
                            nI2 = vModify_AG(4, iBlock - 1)
                            nJ1 = vModify_AG(5, iBlock - 1)
                            nJ2 = vModify_AG(6, iBlock - 1)
                            nK1 = vModify_AG(7, iBlock - 1)
                            nK2 = vModify_AG(8, iBlock - 1)

                            nBand = vModify_AG(9, iBlock - 1)

                            ni = nI2 - nI1 + 1
                            nj = nJ2 - nJ1 + 1
                            nk = nK2 - nK1 + 1

                            nValues = ni * nj * nk

                            ' band1 is sized to exactly nValues entries before the reader fills
                            ' it.
                            ReDim band1(nValues - 1)

                            Call getEclipseData.getEclipseArray(nBand, nValues, band1, nBandLast, qOK)

                            ' Each value is converted in place using the unit system in zUnits_G.
                            For n = 1 To nValues
                                band1(n - 1) = convertValue("TRANSMISSBILITY", "", zUnits_G, band1(n - 1))
                            Next n

                            ' Bumped once per GET entry before the group is named; the straddling
                            ' case below bumps it again for its second group.
                            nTRANXYZ_G = nTRANXYZ_G + 1


                            ' When QDPORO_G is True, the K range is read as two halves of NDIVIZ_G
                            ' layers: layers up to the middle go to *MATRIX, and layers above it
                            ' go to *FRACTURE, renumbered from 1.
                            If QDPORO_G = True Then

                                ' Integer division, so NDIVIZ_G = 10 and NDIVIZ_G = 11 both give
                                ' nMiddle = 5.
                                nMiddle = NDIVIZ_G \ 2
                                ' The whole box lies in the lower half, so it is written unchanged
                                ' as a matrix group.
                                If nK2 <= nMiddle Then
                                    band = "'" & bTranX & " " & nTRANXYZ_G.ToString & "'"
                                    ' The group text gives the name, the box size and the I:J:K
                                    ' ranges, closed by *END_SBLOCKGROUP. The next line names the
                                    ' keyword and the group, and the values follow through
                                    ' TransLateArray.
                                    bandC = "*SBLOCKGROUP " & band & " " & ni.ToString & " " & nj.ToString & " " & nk.ToString & Environment.NewLine & "     " & nI1.ToString & ":" & nI2.ToString & " " & nJ1.ToString & ":" & nJ2.ToString & " " & nK1.ToString & ":" & nK2.ToString & Environment.NewLine & "*END_SBLOCKGROUP"

                                    bandC = bandC & Environment.NewLine & "*" & bandD & " *MATRIX *SBG " & band & " *ALL"

                                    Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)

                                    ' nValues is taken again from the array bound, which equals
                                    ' the count read.
                                    nValues = UBound(band1) + 1
                                    Call TransLateArray(band1, nValues, 2, qOK)

                                ElseIf nK1 > nMiddle Then

                                    ' The whole box lies in the upper half, so K is shifted down
                                    ' by nMiddle while the values stay unchanged; e.g. layers 7:9
                                    ' with nMiddle 5 become fracture layers 2:4.
                                    nK1a = nK1 - nMiddle
                                    nK2a = nK2 - nMiddle

                                    band = "'" & bTranX & " " & nTRANXYZ_G.ToString & "'"
                                    bandC = "*SBLOCKGROUP " & band & " " & ni.ToString & " " & nj.ToString & " " & nk.ToString & Environment.NewLine & "     " & nI1.ToString & ":" & nI2.ToString & " " & nJ1.ToString & ":" & nJ2.ToString & " " & nK1a.ToString & ":" & nK2a.ToString & Environment.NewLine & "*END_SBLOCKGROUP"

                                    bandC = bandC & Environment.NewLine & "*" & bandD & " *FRACTURE *SBG " & band & " *ALL"

                                    Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)

                                    nValues = UBound(band1) + 1
                                    Call TransLateArray(band1, nValues, 2, qOK)

                                Else

                                    ' The box straddles the middle, so it is cut into a matrix
                                    ' group nK1..nMiddle and a fracture group 1..nK2 - nMiddle.
                                    ' With K 4..7, nMiddle 5, ni 2 and nj 3, the matrix gets nk =
                                    ' 2 and nValuesSG = 12 values, and the fracture gets layers
                                    ' 1:2 and the next 12 values.
                                    nK2a = nMiddle
                                    nk = nK2a - nK1 + 1

                                    nValuesSG = ni * nj * nk

                                    ReDim band2(nValuesSG - 1)

                                    ' Taking the first nValuesSG values for the matrix part relies
                                    ' on the read order having K vary slowest, so the lower layers
                                    ' come first.
                                    For n = 1 To nValuesSG
                                        band2(n - 1) = band1(n - 1)
                                    Next n


                                    band = "'" & bTranX & " " & nTRANXYZ_G.ToString & "'"
                                    bandC = "*SBLOCKGROUP " & band & " " & ni.ToString & " " & nj.ToString & " " & nk.ToString & Environment.NewLine & "     " & nI1.ToString & ":" & nI2.ToString & " " & nJ1.ToString & ":" & nJ2.ToString & " " & nK1.ToString & ":" & nK2a.ToString & Environment.NewLine & "*END_SBLOCKGROUP"


                                    bandC = bandC & Environment.NewLine & "*" & bandD & " *MATRIX *SBG " & band & " *ALL"

                                    Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)

                                    nValues = UBound(band2) + 1
                                    Call TransLateArray(band2, nValues, 2, qOK)


                                    ' The first nValuesSG values went to the matrix layers and the
                                    ' rest go to fracture layers 1 to nK2 - nMiddle, in a group of
                                    ' their own.
                                    nK2a = nK2 - nMiddle
                                    ' E.g. with nValuesSG = 12 and 12 fracture values,
                                    ' band2(0..11) takes band1(12..23).
                                    ReDim band2(ni * nj * nK2a - 1)

                                    For n = 1 To ni * nj * nK2a
                                        band2(n - 1) = band1(n + nValuesSG - 1)
                                    Next n

                                    ' The second group needs its own number so its name differs
                                    ' from the matrix group just written.
                                    nTRANXYZ_G = nTRANXYZ_G + 1
                                    band = "'" & bTranX & " " & nTRANXYZ_G.ToString & "'"
                                    bandC = "*SBLOCKGROUP " & band & " " & ni.ToString & " " & nj.ToString & " " & nK2a.ToString & Environment.NewLine & "     " & nI1.ToString & ":" & nI2.ToString & " " & nJ1.ToString & ":" & nJ2.ToString & " 1:" & nK2a.ToString & Environment.NewLine & "*END_SBLOCKGROUP"
                                    bandC = bandC & Environment.NewLine & "*" & bandD & " *FRACTURE *SBG " & band & " *ALL"

                                    Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)

                                    nValues = UBound(band2) + 1
                                    Call TransLateArray(band2, nValues, 2, qOK)


                                End If

                            Else

                                ' When QDPORO_G is False, the group header is written only when
                                ' the box has cells, but the value call below runs either way.
                                If nValues > 0 Then
                                    band = "'" & bTranX & " " & nTRANXYZ_G.ToString & "'"
                                    bandC = "*SBLOCKGROUP " & band & " " & ni.ToString & " " & nj.ToString & " " & nk.ToString & Environment.NewLine & "     " & nI1.ToString & ":" & nI2.ToString & " " & nJ1.ToString & ":" & nJ2.ToString & " " & nK1.ToString & ":" & nK2.ToString & Environment.NewLine & "*END_SBLOCKGROUP"

                                    bandC = bandC & Environment.NewLine & "*" & bandD & " *SBG " & band & "    *ALL"


                                    Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)

                                End If

                                nValues = UBound(band1) + 1
                                Call TransLateArray(band1, nValues, 2, qOK)

                            End If

                        ElseIf vModify_AG(2, iBlock - 1) = "EQUALS" Then

                            ' EQUALS writes one constant for the whole box, so no values are read
                            ' and the band cell is not used.
                            nI1 = vModify_AG(3, iBlock - 1)
                            nI2 = vModify_AG(4, iBlock - 1)
                            nJ1 = vModify_AG(5, iBlock - 1)
                            nJ2 = vModify_AG(6, iBlock - 1)
                            nK1 = vModify_AG(7, iBlock - 1)
                            nK2 = vModify_AG(8, iBlock - 1)


                            ni = nI2 - nI1 + 1
                            nj = nJ2 - nJ1 + 1
                            nk = nK2 - nK1 + 1

                            nTRANXYZ_G = nTRANXYZ_G + 1


                            band = "'" & bTranX & " " & nTRANXYZ_G.ToString & "'"
                            '                             *SBLOCKGROUP 'name' ni nj nk
                            ' i1:i2 j1:j2 k1:k2
                            'END_SBLOCKGROUP
                            bandC = "*SBLOCKGROUP " & band & " " & ni.ToString & " " & nj.ToString & " " & nk.ToString & Environment.NewLine & "     " & nI1.ToString & ":" & nI2.ToString & " " & nJ1.ToString & ":" & nJ2.ToString & " " & nK1.ToString & ":" & nK2.ToString & Environment.NewLine & "*END_SBLOCKGROUP"


                            '*MULTX
                            '*SBG  'multx 1
                            '*CON multiplier
                            '    scale  i1: i2  j1: j2  k1: k2

                            bandC = bandC & Environment.NewLine & "*" & bandD & " *SBG " & band & "    *CON"
                            ' The converted value is written back into the table cell, so any
                            ' later read of this entry sees the converted number.
                            vModify_AG(1, iBlock - 1) = convertValue("TRANSMISSBILITY", "", zUnits_G, vModify_AG(1, iBlock - 1))
                            bandC = bandC & "  " & vModify_AG(1, iBlock - 1).ToString

                            Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)


                            '*I1:I2  J1:J2  K1:K2    multiplier value
                            ' *MULTY
                            ' *CON
                            ' scale  i1: i2  j1: j2  k1: k2
                            For n = iBlock To nModify_G

                                ' Scans this entry and every later one. qSkip serves here as a
                                ' per-entry overlap flag: it is reset to True and cleared when any
                                ' of the three ranges misses the EQUALS box.
                                qSkip = True

                                ' Only MULTIPLY entries on the matching multiplier keyword count,
                                ' and their grid cell is not checked. AndAlso keeps ToUpper off
                                ' empty keyword cells.
                                If vModify_AG(2, n - 1) = "MULTIPLY" AndAlso Not String.IsNullOrEmpty(vModify_AG(0, n - 1)) AndAlso vModify_AG(0, n - 1).ToUpper = bandE Then
                                    ' Two ranges are disjoint when one ends before the other
                                    ' starts; the string cells are compared numerically with the
                                    ' Integer bounds.
                                    If vModify_AG(4, n - 1) < nI1 Or nI2 < vModify_AG(3, n - 1) Then
                                        qSkip = False
                                    Else
                                        If vModify_AG(3, n - 1) < nI1 Then
                                            nia = nI1

                                        Else
                                            nia = vModify_AG(3, n - 1)
                                        End If
                                        ' The overlap is clipped to the EQUALS box and made
                                        ' relative to its first index, because *MOD ranges count
                                        ' within the group. E.g. box I 3..8 and multiplier I 5..10
                                        ' give nia 5 and nIb 8, so nM1 = 3 and nM2 = 6.
                                        nM1 = nia - nI1 + 1

                                        If nI2 < vModify_AG(4, n - 1) Then
                                            nIb = nI2
                                        Else
                                            nIb = vModify_AG(4, n - 1)
                                        End If

                                        nM2 = nIb - nI1 + 1

                                    End If

                                    If vModify_AG(6, n - 1) < nJ1 Or nJ2 < vModify_AG(5, n - 1) Then
                                        qSkip = False
                                    Else

                                        If vModify_AG(5, n - 1) < nJ1 Then
                                            nJa = nJ1
                                        Else
                                            nJa = vModify_AG(5, n - 1)
                                        End If

                                        nM3 = nJa - nJ1 + 1

                                        If nJ2 < vModify_AG(6, n - 1) Then
                                            nJB = nJ2
                                        Else
                                            nJB = vModify_AG(6, n - 1)
                                        End If
                                        nM4 = nJB - nJ1 + 1

                                    End If

                                    If vModify_AG(8, n - 1) < nK1 Or nK2 < vModify_AG(7, n - 1) Then
                                        qSkip = False
                                    Else


                                        If vModify_AG(7, n - 1) < nK1 Then
                                            nKa = nK1
                                        Else
                                            nKa = vModify_AG(7, n - 1)
                                        End If
                                        nM5 = nKa - nK1 + 1

                                        If nK2 < vModify_AG(8, n - 1) Then
                                            nKb = nK2
                                        Else
                                            nKb = vModify_AG(8, n - 1)
                                        End If
                                        nM6 = nKb - nK1 + 1

                                    End If

                                    ' Only a multiplier that overlaps in all three directions is
                                    ' written.
                                    If qSkip = True Then

                                        ' jj counts the lines written for this EQUALS entry: the
                                        ' first line carries the *MOD keyword, and later ones are
                                        ' indented continuation lines.
                                        jj = jj + 1

                                        If jj = 1 Then

                                            ' Each line gives the relative I, J and K ranges, then
                                            ' * and the multiplier value as stored in the table,
                                            ' without unit conversion.
                                            bandC = "*MOD " & nM1.ToString & ":" & nM2.ToString & " " & nM3.ToString & ":" & nM4.ToString & " " & nM5.ToString & ":" & nM6.ToString & " * " & vModify_AG(1, n - 1).ToString

                                            Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)


                                        Else

                                            bandC = "     " & nM1.ToString & ":" & nM2.ToString & " " & nM3.ToString & ":" & nM4.ToString & " " & nM5.ToString & ":" & nM6.ToString & " * " & vModify_AG(1, n - 1).ToString


                                            Call TransLateToken(0, 0, 0, bandC, "", 0, "", 2, nj0, nBlankLast, qOK)
                                        End If

                                    End If


                                End If

                            Next n


                            ' Reset so the next EQUALS entry starts its own *MOD block.
                            jj = 0



                        End If ' vModify_AG(2, iBlock - 1) = "GET"

                    End If ' If Not String.IsNullOrEmpty(vModify_AG(2, iBlock - 1))
                End If

            End If


        Next iBlock

        ' Reached only without a run-time error, and qOK is set True whatever the inner calls left
        ' in it.
        qOK = True

ExitEclipse2Imex:
        Exit Sub

ErrorEclipse2Imex:

        ' Logs the error text with the method name through DataImporterDebug, passing qDebug_G
        ' along.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyNewTRANXYZ", qDebug_G)

        ' Resume clears the error state and leaves through the common exit, so qOK stays False.
        Resume ExitEclipse2Imex


    End Sub


End Module
