' Flushes buffered schedule records into the IMEX run output and builds the extra comment, VFP and
' RESULTS WPD lines that go with them. The list routines (alter, open, WPIMULT, target open, well
' efficiency) pass each stored record in order to TransLateTokenToImex along with the shared
' zImexRun_AG and zImexRunKeys_AG tables, then empty their list. OutputVFPTABLE places renumbering
' notes and VFP table text into zImexRun_AG, directly after its first two entries. OutputFHF turns
' xFHF_AG into per-well RESULTS WPD blocks, using FHFStartTime for the STARTTIME value, and passes
' them to InsertLines. Each routine clears qOK on entry and sets it to True only after its body
' finishes; errors go to DataImporterDebug.
Partial Module Eclipse2ImexSCHEDULE

    ' *******************************************************************
    ' *******************************************************************
    Private Sub OutputAlterList(ByRef qOK As Boolean)
        ' *******************************************************************
        ' *******************************************************************

        '   This routine outputs the  list zAlter_AG

        qOK = False

        ' Any runtime error jumps to ErrorExit, which logs it and leaves qOK False; an error
        ' inside the loop also skips the reset, so nAlter_G and zAlter_AG keep their contents.
        On Error GoTo ErrorExit

        Dim i As Integer
        Dim iCard, iPos, iError As Integer   ' Arguments passed to TransLateTokenToImex
        Dim zRecord, zToken, zRecordOut As String   ' Arguments passed to TransLateTokenToImex
        Dim qOK2 As Boolean

        zRecord = ""
        zToken = ""
        zRecordOut = ""

        ' The count is one-based and the array zero-based, so record i is read from index i - 1;
        ' when nAlter_G is 0 nothing is sent.
        For i = 1 To nAlter_G
            zRecord = zAlter_AG(i - 1)
            ' Records are handed over in the order they were stored, so the output keeps that
            ' order.
            TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
        Next i

        ' The list is emptied only after every record has been sent, so it can be refilled from
        ' index 0 next time.
        nAlter_G = 0
        ' ReDim without Preserve drops the old strings and leaves one empty slot at index 0.
        ReDim zAlter_AG(nAlter_G)

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputAlterList", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub OutputOpenList(ByRef qOK As Boolean)
        ' *******************************************************************

        '   This routine outputs the  list zOpen_AG

        qOK = False

        ' The same flush-and-reset pattern as OutputAlterList, applied to zOpen_AG and nOpen_G.
        On Error GoTo ErrorExit

        Dim i As Integer
        Dim iCard, iPos, iError As Integer   ' Arguments passed to TransLateTokenToImex
        Dim zRecord, zToken, zRecordOut As String   ' Arguments passed to TransLateTokenToImex
        Dim qOK2 As Boolean

        zRecord = ""
        zToken = ""
        zRecordOut = ""

        For i = 1 To nOpen_G
            zRecord = zOpen_AG(i - 1)
            TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
        Next i

        ' Resetting the count and array lets the open list be refilled from index 0.
        nOpen_G = 0
        ReDim zOpen_AG(nOpen_G)

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputOpenList", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub OutputWPIMULTList(ByRef qOK As Boolean)
        ' *******************************************************************

        '   This routine outputs the  list zWPIMULT_AG

        qOK = False

        ' An error leaves nWPIMULT_G and zWPIMULT_AG untouched, because the reset at the end is
        ' skipped.
        On Error GoTo ErrorExit

        Dim i As Integer
        Dim iCard, iPos, iError As Integer   ' Arguments passed to TransLateTokenToImex
        Dim zRecord, zToken, zRecordOut As String   ' Arguments passed to TransLateTokenToImex
        Dim qOK2 As Boolean

        zRecord = ""
        zToken = ""
        zRecordOut = ""

        For i = 1 To nWPIMULT_G
            zRecord = zWPIMULT_AG(i - 1)

            'If card is a WPIMULT LAYER-CTRL card and the LAYER part is the same as the previous don't output it
            If i > 2 Then
                ' Only records containing *LAYER-CTRL can be skipped; every other record is always
                ' sent.
                If InStr(1, zRecord, "*LAYER-CTRL") > 0 Then
                    ' Index i - 3 is the record two positions before the current one (index i -
                    ' 1). For i = 5, zWPIMULT_AG(4) is compared with zWPIMULT_AG(2), and an exact
                    ' string match means it is not sent.
                    If zRecord = zWPIMULT_AG(i - 3) Then
                        'No need to write these lines
                    Else
                        TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
                    End If
                Else
                    TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
                End If
            Else
                TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
            End If
        Next i

        ' The reset runs whether or not any records were skipped.
        nWPIMULT_G = 0
        ReDim zWPIMULT_AG(nWPIMULT_G)

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputWPIMULTList", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub OutputTargetOpenList(ByRef qOK As Boolean)
        ' *******************************************************************

        '   This routine outputs the  list zTargetOpen_AG

        qOK = False

        ' The same flush-and-reset pattern as OutputAlterList, applied to zTargetOpen_AG and
        ' nTargetOpen_G.
        On Error GoTo ErrorExit

        Dim i As Integer
        Dim iCard, iPos, iError As Integer   ' Arguments passed to TransLateTokenToImex
        Dim zRecord, zToken, zRecordOut As String   ' Arguments passed to TransLateTokenToImex
        Dim qOK2 As Boolean

        zRecord = ""
        zToken = ""
        zRecordOut = ""

        For i = 1 To nTargetOpen_G
            zRecord = zTargetOpen_AG(i - 1)
            TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
        Next i

        ' The target-open list is emptied after sending, so a second call sends nothing until new
        ' records are added.
        nTargetOpen_G = 0
        ReDim zTargetOpen_AG(nTargetOpen_G)

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputTargetOpenList", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub OutputVFPTABLE(ByRef qOK As Boolean)
        ' *******************************************************************

        '   This routine outputs the VFP tables used in the case

        qOK = False

        ' Lines are collected in zWarning and only placed into zImexRun_AG once all tables have
        ' been processed.
        On Error GoTo ErrorExit

        Dim i, j, k, count As Integer
        Dim qOK2 As Boolean
        Dim qFirst As Boolean
        Dim zWarning(), zRecord As String
        Dim temp As Integer
        Dim uVFP() As Integer

        'Initialize
        count = 0
        zRecord = ""
        ReDim zWarning(0)
        ReDim uVFP((nVFPTABLE_G - 1))

        ' nVFPTABLE counts the rows of VFPINDEXMAP, and nVFPTABLE_G counts the VFPTABLE entries
        ' searched below; these are separate counters.
        If nVFPTABLE > 0 Then


            For i = 1 To nVFPTABLE
                qFirst = False
                ' A note is written only when column 1 and column 2 of the map differ. Column 0
                ' gives the table kind, column 1 the old number, and column 4 an optional date;
                ' when column 4 is empty, the note says "at the start time".
                If VFPINDEXMAP(1, i - 1) <> VFPINDEXMAP(2, i - 1) Then
                    If VFPINDEXMAP(4, i - 1) = "" Then
                        zRecord = "**The following table was " & VFPINDEXMAP(0, i - 1) & " table number " & VFPINDEXMAP(1, i - 1) & " in the original E100 dataset at the start time."
                    Else
                        zRecord = "**The following table was " & VFPINDEXMAP(0, i - 1) & " table number " & VFPINDEXMAP(1, i - 1) & " in the original E100 dataset at date " & VFPINDEXMAP(4, i - 1)
                    End If
                    count += 1
                    ' The upper bound becomes count, leaving one spare slot; the note goes at
                    ' index count - 1.
                    ReDim Preserve zWarning(count)
                    zWarning(count - 1) = zRecord
                End If

                'Find the corresponding VFPTABLE that has been used by this IMEX model
                For j = 1 To nVFPTABLE_G

                    ' Each VFPTABLE entry whose nVFP equals map row i is a candidate, but qFirst
                    ' lets only the first match be copied.
                    If i = VFPTABLE(j - 1).nVFP Then
                        If Not qFirst Then
                            temp = count
                            ' The lines are appended after the existing ones. With count = 1 and
                            ' VFPLength = 3, temp = 1 and count becomes 4, so sVFP(0..2) fill
                            ' zWarning(1..3).
                            count += VFPTABLE(j - 1).VFPLength
                            ReDim Preserve zWarning(count)
                            For k = 1 To VFPTABLE(j - 1).VFPLength
                                zWarning(temp + k - 1) = VFPTABLE(j - 1).sVFP(k - 1)
                            Next
                            qFirst = True
                        End If

                    End If

                Next j

            Next i

            'Now insert these lines into the Runspec section
            ReDim Preserve zImexRun_AG(nImexRun_G + count)
            ' Entries from index nImexRun_G down to 2 are shifted up by count. Moving backwards
            ' stops a shifted entry from overwriting one not yet moved. Entries 0 and 1 stay in
            ' place.
            For i = nImexRun_G To 2 Step -1
                zImexRun_AG(i + count) = zImexRun_AG(i)
            Next i

            For i = 1 To count
                ' The collected lines fill the gap starting at index 2. With count = 3,
                ' zWarning(0..2) land at zImexRun_AG(2..4).
                zImexRun_AG(i + 1) = zWarning(i - 1)
            Next i

            ' The run count grows by the number of inserted lines, so later code sees the enlarged
            ' section.
            nImexRun_G = nImexRun_G + count

        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputVFPTABLE", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub OutputWellEffList(ByRef qOK As Boolean)
        ' *******************************************************************

        '   This routine outputs the  list zWellEff_AG

        qOK = False

        ' The same flush-and-reset pattern as OutputAlterList, applied to zWellEff_AG and
        ' nWellEff_G.
        On Error GoTo ErrorExit

        Dim i As Integer
        Dim iCard, iPos, iError As Integer   ' Arguments passed to TransLateTokenToImex
        Dim zRecord, zToken, zRecordOut As String   ' Arguments passed to TransLateTokenToImex
        Dim qOK2 As Boolean

        zRecord = ""
        zToken = ""
        zRecordOut = ""

        For i = 1 To nWellEff_G
            zRecord = zWellEff_AG(i - 1)
            TransLateTokenToImex(0, 0, 0, zRecord, zToken, iCard, zRecordOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iPos, iError, qOK2)
        Next i

        ' The well-efficiency list is emptied once all its records have been sent.
        nWellEff_G = 0
        ReDim zWellEff_AG(nWellEff_G)

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputWellEffList", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub OutputFHF(ByRef qOK As Boolean)
        ' *******************************************************************

        '   This routine outputs the list xFHF_AG as RESULTS WPD cards

        qOK = False

        ' Output is collected in zWarning, with count as the number of filled slots. zTSTLine
        ' holds the current property's header cards and its instantaneous VALUE lines.
        On Error GoTo ErrorExit

        Dim dataStartTime, dDeltaTime As Double
        Dim i, j, k, count, iCol, Count2, temp11, temp12, temp20 As Integer
        Dim qOK2, qprodLine, qInjLine, qConstraint, qHistorical, qFirstLine As Boolean
        Dim zWarning() As String
        Dim zStartTime, zCommentHead, zRateLine, temp9, zFHF, zTEMPRATE, zRateLine2, zRecord2 As String
        Dim zWPD, zProductionRateTitle, zProduction, zInjection, zAlterTime, zStatic, zValueTitle, zFHFENTRY As String
        Dim temp1, zTEMPRATE2 As String
        Dim FHFTypes(7) As String
        Dim zType2 As String
        Dim temp19 As Double
        Dim zTSTLine() As String

        zStartTime = ""
        zCommentHead = ""
        zRateLine = ""
        temp9 = ""
        zFHF = ""
        zTEMPRATE = ""
        zRateLine2 = ""
        zRecord2 = ""
        zWPD = ""
        zProductionRateTitle = ""
        zProduction = ""
        zInjection = ""
        zAlterTime = ""
        zStatic = ""
        zValueTitle = ""
        zFHFENTRY = ""
        temp1 = ""
        zTEMPRATE2 = ""

        qInjLine = False
        qprodLine = True
        zType2 = ""

        ' The variable names do not match the keywords: zProduction holds PROPNAME, zInjection
        ' PRIMARYCONSTRAINT, zAlterTime STARTTIME and zStatic TIMEUNIT.
        zWPD = "RESULTS WPD "
        zProductionRateTitle = zWPD & "WELLNAME "
        zProduction = zWPD & "PROPNAME "
        zInjection = zWPD & "PRIMARYCONSTRAINT "
        zAlterTime = zWPD & "STARTTIME "
        zStatic = zWPD & "TIMEUNIT "
        zValueTitle = zWPD & "VALUE "
        zFHFENTRY = zWPD & "END"
        temp1 = " - Instantaneous On-time"

        ' The list is indexed by j - 2 for j = 2..9. Rate column j - 1 of dTimeRates goes with it,
        ' so j = 2 reads column 1 (oil) and j = 9 is the on-time fraction.
        FHFTypes(0) = "Oil Rate SC"
        FHFTypes(1) = "Water Rate SC"
        FHFTypes(2) = "Gas Rate SC"
        FHFTypes(3) = "Liquid Rate SC"
        FHFTypes(4) = "Lift Rate SC"
        FHFTypes(5) = "Well Bottom-hole Pressure"
        FHFTypes(6) = "WTG Rate SC"
        FHFTypes(7) = "On-time Fraction"

        ' When there are no FHF entries, count stays 0 and zWarning is never allocated, but
        ' InsertLines is still called below.
        If iFHF_G > 0 Then
            count = 0
            ' The initial capacity is 100 lines. Each growth check below adds about 99 more slots
            ' when the next write would pass the upper bound.
            ReDim zWarning(99)

            For i = 1 To iFHF_G

                ' and output a RESULTS WPD block for each well
                If xFHF_AG(i - 1).qUsed Then
                    ' qHistorical makes the time-unit scan run once per well. qFirstLine makes the
                    ' WELLNAME card appear only once, in the first property's header.
                    qHistorical = False
                    qFirstLine = True

                    'Get the start time
                    dataStartTime = xFHF_AG(i - 1).dTimeRates(0, 0)
                    ' The date parts are passed as day, month and year from zDate_AG(2), (1) and
                    ' (0). If parsing fails, the routine leaves through ErrorExit.
                    FHFStartTime(zDate_AG(2), zDate_AG(1), zDate_AG(0), zStartTime, qOK2)
                    If Not qOK2 Then GoTo ErrorExit

                    Count2 = xFHF_AG(i - 1).iTimeRates
                    ' The loop runs once for each property column, from j = 2 to j = 9.
                    j = 2
                    Do
                        zType2 = xFHF_AG(i - 1).zTimeRates(0).Trim()
                        ' Only WATER, OIL and GAS mark the well as an injector. iCol is set to the
                        ' j of that phase; any other type leaves qInjLine False.
                        Select Case zType2
                            Case "WATER"
                                qInjLine = True
                                iCol = 3
                            Case "OIL"
                                qInjLine = True
                                iCol = 2
                            Case "GAS"
                                qInjLine = True
                                iCol = 4
                        End Select

                        ' For an injector, every property except the one matching its phase is
                        ' suppressed. For example, WATER gives iCol = 3, so only j = 3 and the
                        ' on-time fraction (j = 9) are written.
                        If qInjLine And j <> iCol Then
                            qprodLine = False
                        End If

                        'Loop round until the certain well is missed out
                        k = 0
                        ' The header buffer is recreated with 10 slots for each property, which is
                        ' enough for the at most five header cards.
                        ReDim zTSTLine(9)

                        If qFirstLine Then
                            k += 1
                            zTSTLine(k - 1) = zProductionRateTitle & "'" & xFHF_AG(i - 1).zName & "'"
                            qFirstLine = False
                        End If

                        ' Header cards are written for each property that is output, and always
                        ' for the on-time fraction.
                        If qprodLine Or j = 9 Then
                            k += 1
                            zTSTLine(k - 1) = zProduction & "'" & FHFTypes(j - 2) & "'"

                            ' The first letter of the type is matched to the property column (O to
                            ' 2, W to 3, G to 4, L to 5) to decide on a PRIMARYCONSTRAINT card. An
                            ' empty type would make Substring throw and end in ErrorExit.
                            zCommentHead = xFHF_AG(i - 1).zTimeRates(0).Trim().Substring(0, 1)
                            qConstraint = False

                            If zCommentHead = "O" And j = 2 Then
                                qConstraint = True
                            ElseIf zCommentHead = "W" And j = 3 Then
                                qConstraint = True
                            ElseIf zCommentHead = "G" And j = 4 Then
                                qConstraint = True
                            ElseIf zCommentHead = "L" And j = 5 Then
                                qConstraint = True
                            End If

                            If qConstraint Then
                                k += 1
                                zTSTLine(k - 1) = zInjection
                            End If

                            k += 1
                            zTSTLine(k - 1) = zAlterTime & zStartTime

                            'Check whether to write the depletion on an hourly or daily basis
                            'If we have appropriate data
                            If Not qHistorical Then
                                temp11 = 0
                                For temp12 = 1 To xFHF_AG(i - 1).iTimeRates
                                    dDeltaTime = xFHF_AG(i - 1).dTimeRates(0, temp12 - 1) - dataStartTime
                                    If Not (dDeltaTime Mod 24 = 0) Then
                                        temp11 = 1
                                        Exit For
                                    End If
                                Next
                                qHistorical = True
                            End If

                            k += 1
                            ' The TIMEUNIT card carries temp11, and the same value controls the
                            ' division by 24 applied to times below.
                            zTSTLine(k - 1) = zStatic & temp11.ToString()
                        End If

                        ' The header lines are copied in front of the VALUE lines that follow
                        ' them.
                        If (count + k) > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + 99)
                        For temp20 = 1 To k
                            zWarning(count + temp20 - 1) = zTSTLine(temp20 - 1)
                        Next

                        count += k

                        zRateLine = ""
                        zRateLine2 = ""
                        'Create the string of rates
                        For temp12 = 1 To xFHF_AG(i - 1).iTimeRates
                            If j = 9 Then
                                'Create the on-time fraction values
                                dDeltaTime = xFHF_AG(i - 1).dTimeRates(0, temp12 - 1)
                                ' With temp11 = 0, the times are written divided by 24, so times
                                ' 24 and 72 become 1 and 3.
                                If temp11 = 0 Then dDeltaTime = dDeltaTime / 24
                                zTEMPRATE = dDeltaTime.ToString()
                                ' One minus dWEFAC is written with the format ".000", which has no
                                ' leading zero, so 0.25 becomes ".250".
                                temp19 = 1 - xFHF_AG(i - 1).dWEFAC(temp12 - 1)
                                zTEMPRATE2 = temp19.ToString(".000")
                                temp9 = zTEMPRATE & " " & zTEMPRATE2 & " "
                                If Not String.IsNullOrEmpty(zValueTitle & zRateLine & temp9) Then
                                    ' When the VALUE prefix plus the pending pairs plus the new
                                    ' pair would pass 1024 characters, the pending line is stored
                                    ' as a finished VALUE card and a new line is started.
                                    If (zValueTitle & zRateLine & temp9).Length > 1024 Then
                                        count += 1
                                        If count > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + 99)
                                        zWarning(count - 1) = zValueTitle & zRateLine
                                        zRateLine = ""
                                    End If
                                End If

                                zRateLine = zRateLine & temp9
                            Else
                                'Create the rate values
                                If qprodLine = True Then
                                    dDeltaTime = xFHF_AG(i - 1).dTimeRates(0, temp12 - 1)
                                    If temp11 = 0 Then dDeltaTime = dDeltaTime / 24

                                    '***************************************************************

                                    zTEMPRATE = dDeltaTime.ToString()
                                    ' The raw rate is taken from column j - 1 of the same time row
                                    ' and written with default formatting.
                                    temp19 = xFHF_AG(i - 1).dTimeRates(j - 1, temp12 - 1)
                                    zFHF = temp19.ToString()
                                    temp9 = zTEMPRATE & " " & zFHF & " "

                                    If Not String.IsNullOrEmpty(zValueTitle & zRateLine & temp9) Then
                                        If (zValueTitle & zRateLine & temp9).Length > 1024 Then
                                            count += 1
                                            If count > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + 99)
                                            zWarning(count - 1) = zValueTitle & zRateLine
                                            zRateLine = ""
                                        End If
                                    End If

                                    zRateLine = zRateLine & temp9

                                    'Calculate the instantaneous rate using WEFAC
                                    temp19 = xFHF_AG(i - 1).dTimeRates(j - 1, temp12 - 1) * (1.0 - xFHF_AG(i - 1).dWEFAC(temp12 - 1))
                                    zFHF = temp19.ToString(".000")
                                    zRecord2 = zTEMPRATE & " " & zFHF & " "

                                    If Not String.IsNullOrEmpty(zValueTitle & zRateLine2 & zRecord2) Then
                                        If (zValueTitle & zRateLine2 & zRecord2).Length > 1024 Then
                                            ' Overflowing instantaneous lines go into zTSTLine
                                            ' after the header cards, not into zWarning, so they
                                            ' come out as part of the second block.
                                            k += 1
                                            If k > UBound(zTSTLine) + 1 Then ReDim Preserve zTSTLine(k + 99)
                                            zTSTLine(k - 1) = zValueTitle & zRateLine2
                                            zRateLine2 = ""
                                        End If
                                    End If

                                    zRateLine2 = zRateLine2 & zRecord2
                                End If
                            End If
                        Next

                        ' The last partial line of on-time pairs becomes the final VALUE card for
                        ' this property.
                        If j = 9 Then
                            count += 1
                            If count > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + 99)
                            zWarning(count - 1) = zValueTitle & zRateLine
                        Else
                            If qprodLine = True Then
                                count += 1
                                If count > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + 99)
                                ' The raw-rate block ends with its last VALUE card; the
                                ' instantaneous block's last line is then added to zTSTLine.
                                zWarning(count - 1) = zValueTitle & zRateLine

                                k += 1
                                If k > UBound(zTSTLine) + 1 Then ReDim Preserve zTSTLine(k)
                                zTSTLine(k - 1) = zValueTitle & zRateLine2

                                ' For j = 8 (WTG Rate SC), the instantaneous block is built but
                                ' never copied, so only raw rates appear.
                                If j <> 8 Then
                                    If (count + k) > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + k - 1)
                                    For temp20 = 1 To k
                                        If InStr(1, zTSTLine(temp20 - 1), zProduction) Then
                                            ' The copied PROPNAME card gets " - Instantaneous
                                            ' On-time" added to its name.
                                            zTSTLine(temp20 - 1) = zProduction & "'" & FHFTypes(j - 2) & temp1 & "'"
                                        End If

                                        ' The WELLNAME card is not repeated. Lowering count shifts
                                        ' the later lines back by one, so with count = C and
                                        ' WELLNAME first, the remaining lines fill from index C
                                        ' and count ends at C + k - 1.
                                        If InStr(1, zTSTLine(temp20 - 1), zProductionRateTitle) Then
                                            count -= 1
                                        Else
                                            zWarning(count + temp20 - 1) = zTSTLine(temp20 - 1)
                                        End If
                                    Next

                                    count += k

                                End If
                            End If
                        End If

                        ' qprodLine is reset so that the next property starts as output, until the
                        ' injector check clears it.
                        qprodLine = True
                        j += 1
                    Loop While j <= 9
                End If

                ' qInjLine is reset for each well, but iCol keeps its last value.
                qInjLine = False
            Next

            'Now add in the END card at the end
            If count > 1 Then
                count += 1
                If count > UBound(zWarning) + 1 Then ReDim Preserve zWarning(count + 99)
                zWarning(count - 1) = zFHFENTRY
            End If

        End If

        'Add a -- by the ON-TIME FRACTION card
        Call InsertLines(zWarning, count, 7, qOK2)

        ' The qOK2 result from InsertLines does not affect qOK.
        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputFHF", qOK2)
        Resume ExitHere

    End Sub

    ' *******************************************************************
    Public Sub FHFStartTime(ByVal zDay As String, ByVal zMonth As String, ByVal zYear As String, ByRef zOut As String, ByRef qOK As Boolean)
        ' *******************************************************************

        qOK = False

        On Error GoTo ErrorExit

        ' JLY is rewritten as JUL so that DateValue can parse the month abbreviation.
        If zMonth = "JLY" Then
            zMonth = "JUL"
        End If

        Dim zFHFdate As String
        Dim tempdateValue As Date

        zFHFdate = zMonth & " " & zDay & " " & zYear

        ' DateValue parses the "month day year" text. Text it cannot parse raises an error, which
        ' leaves qOK False for the check in OutputFHF.
        tempdateValue = DateValue(zFHFdate)

        ' The result is the year followed by a two-digit month and a two-digit day, so month FEB
        ' with day 5 gives 02 and 05.
        zOut = tempdateValue.Year.ToString & tempdateValue.Month.ToString("00") & tempdateValue.Day.ToString("00")

        ' DateValue returns midnight, so the hour suffix is always ".0".
        zOut &= "." & tempdateValue.Hour.ToString()

        qOK = True

ExitHere:
        Exit Sub

ErrorExit:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - FHFStartTime", qOK)
        Resume ExitHere

    End Sub

End Module 'Eclipse2ImexSCHEDULE
