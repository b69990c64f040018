' Converts schedule-section tables and constraints from the source deck into target keyword lines,
' and keeps the per-well records that conversion needs. Source lines in zEclipse_AG pass through
' TransLateTokenToImex into shared output arrays: rock-fluid lines for the table keywords, run
' lines for constraints. zOperate_AG and zMonitor_AG hold pending operate and monitor strings,
' indexed by type, slot and well; the Output routines write them and the Reset routines clear
' them. The which* functions turn a constraint string into an integer code by first substring
' match, and the date and time routines keep a running simulation time that getImexSimulationTime
' converts for output. Each routine traps runtime errors, logs them through DataImporterDebug and
' returns normally, so callers see a failure only through qOK, where one is passed.
Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Writes one SCDPTAB or SCDATAB keyword into the rock-fluid output. Each slash-terminated
    ''' table in the source lines gets a numbered header such as "*SCLDPS 1" or "*SCLDMG 2",
    ''' followed by its data rows, and comment lines are carried across in place.
    ''' </summary>
    Public Sub TransLateEclipseKeysSCDPTAB(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer,
                                           ByRef nTrans As Integer, ByRef nTransKey As Integer,
                                           ByRef qOK As Boolean)

        qOK = False
        ' A runtime error jumps to Err_Part, which logs it and resumes at Err_Part_Exit, so qOK
        ' stays False unless the whole pass completes.
        On Error GoTo Err_Part
        Dim zLine As String = ""
        Dim zCurrent As String = ""
        Dim zWork As String = ""
        Dim zNumerical As String = ""
        Dim zExtra As String = ""

        ' Any other key leaves zCurrent empty, so headers are written as the bare table number.
        If (zKey = "SCDPTAB") Then
            zCurrent = "*SCLDPS "
        ElseIf (zKey = "SCDATAB") Then
            zCurrent = "*SCLDMG "
        End If
        ' iCount numbers tables from 1, and QFirst marks that the next data line opens a new
        ' table, so its header is written before its first row.
        Dim iCount As Integer = 1
        Dim QFirst As Boolean = True

        Dim i1, i2 As Integer
        Dim qTrans As Boolean
        Dim nEqual, nExtra As Integer
        ' The loop below treats i2 to nEqual as a 1-based range into zEclipse_AG, hence the i - 1
        ' index, and it runs only when nExtra is positive.
        getEclipseData.getEclipseKeywordLimits(iPos, i1, i2, nEqual, nExtra, qTrans)
        ' The keyword is flagged before its data is read, so it is marked as translated even when
        ' no data lines follow.
        FlagKeywordAsTransLated(iPos, i1, nTrans, nTransKey, qTrans)
        Dim i As Integer, nmatch As Integer, nData As Integer, nKey As Integer
        If (nExtra > 0) Then
            For i = i2 To nEqual
                zLine = zEclipse_AG(i - 1)
                If (checkIfCommentLine(zLine)) Then
                    ' Comment lines inside the keyword go to the rock-fluid output where they
                    ' occur and do not change table numbering or QFirst.
                    TransLateCommentsToImex(qComments, i + 1, i, zImexRockFluid_AG,
                                            nImexRockFluid_G, mImexRockFluid_G, nTrans, qTrans)
                Else
                    ' A line that starts with a slash ends the keyword as a whole, while a slash
                    ' later in a line ends only the current table.
                    If (zLine.Trim.Substring(0, 1) = "/") Then
                        Exit For
                    End If
                    If (QFirst = True) Then
                        QFirst = False
                        zWork = zCurrent
                        zWork = zWork + iCount.ToString
                        zNumerical = ""
                        nData = 0
                        ' zNumerical and nData are cleared only here, once per table, and are then
                        ' carried through the row calls below.
                        TransLateTokenToImex(0, 0, 0, zWork, zNumerical, nData, zExtra, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G,
                                             mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nmatch, nKey, qTrans)
                    End If
                    ' A slash inside a data line closes this table, so the next data line opens
                    ' table iCount + 1, and the slash is blanked so it is not written. Example:
                    ' rows "0 0", "1 1 /", "0 0 /" give *SCLDPS 1 with two rows, then *SCLDPS 2
                    ' with one row.
                    If (InStr(zLine, "/") <> 0) Then
                        QFirst = True
                        iCount = iCount + 1
                        zLine = zLine.Replace("/", " ")
                    End If
                    zWork = zLine
                    TransLateTokenToImex(0, 0, 0, zWork, zNumerical, nData, zExtra, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G,
                                            mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nmatch, nKey, qTrans)
                End If
            Next i

        End If

        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in Eclipse2ImexSCHEDULE - TransLateEclipseKeysSCDPTAB", qTrans)
        Resume Err_Part_Exit
    End Sub
    ''' <summary>
    ''' Sets dTime to the whole hours from the date in zDate (day, month, year) to the date given by
    ''' zDay, zMonth and zYear. A later target date gives a positive count. Example: zDate
    ''' {"1","JAN","2000"} with "3", "JAN", "2000" gives 48.
    ''' </summary>
    Public Sub UpdateSimulationDate(ByRef zDay As String, ByRef zMonth As String,
                                    ByRef zYear As String, ByRef zDate() As String, ByRef dTime As Double, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Part
        Dim zCurrent As String = ""
        Dim zPrevious As String = ""
        Dim dTimecurrent, dTimePrevious As Date
        Dim dTotal As Long
        Dim qDebug As Boolean

        ' JLY is swapped for JUL only while DateValue parses the string, then restored. zDate and
        ' zMonth are ByRef, so without the restore the caller's values would change.
        Dim qJly As Boolean = (zDate(1) = "JLY")
        If (zDate(1) = "JLY") Then
            zDate(1) = "JUL"
        End If

        ' The first string is built as "MON D, YYYY" and the second has no comma; DateValue parses
        ' both forms.
        zCurrent = zDate(1) + " " + zDate(0) + ", " + zDate(2)
        dTimePrevious = DateValue(zCurrent)
        If (qJly) Then
            zDate(1) = "JLY"
        End If
        If (zMonth = "JLY") Then
            zMonth = "JUL"
        End If
        zPrevious = zMonth + " " + zDay + " " + zYear
        dTimecurrent = DateValue(zPrevious)
        If (zMonth = "JUL") Then
            zMonth = "JLY"
        End If

        ' The week arguments have no effect on an hour interval. A parse error jumps to Err_Part
        ' before dTime is assigned, so the caller's dTime is left unchanged and qOK stays False.
        dTotal = DateDiff(DateInterval.Hour, dTimePrevious, dTimecurrent, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        dTime = dTotal
        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - UpDateSimulationDate", qDebug)
        Resume Err_Part_Exit
    End Sub
    ''' <summary>
    ''' Advances dTime by one step. For LAB units tStep is added unchanged; for any other units it
    ''' is scaled by 24, so a step of 2.5 adds 60.
    ''' </summary>
    Public Sub UpdateSimulationTime(ByRef tStep As Double, ByRef zUnits As String, ByRef dTime As Double, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Part
        Dim qDebug As Boolean

        If (zUnits = "LAB") Then
            dTime = dTime + tStep
        Else
            dTime = dTime + 24 * tStep
        End If
        qOK = True

Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - updateSimulationTime", qDebug)
        Resume Err_Part_Exit
    End Sub
    ''' <summary>
    ''' Converts dTime to its output string: LAB multiplies by 60 and other units divide by 24, so
    ''' 60 becomes "2.5". ToString uses the current culture's decimal separator, and on error the
    ''' result is never assigned, so the function returns Nothing.
    ''' </summary>
    Public Function getImexSimulationTime(ByRef zUnits As String, ByRef dTime As Double) As String

        On Error GoTo Err_Part
        Dim newString As String = ""
        Dim dTime2 As Double
        Dim qDebug As Boolean

        If (zUnits = "LAB") Then
            dTime2 = 60.0 * dTime
            newString = dTime2.ToString
        Else
            dTime2 = dTime / 24.0
            newString = dTime2.ToString
        End If
        getImexSimulationTime = newString

Err_Part_Exit:
        Exit Function 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - getImexSimulationTime", qDebug)
        Resume Err_Part_Exit
    End Function
    ''' <summary>
    ''' Maps a monitor string to 1 for *MAX, 2 for *MIN, 3 for *PENALTY, or -1 for none. The first
    ''' match in that order wins.
    ''' </summary>
    Public Function whichMonitorCondition(ByRef zMonitor As String) As Integer

        On Error GoTo Err_Part
        Dim qDebug As Boolean
        If (InStr(1, zMonitor, "*MAX") > 0) Then
            whichMonitorCondition = 1
        ElseIf (InStr(1, zMonitor, "*MIN") > 0) Then
            whichMonitorCondition = 2
        ElseIf (InStr(1, zMonitor, "*PENALTY") > 0) Then
            whichMonitorCondition = 3
        Else
            whichMonitorCondition = -1
        End If

Err_Part_Exit:
        Exit Function 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - whichMonitorCondition", qDebug)
        Resume Err_Part_Exit

    End Function
    ''' <summary>
    ''' Blanks each run output line that holds *GROUP, then zFather after it, then FIELD after that
    ''' match, provided the first quoted name after *GROUP has the same length as zFather. Example:
    ''' "*GROUP 'G1' *ATTACHTO 'FIELD'" is cleared for "G1" but not for "G", because 'G1' is two
    ''' characters long.
    ''' </summary>
    Private Function checkWellGroupDefinition(ByRef zFather As String) As Boolean

        On Error GoTo Err_Part
        Dim i, m, j1, j2, i0, n As Integer
        Dim qDebug As Boolean
        n = Len(zFather)

        For i = 1 To nImexRun_G

            ' Lines that are already blank are skipped, so earlier removals are not rescanned.
            If (Not (String.IsNullOrEmpty(zImexRun_AG(i - 1)))) Then
                i0 = InStr(1, zImexRun_AG(i - 1), "*GROUP")

                If (i0 > 0) Then

                    m = InStr(i0 + 1, zImexRun_AG(i - 1), zFather)
                    j1 = InStr(i0 + 1, zImexRun_AG(i - 1), "'")
                    j2 = InStr(j1 + 1, zImexRun_AG(i - 1), "'")
                    If (m > 0 And j2 - j1 - 1 = n) Then
                        i0 = InStr(m + 1, zImexRun_AG(i - 1), "FIELD")
                        If (i0 > m) Then
                            zImexRun_AG(i - 1) = ""
                        End If
                    End If

                End If

            End If
        Next i
Err_Part_Exit:
        Exit Function 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - checkWellGroupDefinition", qDebug)
        Resume Err_Part_Exit
    End Function
    ''' <summary>
    ''' Maps the quantity in an operate string to a code: *STO 1, *STG or *BHG 2, *STW or *BHW 3,
    ''' *STL 4, *WHP 5, *BHP 6, *BHF 7, *GOR 8, *WOR 9, *WGR 10, *RSV 11, *OFF 12, otherwise -1.
    ''' Tests run in the order below and the first hit wins, so a string holding both *STO and *BHP
    ''' returns 1.
    ''' </summary>
    Public Function whichOperateType(ByRef zOperate As String) As Integer

        On Error GoTo Err_Part
        Dim qDebug As Boolean

        If (InStr(1, zOperate, "*STO") > 0) Then
            whichOperateType = 1
        ElseIf (InStr(1, zOperate, "*STW") > 0 Or
            InStr(1, zOperate, "*BHW") > 0) Then
            whichOperateType = 3
        ElseIf (InStr(1, zOperate, "*STG") > 0 Or
            InStr(1, zOperate, "*BHG") > 0) Then
            whichOperateType = 2
        ElseIf (InStr(1, zOperate, "*STL") > 0) Then
            whichOperateType = 4
        ElseIf (InStr(1, zOperate, "*BHP") > 0) Then
            whichOperateType = 6
        ElseIf (InStr(1, zOperate, "*BHF") > 0) Then
            whichOperateType = 7
        ElseIf (InStr(1, zOperate, "*WHP") > 0) Then
            whichOperateType = 5
        ElseIf (InStr(1, zOperate, "*GOR") > 0) Then
            whichOperateType = 8
        ElseIf (InStr(1, zOperate, "*WOR") > 0) Then
            whichOperateType = 9
        ElseIf (InStr(1, zOperate, "*WGR") > 0) Then
            whichOperateType = 10
        ElseIf (InStr(1, zOperate, "*RSV") > 0) Then
            whichOperateType = 11
        ElseIf (InStr(1, zOperate, "*OFF") > 0) Then
            whichOperateType = 12
        Else
            whichOperateType = -1
        End If

Err_Part_Exit:
        Exit Function 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - whichOperateType", qDebug)
        Resume Err_Part_Exit

    End Function
    ''' <summary>
    ''' Maps a monitor quantity to *STO 1, *STG 2, *WCUT 3, *GOR 4, *WGR 5, otherwise -1, taking the
    ''' first match in that order.
    ''' </summary>
    Public Function whichMonitorType(ByRef zMonitor As String) As Integer

        On Error GoTo Err_Part
        Dim qDebug As Boolean
        If (InStr(1, zMonitor, "*STO") > 0) Then
            whichMonitorType = 1
        ElseIf (InStr(1, zMonitor, "*STG") > 0) Then
            whichMonitorType = 2
        ElseIf (InStr(1, zMonitor, "*WCUT") > 0) Then
            whichMonitorType = 3
        ElseIf (InStr(1, zMonitor, "*GOR") > 0) Then
            whichMonitorType = 4
        ElseIf (InStr(1, zMonitor, "*WGR") > 0) Then
            whichMonitorType = 5
        Else
            whichMonitorType = -1
        End If

Err_Part_Exit:
        Exit Function 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - whichMonitorType", qDebug)
        Resume Err_Part_Exit

    End Function
    ''' <summary>
    ''' qPrimary overrides the text and returns 4. Otherwise the codes are *MAX 1, *MIN 2, *PENALTY
    ''' 3, *OPERATE 5, else -1. Because *OPERATE is tested last, "*OPERATE *MAX *STO" returns 1.
    ''' </summary>
    Public Function whichOperateCondition(ByRef zOperate As String, ByRef qPrimary As Boolean) As Integer

        On Error GoTo Err_Part
        Dim qDebug As Boolean
        If (qPrimary) Then
            whichOperateCondition = 4
        ElseIf (InStr(1, zOperate, "*MAX") > 0) Then
            whichOperateCondition = 1
        ElseIf (InStr(1, zOperate, "*MIN") > 0) Then
            whichOperateCondition = 2
        ElseIf (InStr(1, zOperate, "*PENALTY") > 0) Then
            whichOperateCondition = 3
        ElseIf (InStr(1, zOperate, "*OPERATE") > 0) Then
            whichOperateCondition = 5
        Else
            whichOperateCondition = -1
        End If

Err_Part_Exit:
        Exit Function 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - whichOperateCondition", qDebug)
        Resume Err_Part_Exit

    End Function
    ''' <summary>
    ''' Writes the up to five stored monitor strings for type iType and well slot iMonitor to the
    ''' run output, skipping empty slots. Both indices are 1-based.
    ''' </summary>
    Public Sub OutputMonitorCondition(ByRef iType As Integer, ByRef iMonitor As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Part
        Dim zMoni As String = ""
        Dim i, j, nData, nTrans, nTransKey As Integer
        Dim qTrans As Boolean
        Dim fValue As Single
        Dim zVector() As String

        For i = 1 To 5
            zMoni = zMonitor_AG(iType - 1, i - 1, iMonitor - 1)

            If (Not (String.IsNullOrEmpty(zMoni))) Then
                ' For type 1 only, a fourth field from splitSeparatedStringIntoArray that
                ' evaluates to zero is replaced by 1. Val also returns zero for non-numeric text,
                ' so such a field is replaced too.
                If (iType = 1) Then

                    Call splitSeparatedStringIntoArray(zMoni, " ", zVector, nData, qTrans)
                    If (nData > 3) Then
                        fValue = Val(zVector(3))
                    End If
                    ' The string is rebuilt with single spaces and trimmed, so "A B C 0 D" becomes
                    ' "A B C 1 D".
                    If (nData > 3 AndAlso fValue = 0) Then
                        zVector(3) = "1"
                        zMoni = ""
                        For j = 1 To nData
                            zMoni = zMoni + " " + zVector(j - 1)
                        Next j
                        zMoni = zMoni.Trim
                    End If

                End If

                TransLateTokenToImex(0, 0, 0, zMoni, "", 0, "", zImexRunkeys_AG, nImexRunKeys_G,
                                         mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qTrans)
            End If

        Next i
        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputMonitorCondition", qTrans)
        Resume Err_Part_Exit

    End Sub
    ''' <summary>
    ''' Writes the up to twelve stored operate strings for type iType and well slot iOperate to the
    ''' run output.
    ''' </summary>
    Public Sub OutputOperateCondition(ByRef iType As Integer, ByRef iOperate As Integer, ByRef qOut As Boolean, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Part
        Dim zOperate1 As String = ""
        Dim nTrans, nTransKey, i As Integer
        Dim qTrans As Boolean

        For i = 1 To 12
            zOperate1 = zOperate_AG(iType - 1, i - 1, iOperate - 1)

            If (Not (String.IsNullOrEmpty(zOperate1))) Then
                ' qOut is only ever set to True here, so the caller must clear it beforehand to
                ' learn whether anything was written.
                qOut = True
                TransLateTokenToImex(0, 0, 0, zOperate1, "", 0, "", zImexRunkeys_AG, nImexRunKeys_G,
                                         mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qTrans)
            End If

        Next i
        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - OutputOperateCondition", qTrans)
        Resume Err_Part_Exit

    End Sub
    ''' <summary>
    ''' Clears the twelve operate slots of type iType for each well matched by zWell. WellNameRoot
    ''' reports whether zWell is a wildcard and returns the root that is compared with each well's
    ''' root. A plain name stops after its first match; a wildcard clears every match.
    ''' </summary>
    Public Sub ResetOperateType(ByRef iType As Integer, ByRef zWell As String, ByRef qOK As Boolean)

        On Error GoTo Err_Part
        Dim zMatch As String = ""
        Dim zName As String = ""
        Dim zRoot As String = ""
        Dim i, im, n, n2, n3 As Integer
        Dim qFound, qDone, qWild As Boolean
        n = 0
        qFound = False
        n2 = nOperate_G

        qWild = WellNameRoot(zWell, zName, n3)
        For im = 1 To nWellNames_G
            qFound = False

            Call getWellNames(im, qWild, n3, zMatch, zRoot, qDone)

            If (zRoot = zName) Then
                If (n2 > 0) Then
                    For i = 1 To n2
                        ' The slot index n comes from the well's position in zOperateWell_AG, not
                        ' from im, so a well with no entry there is left untouched.
                        If (zMatch = zOperateWell_AG(i - 1)) Then
                            qFound = True
                            n = i
                            Exit For
                        End If
                    Next i
                End If

                If (qFound) Then
                    For i = 1 To 12
                        zOperate_AG(iType - 1, i - 1, n - 1) = ""
                    Next i
                End If
                If (Not (qWild)) Then
                    Exit For
                End If

            End If

        Next im
        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - resetOperateType", qDone)
        Resume Err_Part_Exit

    End Sub
    ''' <summary>
    ''' Clears all five types by twelve slots of operate strings, plus the qOperateWell_AG flag, for
    ''' one well slot. -99999 is a sentinel meaning no index was given; in that case wells are found
    ''' by name as in ResetOperateType, but the slot cleared is the well index im itself.
    ''' </summary>
    Public Sub ResetOperateList(ByRef zWell As String, ByRef qOK As Boolean, Optional ByRef iNumber As Integer = -99999)

        On Error GoTo Err_Part
        Dim zMatch As String = ""
        Dim zName As String = ""
        Dim zRoot As String = ""
        Dim i, j, im, n3 As Integer
        Dim qFound, qWild As Boolean

        If (iNumber <> -99999) Then
            im = iNumber
            For j = 1 To 5
                For i = 1 To 12
                    zOperate_AG(j - 1, i - 1, im - 1) = ""
                Next i
            Next j
            qOperateWell_AG(im - 1) = False
        Else
            qWild = WellNameRoot(zWell, zName, n3)
            For im = 1 To nWellNames_G

                Call getWellNames(im, qWild, n3, zMatch, zRoot, qFound)
                If (zRoot = zName) Then
                    For j = 1 To 5
                        For i = 1 To 12
                            zOperate_AG(j - 1, i - 1, im - 1) = ""
                        Next i
                    Next j
                    qOperateWell_AG(im - 1) = False
                    If (Not (qWild)) Then
                        Exit For
                    End If
                End If

            Next im
        End If
        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - ResetOperateList", qFound)
        Resume Err_Part_Exit

    End Sub
    ''' <summary>
    ''' Works like ResetOperateList but for monitor strings: three types by five slots per well,
    ''' with no flag to clear.
    ''' </summary>
    Public Sub ResetMonitorList(ByRef zWell As String, ByRef qOK As Boolean, Optional ByRef iNumber As Integer = -99999)

        On Error GoTo Err_Part
        Dim zMatch As String = ""
        Dim zName As String = ""
        Dim zRoot As String = ""
        Dim i, j, im, n3 As Integer
        Dim qFound, qWild As Boolean

        If (iNumber <> -99999) Then
            im = iNumber
            For j = 1 To 3
                For i = 1 To 5
                    zMonitor_AG(j - 1, i - 1, im - 1) = ""
                Next i
            Next j
        Else
            qWild = WellNameRoot(zWell, zName, n3)
            For im = 1 To nWellNames_G

                Call getWellNames(im, qWild, n3, zMatch, zRoot, qFound)
                If (zRoot = zName) Then
                    For j = 1 To 3
                        For i = 1 To 5
                            zMonitor_AG(j - 1, i - 1, im - 1) = ""
                        Next i
                    Next j
                    If (Not (qWild)) Then
                        Exit For
                    End If
                End If

            Next im

        End If
        qOK = True
Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - resetMonitorList", qFound)
        Resume Err_Part_Exit

    End Sub
    ''' <summary>
    ''' Sets dWI to dTrans divided by a factor chosen by unit system, then multiplied by wFrac.
    ''' Unrecognised units use a factor of 1. Example: LAB with dTrans 7.2 and wFrac 0.5 gives 7.2 /
    ''' 3.6 * 0.5 = 1.
    ''' </summary>
    Public Sub setWIValue(ByRef dTrans As Double, ByRef wFrac As Double,
                          ByRef zUnits As String, ByRef dWI As Double, ByRef qOK As Boolean)

        qOK = False
        Dim dtoUnit As Double
        Dim qDebug As Boolean
        On Error GoTo Err_Part
        If (zUnits = "FIELD") Then
            dtoUnit = 0.001127
        ElseIf (zUnits = "METRIC") Then
            dtoUnit = 0.008527
        ElseIf (zUnits = "LAB") Then
            dtoUnit = 3.6
        Else
            dtoUnit = 1.0
        End If
        ' Evaluated left to right as (dTrans / dtoUnit) * wFrac, so a zero wFrac gives zero
        ' whatever the units.
        dWI = dTrans / dtoUnit * wFrac
        qOK = True

Err_Part_Exit:
        Exit Sub 'The Purpose of this statement is to prevent the error handling code 
        'from being executed during normal operation.
Err_Part:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - setWIvalue", qDebug)
        Resume Err_Part_Exit

    End Sub
End Module
