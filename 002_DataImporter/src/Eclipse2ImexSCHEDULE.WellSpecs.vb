Partial Module Eclipse2ImexSCHEDULE

    '--------------------------------------------------------------------------------------------
    '
    '   Subroutine to process the WELSPECS and WELSPECL commands in ECLIPSE: each well is
    '   registered and attached to its group, with its reference depth and crossflow model
    '--------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeyWELSPECS(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        Dim n, n_aa, nLast, nInc, nData, nArgs, nWell, nKeyWord, nIwc, nKwellControl As Integer
        Dim qOKF, qXFlow As Boolean
        Dim zArgs(13) As String
        Dim zArg(13) As String
        Dim zArgLimit(13) As String
        Dim zLine As String = ""
        Dim zWell, zGroup, zLgr, zRefDepth, zWellHeading As String
        Dim zKeyWord As String = ""
        Dim zWellNameLine As String = ""
        '
        '   WELSPECS items: 1 well, 2 group, 3 I, 4 J, 5 reference depth, 6 preferred phase,
        '   7 drainage radius, 8 inflow equation, 9 automatic shut-in, 10 crossflow.
        '   WELSPECL has the LGR name after the group, so every later item moves one place.
        '
        Dim JTW As Integer = If(zKey = "WELSPECL", 1, 0)
        For n = 0 To 13
            zArgLimit(n) = "*"
        Next n
        zArgLimit(1) = "FIELD"
        zArgLimit(2) = ""
        zArgLimit(8 + JTW) = "SHUT"
        zArgLimit(9 + JTW) = "YES"

        Call getEclipseData.getEclipseKeywordLimits(iPos, n, n_aa, nLast, nData, qOKF)
        Call FlagKeywordAsTransLated(iPos, n, nTrans, nTransKey, qOKF)

        If (nData > 0) Then
            For nInc = n_aa To nLast
                zLine = zEclipse_AG(nInc - 1)
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, nInc + 1, nInc, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOKF)
                Else
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgs, nArgs, qOKF)
                    If (nArgs > 0) Then
                        Call upDateArguments(zArgs, nArgs, zArgLimit, 14, zArg, qOKF)
                        zWell = zArg(0)
                        zGroup = zArg(1)
                        zLgr = If(JTW = 1, zArg(2), "")
                        zRefDepth = zArg(4 + JTW)
                        ' Crossflow is allowed unless item 10 says NO.
                        qXFlow = Not zArg(9 + JTW).ToUpper.StartsWith("N")

                        Call UpdateWellNames(zWell, zLgr, zArg(2 + JTW), zArg(3 + JTW), zGroup, zRefDepth, zArg(5 + JTW), "", qXFlow)
                        Call QueryWellNumber(zWell, nWell)
                        vWellData_AG(IS_WellDrRad_CG - 1, nWell - 1) = zArg(6 + JTW)
                        vWellData_AG(IS_WellInFlEq_CG - 1, nWell - 1) = zArg(7 + JTW)
                        vWellData_AG(IS_WellAutoShut_CG - 1, nWell - 1) = zArg(8 + JTW)

                        ' The group lists use Default-Group for FIELD, as WELLSPEC does.
                        Dim zfield As String = zGroup
                        If zfield = "FIELD" Or zfield = "" Then zfield = "Default-Group"
                        Call UpdateGroupList(zWell, zfield)
                        Call UpdateGroupNames(zfield)
                        Call checkGroups(qOKF)

                        zWellHeading = "*WELL " & setWellName(zWell) & " *ATTACHTO " & setWellName(zGroup)
                        Call TransLateTokenToImex(0, 0, 0, zWellHeading, zWellNameLine, nKeyWord, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nIwc, nKwellControl, qOKF)
                        ' A defaulted or negative depth writes no *BHPDEPTH.
                        If Not (zRefDepth = "*" Or Val(zRefDepth) < 0.0) Then
                            If InStr(1, zRefDepth, ".") = 0 Then zRefDepth = zRefDepth + ".0"
                            zWellHeading = "*BHPDEPTH " & setWellName(zWell) & " " & zRefDepth
                            Call TransLateTokenToImex(0, 0, 0, zWellHeading, zWellNameLine, nKeyWord, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nIwc, nKwellControl, qOKF)
                        End If
                        zWellHeading = "*XFLOW-MODEL " & setWellName(zWell) & If(qXFlow, " *FULLY-MIXED", " *ZERO-FLOW")
                        Call TransLateTokenToImex(0, 0, 0, zWellHeading, zWellNameLine, nKeyWord, zKeyWord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nIwc, nKwellControl, qOKF)
                    End If
                    Call FlagLineAsTransLated(nInc, nTrans, qOKF)
                End If
            Next nInc
        End If

        qOK = True
