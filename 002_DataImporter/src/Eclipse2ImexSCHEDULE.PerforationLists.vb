' Keeps each well's perforation table in vWellPerfData_AG, indexed by field (0 to 21), perforation
' and well, with the well's perforation count held in vWellData_AG field 19. UpdateNEWPerfList
' either overwrites a matching perforation or adds a new one, placing it by the well's ordering
' mode in vWellData_AG field 25. InsertPerfInDepthOrder opens a slot by K layer and can raise the
' shared qPerfDualPor flag, which UpdateNEWPerfList reads and then clears. UpdateDualPerfList
' reorders a finished well's list so FR entries are sorted by K with MT entries merged in, and
' UpdateECLTRACKoption hands perforation cell centres to anneal. Each routine logs errors through
' DataImporterDebug and leaves by ExitPoint.
Partial Module Eclipse2ImexSCHEDULE
    Private Sub UpdateDualPerfList(ByRef iWell As Integer, ByRef nPerfs As Integer, ByRef qOKL As Boolean)
        On Error GoTo ErrorHandler
        Dim i, j, k, tK, tJ, tpr As Integer, vTemp(,) As Object, tStr As String = ""
        Dim nCount, nW, cW, pW, wStart, cStart, pStart, tI As Integer
        ReDim vTemp(21, nPerfs - 1)

        If iWell <= 0 Then Exit Sub
        If nPerfs <= 0 Then Exit Sub

        'Do the Fracs first.
        'Look for Fracs in Rock 2 
        '---------------------------------------------------
        nCount = 0
        '-------------------------------------------------------------------
        For tpr = 1 To nPerfs
            tI = Val(vWellPerfData_AG(0, tpr - 1, iWell - 1))
            tJ = Val(vWellPerfData_AG(1, tpr - 1, iWell - 1))
            tK = Val(vWellPerfData_AG(2, tpr - 1, iWell - 1))
            '-------------------------------------------------------------------
            tStr = CStr(vWellPerfData_AG(21, tpr - 1, iWell - 1))
            '-------------------------------------------------------------------
            If vWellPerfData_AG(10, tpr - 1, iWell - 1) <> "*K" Then Exit Sub
            ' Pass one insertion-sorts FR perforations by K. A new K goes before the first slot
            ' with a larger K, so equal K values keep input order: K 5, 3, 5 gives 3, 5, 5.
            If tStr = "FR" Then
                If nCount = 0 Then
                    For i = 1 To 22
                        vTemp(i - 1, 0) = vWellPerfData_AG(i - 1, tpr - 1, iWell - 1)
                    Next i
                    nCount = nCount + 1
                Else
                    For nW = 1 To nCount
                        If tK < Val(vTemp(2, nW - 1)) Then
                            'insert the perf in nW for rock 2
                            For cW = nCount To nW Step -1
                                For i = 1 To 22
                                    vTemp(i - 1, cW) = vTemp(i - 1, cW - 1)
                                Next i
                            Next cW
                            'add the perf to nW for rock 2
                            For i = 1 To 22
                                vTemp(i - 1, nW - 1) = vWellPerfData_AG(i - 1, tpr - 1, iWell - 1)
                            Next i
                            nCount = nCount + 1
                            ' Exit For leaves nW at the insertion point, which is at most the old
                            ' nCount, so the append test below fails.
                            Exit For
                        End If
                    Next nW
                    ' Reached only when the loop ran past the last slot, meaning no stored K was
                    ' larger, so the perforation is appended.
                    If nW = nCount + 1 Then
                        For i = 1 To 22
                            vTemp(i - 1, nW - 1) = vWellPerfData_AG(i - 1, tpr - 1, iWell - 1)
                        Next i
                        nCount = nCount + 1
                    End If
                End If
            End If
        Next tpr

        For tpr = 1 To nPerfs
            tI = Val(vWellPerfData_AG(0, tpr - 1, iWell - 1))
            tJ = Val(vWellPerfData_AG(1, tpr - 1, iWell - 1))
            tK = Val(vWellPerfData_AG(2, tpr - 1, iWell - 1))
            '-------------------------------------------------------------------
            tStr = CStr(vWellPerfData_AG(21, tpr - 1, iWell - 1))
            '-------------------------------------------------------------------
            If tStr = "MT" Then
                For nW = 1 To nCount
                    If tK < Val(vTemp(2, nW - 1)) Then
                        'insert the perf in nW for rock 2
                        For cW = nCount To nW Step -1
                            For i = 1 To 22
                                vTemp(i - 1, cW) = vTemp(i - 1, cW - 1)
                            Next i
                        Next cW
                        'add the perf to nW for rock 2
                        For i = 1 To 22
                            vTemp(i - 1, nW - 1) = vWellPerfData_AG(i - 1, tpr - 1, iWell - 1)
                        Next i
                        nCount = nCount + 1
                        Exit For
                    ElseIf tK = Val(vTemp(2, nW - 1)) Then
                        If tI = Val(vTemp(0, nW - 1)) And tJ = Val(vTemp(1, nW - 1)) Then
                            Exit For
                        End If
                    End If
                Next nW
                ' Also taken when the list is empty, because the For loop then leaves nW at 1,
                ' which equals nCount + 1.
                If nW = nCount + 1 Then
                    nCount = nCount + 1
                    For i = 1 To 22
                        vTemp(i - 1, nCount - 1) = vWellPerfData_AG(i - 1, tpr - 1, iWell - 1)
                    Next i
                End If
            End If
        Next tpr

        For tpr = 1 To nPerfs
            tI = Val(vWellPerfData_AG(0, tpr - 1, iWell - 1))
            tJ = Val(vWellPerfData_AG(1, tpr - 1, iWell - 1))
            tK = Val(vWellPerfData_AG(2, tpr - 1, iWell - 1))
            tStr = CStr(vWellPerfData_AG(21, tpr - 1, iWell - 1))
            ' Pass three appends each MT that shares I, J and K with an entry of a different tag.
            ' Example: FR(1,1,3), MT(1,1,3), MT(1,1,5) give [FR3] after pass one, [FR3, MT5] after
            ' pass two and [FR3, MT5, MT3] after this pass.
            If tStr = "MT" Then
                For nW = 1 To nCount
                    If tK = Val(vTemp(2, nW - 1)) Then
                        If tI = Val(vTemp(0, nW - 1)) And tJ = Val(vTemp(1, nW - 1)) And tStr <> vTemp(21, nW - 1) Then
                            nCount = nCount + 1
                            For i = 1 To 22
                                vTemp(i - 1, nCount - 1) = vWellPerfData_AG(i - 1, tpr - 1, iWell - 1)
                            Next i
                            ' Stopping at the first match appends the perforation once, even if
                            ' several entries share its cell.
                            Exit For
                        End If
                    End If
                Next nW
            End If
        Next tpr

        ' A perf left uncollected ends the sub here, so the well's list is left as it was.
        If nCount < nPerfs Then Exit Sub
        ' A perforation tagged neither "FR" nor "MT" is never collected, so its well also takes
        ' the exit above; otherwise slots 0 to nPerfs-1 are overwritten in the new order.
        For tpr = 1 To nPerfs
            For i = 1 To 22
                vWellPerfData_AG(i - 1, tpr - 1, iWell - 1) = vTemp(i - 1, tpr - 1)
            Next
        Next tpr