Done:
        Return
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELSPECS", qOKF)
        Resume Done
    End Sub

    ''' <summary>
    ''' COMPDAT and COMPDATL on the new perforation store: the COMPDAT translation, with each layer
    ''' stored through UpdateNEWPerfList.
    ''' </summary>
    Sub TransLateEclipseKeyNEWCOMPDAT(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Call TransLateEclipseKeyCOMPDAT(qComments, zKey, iPos, nTrans, nTransKey, qOK, True)
    End Sub

    '--------------------------------------------------------------------------------------------
    '
    '   Subroutine to process WCUTBACK. IMEX has no rate cutback: the limits it can monitor
    '   (water cut, GOR, WGR) become *MONITOR conditions that shut the well in, as WECON's do,
    '   and the whole record is echoed inside the warning bracket for the rest (cutback factor,
    '   phase, pressure limit and reverse limits).
    '--------------------------------------------------------------------------------------------
    Public Sub TransLateEclipseKeyWCUTBACK(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        Dim n, n_aa, nLast, nInc, nData, nArgs As Integer
        Dim qOKF As Boolean
        Dim zArgs(11) As String
        Dim zArg(11) As String
        Dim zArgLimit(11) As String
        Dim zLine As String = ""
        Dim zMonitor As String
        Dim zCase() As String = {"*WCUT", "*GOR", "", "*WGR"}
        Dim zUnit() As String = {"", "GOR", "", "WGR"}
        Dim Rate As Double

        For n = 0 To 11
            zArgLimit(n) = "*"
        Next n

        Call getEclipseData.getEclipseKeywordLimits(iPos, n, n_aa, nLast, nData, qOKF)
        Call FlagKeywordAsTransLated(iPos, n, nTrans, nTransKey, qOKF)

        If (nData > 0) Then
            For nInc = n_aa To nLast
                zLine = zEclipse_AG(nInc - 1)
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, nInc + 1, nInc, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOKF)
                Else
                    Call getEclipseData.processEclipseArgumentLine(zLine, zArgs, nArgs, qOKF)
                    If (nArgs > 0) Then
                        Call upDateArguments(zArgs, nArgs, zArgLimit, 12, zArg, qOKF)
                        ' Items 2 to 5: water cut, GOR, GLR and WGR limits; GLR has no monitor.
                        For n = 1 To 4
                            If zCase(n - 1) <> "" And IsNumeric(zArg(n)) Then
                                Rate = CDbl(zArg(n))
                                If zUnit(n - 1) <> "" Then Rate = convertValue(zUnit(n - 1), "", zUnits_G, Rate)
                                zMonitor = "*MONITOR *MAX " & zCase(n - 1) & " " & Rate.ToString & " *SHUTIN"
                                Call UpdateMonitorList(zArg(0), zMonitor, True, qOKF)
                            End If
                        Next n
                        Call InsertWarning(2, 7, qOKF)
                        Call InsertMessage("WCUTBACK", 7, qOKF)
                        Call InsertMessage(zLine, 7, qOKF)
                        Call InsertWarning(3, 7, qOKF)
                    End If
                    Call FlagLineAsTransLated(nInc, nTrans, qOKF)
                End If
            Next nInc
        End If

        qOK = True
Done:
        Return
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWCUTBACK", qOKF)
        Resume Done
    End Sub

    ''' <summary>
    ''' Writes the pending well data before the next time card. For each well flagged in
    ''' qOperateWell_AG: its type line, *INCOMP, the *OPERATE conditions (primary first), the
    ''' *MONITOR conditions, its new perforations and its state line. Then the perforations of
    ''' other wells completed since the last card, and the pending lists. The flags and the
    ''' local well list are reset, as UpdateWellWAG does.
    ''' </summary>
    Public Sub OutputOperateList(ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        Dim iWell, k, iCond, nTrans, nTransKey As Integer
        Dim qOut, qDone As Boolean
        Dim zLine As String
        Dim qPerfDone(nWellList_G) As Boolean

        For iWell = 1 To nWellNames_G
            If qOperateWell_AG(iWell - 1) Then
                For k = 0 To 1
                    zLine = zOperateType_AG(k, iWell - 1)
                    If Not String.IsNullOrEmpty(zLine) Then
                        TransLateTokenToImex(0, 0, 0, zLine, "", 0, "", zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qDone)
                    End If
                Next k
                For Each iCond In New Integer() {4, 1, 2, 3, 5}
                    Call OutputOperateCondition(iCond, iWell, qOut, qDone)
                Next
                For iCond = 1 To 3
                    Call OutputMonitorCondition(iCond, iWell, qDone)
                Next iCond
                If qNewPerf_G Then
                    For k = 1 To nWellList_G
                        If iWellList_AG(k - 1) = iWell Then
                            OutputWellPerfSet(zWellList_AG(k - 1), iWellList_AG(k - 1), Nothing, "NONE")
                            qPerfDone(k - 1) = True
                        End If
                    Next k
                End If
                zLine = zOperateType_AG(2, iWell - 1)
                If Not String.IsNullOrEmpty(zLine) Then
                    TransLateTokenToImex(0, 0, 0, zLine, "", 0, "", zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qDone)
                End If
                qOperateWell_AG(iWell - 1) = False
            End If
        Next iWell

        If qNewPerf_G Then
            For k = 1 To nWellList_G
                If Not qPerfDone(k - 1) Then OutputWellPerfSet(zWellList_AG(k - 1), iWellList_AG(k - 1), Nothing, "NONE")
            Next k
            qNewPerf_G = False
            ReDim zWellList_AG(9)
            ReDim iWellList_AG(9)
            nWellList_G = 0
        End If

        Call OutputAlterList(qDone)
        Call OutputOpenList(qDone)
        Call OutputWPIMULTList(qDone)
        Call OutputTargetOpenList(qDone)
        Call OutputWellEffList(qDone)
        Call OutputWellDFACTOR(qDone)

        qOK = True
Done:
        Return
ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - OutputOperateList", qDone)
        Resume Done
    End Sub

End Module