ExitPoint:
        Exit Sub
ErrorHandler:
        ' vWellPerfData_AG is written only in the final copy, so an error raised earlier leaves
        ' the well's list as it was.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateDualPerfList", qOKL)
        Resume ExitPoint
    End Sub
    ''' <summary>
    ''' Records one perforation for well zWell. A stored perforation with the same I, J, K and
    ''' field-21 tag (and the same LGR I, J, K when all three are given) is overwritten; otherwise
    ''' the count is raised and a slot is chosen by the well's ordering mode.
    ''' </summary>
    Private Sub UpdateNEWPerfList(ByRef zWell As String, ByRef zILoc As String, ByRef zJLoc As String, ByRef zKLoc As String, ByRef zStat As String,
    ByRef zTrans As String, ByRef zSetN As String, ByRef zEfKh As String, ByRef zDFac As String, ByRef zDirPn As String,
    ByRef zGeoLine As String, ByRef zPerfLine As String, ByRef zCompLine As String, ByRef zRadius As String, ByRef zSKIN As String,
    ByRef zRE As String, ByRef zDualPor As String, Optional ByRef zILGRLoc As String = "", Optional ByRef zJLGRLoc As String = "",
    Optional ByRef zKLGRLoc As String = "")

        On Error GoTo ErrorHandler

        Dim i, nP, iPos, qPerfOption, nWell As Integer, qOKL As Boolean, vNewPerf(21) As Object

        Call QueryWellNumber(zWell, nWell)
        ' A well name that QueryWellNumber cannot resolve leaves every table unchanged.
        If nWell <= 0 Then GoTo ExitPoint
        Call CheckNumberWells(nWell, qOKL)
        nP = vWellData_AG(19, nWell - 1)
        If nP > 0 Then
            iPos = 0
            For i = 1 To nP
                ' LGR fields 15 to 17 join the match only when all three LGR locations are
                ' non-empty; if any is missing, a perforation matching I, J, K and tag is reused
                ' whatever its LGR fields hold.
                If zILGRLoc <> "" And zJLGRLoc <> "" And zKLGRLoc <> "" Then
                    If zILoc = vWellPerfData_AG(0, i - 1, nWell - 1) And zJLoc = vWellPerfData_AG(1, i - 1, nWell - 1) And zKLoc = vWellPerfData_AG(2, i - 1, nWell - 1) And
                            zILGRLoc = vWellPerfData_AG(15, i - 1, nWell - 1) And zJLGRLoc = vWellPerfData_AG(16, i - 1, nWell - 1) And zKLGRLoc = vWellPerfData_AG(17, i - 1, nWell - 1) And
                            zDualPor = vWellPerfData_AG(21, i - 1, nWell - 1) Then
                        iPos = i
                        Exit For
                    End If
                Else
                    If zILoc = vWellPerfData_AG(0, i - 1, nWell - 1) And zJLoc = vWellPerfData_AG(1, i - 1, nWell - 1) And zKLoc = vWellPerfData_AG(2, i - 1, nWell - 1) And zDualPor = vWellPerfData_AG(21, i - 1, nWell - 1) Then
                        iPos = i
                        Exit For
                    End If
                End If
            Next i
        End If
        If iPos = 0 Then
            ' The count in field 19 is raised before placement, so the ordering routines see an nP
            ' that already includes the new perforation.
            nP = nP + 1
            Call CheckNumberPerfs(nP, qOKL)
            vWellData_AG(19, nWell - 1) = nP
            ' A well's first perforation goes in slot 1 without consulting the ordering mode.
            If nP = 1 Then
                i = nP
            Else
                ' vNewPerf is only handed to the ordering routines; its fields 11, 19 and 20 stay
                ' empty, and those fields are not written below either.
                vNewPerf(0) = zILoc
                vNewPerf(1) = zJLoc
                vNewPerf(2) = zKLoc
                vNewPerf(3) = zStat
                vNewPerf(4) = zSetN
                vNewPerf(5) = zTrans
                vNewPerf(6) = zRadius
                vNewPerf(7) = zEfKh
                vNewPerf(8) = zSKIN
                vNewPerf(9) = zDFac
                vNewPerf(10) = zDirPn
                vNewPerf(18) = zRE
                vNewPerf(12) = zGeoLine
                vNewPerf(13) = zPerfLine
                vNewPerf(14) = zCompLine
                vNewPerf(15) = zILGRLoc
                vNewPerf(16) = zJLGRLoc
                vNewPerf(17) = zKLGRLoc
                vNewPerf(21) = zDualPor

                ' Giving all three LGR locations stores "INPUT" on the well itself, so later
                ' perforations of that well are also appended in input order.
                If zILGRLoc <> "" And zJLGRLoc <> "" And zKLGRLoc <> "" Then
                    vWellData_AG(25, nWell - 1) = "INPUT"
                End If

                ' INPUT appends at the last slot; DEPTH and TRACK hand placement to the insert
                ' routines, and any other or empty mode falls back to TRACK order.
                Select Case vWellData_AG(25, nWell - 1)
                    Case "DEPTH"
                        i = InsertPerfInDepthOrderNew(nWell, vNewPerf, qOKL)
                    Case "INPUT"
                        i = nP
                    Case "TRACK"
                        i = InsertPerfInTrackOrder(nWell, vNewPerf, qOKL)
                    Case Else
                        i = InsertPerfInTrackOrder(nWell, vNewPerf, qOKL)
                End Select
            End If
        Else
            i = iPos
        End If

        ' Clearing the shared qPerfDualPor flag limits its effect to the perforation just placed.
        ' vNewPerf(14) holds zCompLine only when the new-perforation branch filled it, and the
        ' value reaches the caller through ByRef.
        If qPerfDualPor Then
            zCompLine = vNewPerf(14)
            qPerfDualPor = False
        End If

        ' An index of -1 from an insert routine skips the write, and field 19 keeps the raised
        ' count.
        If i <> -1 Then
            vWellPerfData_AG(0, i - 1, nWell - 1) = zILoc
            vWellPerfData_AG(1, i - 1, nWell - 1) = zJLoc
            vWellPerfData_AG(2, i - 1, nWell - 1) = zKLoc
            vWellPerfData_AG(4, i - 1, nWell - 1) = zSetN
            vWellPerfData_AG(3, i - 1, nWell - 1) = zStat
            vWellPerfData_AG(5, i - 1, nWell - 1) = zTrans
            vWellPerfData_AG(6, i - 1, nWell - 1) = zRadius
            vWellPerfData_AG(8, i - 1, nWell - 1) = zSKIN
            vWellPerfData_AG(9, i - 1, nWell - 1) = zDFac
            vWellPerfData_AG(7, i - 1, nWell - 1) = zEfKh
            vWellPerfData_AG(10, i - 1, nWell - 1) = zDirPn
            vWellPerfData_AG(18, i - 1, nWell - 1) = zRE
            vWellPerfData_AG(12, i - 1, nWell - 1) = zGeoLine
            vWellPerfData_AG(13, i - 1, nWell - 1) = zPerfLine
            vWellPerfData_AG(14, i - 1, nWell - 1) = zCompLine
            vWellPerfData_AG(15, i - 1, nWell - 1) = zILGRLoc
            vWellPerfData_AG(16, i - 1, nWell - 1) = zJLGRLoc
            vWellPerfData_AG(17, i - 1, nWell - 1) = zKLGRLoc
            vWellPerfData_AG(21, i - 1, nWell - 1) = zDualPor
        End If
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateNEWPerfList", qOKL)
        Resume ExitPoint
    End Sub
    ''' <summary>
    ''' For each perforation of well zWell, finds its global cell centre and its distance from the
    ''' centre of the well-head cell (vWellData_AG fields 3 and 4, K = 1). It then passes the X, Y
    ''' and Z values, with the starting order 1 to nP, to anneal.
    ''' </summary>
    Private Sub UpdateECLTRACKoption(ByRef zWell As String)
        On Error GoTo ErrorHandler
        Dim vWellLoc(2), vTestLoc(2), distA(), dista2() As Double, i, nWell As Integer, qOKL As Boolean, iI, iJ, iK, jj, nP As Integer
        Dim vperfs() As Integer, j, kk, nser As Integer, IERR As Boolean, jBest As Boolean
        Dim vValX(), vValY(), vValZ() As Double, zI, zJ, zK, zStr As String, perfLoc(2) As Double, lDist As Double
        ReDim vWellLoc(2) : ReDim vTestLoc(2) : ReDim distA(2) : ReDim dista2(2)


        Call QueryWellNumber(zWell, nWell)
        If nWell > 0 Then
            Call CheckNumberWells(nWell, qOKL)
            nP = vWellData_AG(19, nWell - 1)
            ' With nP = 0 these arrays are empty, the loop is skipped and anneal gets zero points.
            ReDim distA(nP - 1)
            ReDim vValX(nP - 1) : ReDim vValY(nP - 1) : ReDim vValZ(nP - 1)
            ReDim vperfs(nP - 1)
            '     Calculate the Well head location to start with.........
            iI = Val(vWellData_AG(3, nWell - 1))
            iJ = Val(vWellData_AG(4, nWell - 1))
            iK = 1
            Call GetCellCentreFromIndex(iI, iJ, iK, "GLOBAL", vWellLoc)
            For jj = 1 To nP
                '        Calculate the distance in X, Y and Z from the well to each perforation
                zI = vWellPerfData_AG(0, jj - 1, nWell - 1)
                zJ = vWellPerfData_AG(1, jj - 1, nWell - 1)
                zK = vWellPerfData_AG(2, jj - 1, nWell - 1)
                ' vperfs starts as the order 1 to nP, which is the sequence handed to anneal.
                vperfs(jj - 1) = jj
                Call GetCellCentreFromIndex(zI, zJ, zK, "GLOBAL", perfLoc)
                vValX(jj - 1) = perfLoc(0)
                vValY(jj - 1) = perfLoc(1)
                vValZ(jj - 1) = perfLoc(2)
                distA(jj - 1) = DistanceBetween2Points(vWellLoc, perfLoc, CBool("FALSE"))
                IERR = False : jBest = False
                For kk = 1 To jj
                    If distA(jj - 1) > distA(kk - 1) Then

                    End If
                Next
            Next
            Call anneal(vValX, vValY, vValZ, vperfs, nP)
        End If
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateECLTRACKoption", qOKL)
        Resume ExitPoint
    End Sub
    ''' <summary>
    ''' Returns the 1-based slot for vNewPerf in well iWell after shifting later perforations down
    ''' one place to free it. nP from field 19 must already count the new perforation, because only
    ''' slots 1 to nP-1 are scanned as existing entries.
    ''' </summary>
    Private Function InsertPerfInDepthOrder(ByVal iWell As Integer, ByVal vNewPerf() As Object, ByVal qOK As Boolean) As Integer
        qOK = False
        On Error GoTo ErrorHandler
        Dim i, j, k, nP, nI, nJ, nK, nI2, nJ2, nK2, jWell As Integer, tStr As String = ""
        Dim qOKL As Boolean, q As Integer
        nP = vWellData_AG(19, iWell - 1)

        nI = Val(vNewPerf(0))
        nJ = Val(vNewPerf(1))
        nK = Val(vNewPerf(2))
        '-----------------------------------------------------------------------------------------
        tStr = vNewPerf(21)
        '-----------------------------------------------------------------------------------------

        If vNewPerf(17) <> "" Then nK2 = Val(vNewPerf(17)) Else nK2 = -1
        For i = 1 To nP - 1
            ' Stops before the first deeper slot only for FR or untagged perforations while
            ' qPerfDualPor is clear; an MT perforation, or any perforation once the flag is set,
            ' passes over deeper layers.
            If nK < Val(vWellPerfData_AG(2, i - 1, iWell - 1)) And qPerfDualPor = False Then
                If tStr = "" Or tStr = "FR" Then
                    Exit For
                End If
            ElseIf nK = Val(vWellPerfData_AG(2, i - 1, iWell - 1)) Then
                If nK2 <> -1 Then
                    If nK2 < Val(vWellPerfData_AG(17, i - 1, iWell - 1)) Then 'there's a dual composition earlier than in the minimum perf number - insert here
                        Exit For
                    End If
                End If
                ' The same I, J and K with a different tag sets the shared flag; an FR then takes
                ' this slot ahead of its partner, while other tags keep scanning.
                If nI = Val(vWellPerfData_AG(0, i - 1, iWell - 1)) And nJ = Val(vWellPerfData_AG(1, i - 1, iWell - 1)) And tStr <> vWellPerfData_AG(21, i - 1, iWell - 1) Then
                    qPerfDualPor = True
                    If tStr = "FR" Then
                        Exit For
                    End If
                End If
            End If
        Next i
        ' If nothing stopped the scan, i equals nP and no row moves. Example: with K 2, 4, 6 and a
        ' new FR at K 5, nP is 4 and i is 3; index 3 takes index 2, and writing slot 3 at index 2
        ' gives 2, 4, 5, 6.
        For j = nP - 1 To i Step -1
            For k = 1 To 22
                vWellPerfData_AG(k - 1, j, iWell - 1) = vWellPerfData_AG(k - 1, j - 1, iWell - 1)
            Next
        Next j
        InsertPerfInDepthOrder = i
        qOK = True
ExitPoint:
        Exit Function
ErrorHandler:
        ' After an error the result is never assigned, so the function returns the Integer default
        ' of 0.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - InsertPerfInDepthOrder", qOK)
        Resume ExitPoint
    End Function
End Module
