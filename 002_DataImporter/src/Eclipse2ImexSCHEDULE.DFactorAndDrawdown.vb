Imports System.Net.Mail
Imports DataImporter.MemoryCopy
Imports System.DirectoryServices.AccountManagement

Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' For each deck line, the well name root is matched against the Imex wells. Connection
    ''' D-factors are scaled and every perforation of a matched well is rebuilt as a perforation
    ''' line stored in column 14. qOK is True only if every line is processed without error.
    ''' </summary>
    Public Sub TransLateEclipseKeyNEWWDFAC(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim nEnd As Integer
        Dim nStart As Integer
        Dim n2Start As Integer
        Dim nDepth As Integer
        Dim value As Double
        Dim nLine As Integer
        Dim nArgLine As Integer
        Dim qError As Boolean
        Dim iw As Integer
        Dim k As Integer
        Dim nLen As Integer

        qOK = False
        On Error GoTo Err_Renamed

        Dim sComment As String = ""
        Dim sLine As String
        Dim sArg As String = ""
        Dim sWell As String = ""
        Dim sWellRoot As String
        Dim iSign As Integer
        Dim sWDFAC As String = ""

        sArg = ""
        sLine = ""
        sWDFAC = ""
        Dim sArgX(1) As String
        Dim sRef As String = ""
        Dim qReturn As Boolean
        Dim sI As String = ""
        Dim sJ As String = ""
        Dim sK As String = ""
        Dim sOpen As String = ""
        Dim sPerfRef As String = ""
        Dim sProp As String = ""
        Dim sStatus As String = ""


        '***************************************************************************************
        '                   SCHEDULE Section of Data
        '***************************************************************************************c

        'Find current Position in zEclipse array. Get start and end positions for the keyword arguments in this call to the subroutine
        getEclipseData.getEclipseKeywordLimits(iPos, nStart, n2Start, nEnd, nArgLine, qError)

        'Count the keyword found
        FlagKeywordAsTransLated(iPos, nStart, nTrans, nTransKey, qError)

        'Loop over all the lines of this keyword
        If nArgLine > 0 Then
            ' Deck and well indices count from 1, while zEclipse_AG, vWellData_AG and
            ' vWellPerfData_AG are indexed from 0, hence the "- 1" offsets.
            For nDepth = n2Start To nEnd

                'Get the lines from the eclipse deck to process
                sComment = EclipseDictionaryGlobals.zEclipse_AG(nDepth - 1)

                ' Comment lines are copied to the Imex run through TransLateCommentsToImex. All
                ' other lines are flagged as translated, even when no well matched.
                If checkIfCommentLine(sComment) Then
                    TransLateCommentsToImex(qComments, nDepth + 1, nDepth, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans,
                                            qError)
                Else

                    'Find how many arguments there are in this line, assumed to be separated by " " characters. Note that this will only work
                    ' if there is only one set of values per well and group per line. i.e. Multiple entries for different wells or 
                    ' different groups CANNOT BE HANDLED

                    getEclipseData.processEclipseArgumentLine(sComment, sArgX, nArgLine, qError)

                    'Two arguments expected but may be 3 if the inline comment is parsed as a third argument?
                    If nArgLine > 0 Then

                        'Extract the well name or group name 
                        sWell = sArgX(0)

                        'Strip off the end digits
                        getNameRoot(sWell, sWellRoot, iw, qReturn)

                        'Match up with imex well names
                        For nLine = 1 To nWellNames_G
                            getWellNames(nLine, qReturn, iw, sWell, sRef, qError)

                            ' Assigning sArgX(1) to a Double below converts implicitly. Text that
                            ' is not a number raises an error, which ends the keyword through
                            ' Err_Renamed with qOK False, while wells already updated keep their
                            ' changes.
                            If sRef = sWellRoot Then

                                'Convert the well or group value
                                value = sArgX(1)

                                'Scale the connection D factors of the matched well
                                ScaleConnectionDfactors(sWell, value, nLine, qError)

                                'Now update the perforation data
                                nEnd = vWellData_AG(19, nLine - 1)
                                ' A For loop fixes its upper bound when it starts, so reusing nEnd
                                ' for the perforation count here leaves the outer nDepth range
                                ' unchanged. A well with zero perforations gets no records
                                ' rebuilt.
                                For k = 1 To nEnd
                                    ' "*" marks a defaulted D-factor and becomes "-". Any other
                                    ' entry is converted with the DFAC unit rule after
                                    ' ScaleConnectionDfactors has run for this well.
                                    If vWellPerfData_AG(9, k - 1, nLine - 1).ToString <> "*" Then
                                        value = vWellPerfData_AG(9, k - 1, nLine - 1)
                                        value = convertValue("DFAC", "", zUnits_G, value)
                                        sWDFAC = value.ToString
                                    Else
                                        sWDFAC = "-"
                                    End If

                                    qNewPerf_G = True
                                    ' Every perforation of the well receives the same Imex column
                                    ' header; fields left at their default are written as "-" in
                                    ' the line built below.
                                    vWellPerfData_AG(13, k - 1, nLine - 1) = "*PERF *WI *RW *KH *SKIN *TURB *DIR *RE " & _
                                                                             "*GEOA"
                                    UpdateLocalWellList(sWell, zWellList_AG, iWellList_AG, nWellList_G)

                                    sI = vWellPerfData_AG(0, k - 1, nLine - 1)
                                    sJ = vWellPerfData_AG(1, k - 1, nLine - 1)
                                    sK = vWellPerfData_AG(2, k - 1, nLine - 1)
                                    sOpen = vWellPerfData_AG(15, k - 1, nLine - 1)
                                    sPerfRef = vWellPerfData_AG(16, k - 1, nLine - 1)
                                    sProp = vWellPerfData_AG(17, k - 1, nLine - 1)


                                    ' The "/ open ref prop" section is written only when all three
                                    ' columns are non-empty. If any is missing, the whole section
                                    ' is dropped.
                                    If sOpen <> "" And sPerfRef <> "" And sProp <> "" Then
                                        sLine = " " & sI & " " & sJ & " " & sK & " / " & sOpen & " " & sPerfRef & " " & sProp &
                                                " "
                                    Else
                                        sLine = " " & sI & " " & sJ & " " & sK & " "
                                    End If

                                    'Now update the well completion length
                                    If vWellPerfData_AG(5, k - 1, nLine - 1) <> "*" Then
                                        ' Text other than "*" must be numeric here, or the
                                        ' conversion raises an error. A zero length is written as
                                        ' the default "-", the same as "*".
                                        value = vWellPerfData_AG(5, k - 1, nLine - 1)
                                        If value <> 0.0 Then
                                            sLine = sLine & vWellPerfData_AG(5, k - 1, nLine - 1) & " "
                                        Else
                                            sLine = sLine & " - "
                                        End If
                                    Else
                                        sLine = sLine & " - "
                                    End If

                                    If vWellPerfData_AG(6, k - 1, nLine - 1) <> "*" Then
                                        sLine = sLine & vWellPerfData_AG(6, k - 1, nLine - 1) & " "
                                    Else
                                        sLine = sLine & " - "
                                    End If

                                    ' This column's default is the exact text "-1.0", not "*".
                                    ' Because this is a string compare, "-1" would be written as a
                                    ' value.
                                    If vWellPerfData_AG(7, k - 1, nLine - 1) <> "-1.0" Then
                                        sLine = sLine & vWellPerfData_AG(7, k - 1, nLine - 1) & " "
                                    Else
                                        sLine = sLine & " - "
                                    End If

                                    If vWellPerfData_AG(8, k - 1, nLine - 1) <> "*" Then
                                        sLine = sLine & vWellPerfData_AG(8, k - 1, nLine - 1) & " "
                                    Else
                                        sLine = sLine & " - "
                                    End If

                                    sLine = sLine & sWDFAC & " "
                                    ' Direction codes are compared including their trailing space.
                                    ' I, J and K become 1, 2 and 3, and anything else is written
                                    ' as a default.
                                    If vWellPerfData_AG(10, k - 1, nLine - 1) = "*I " Then
                                        sLine = sLine & "1 "
                                    ElseIf vWellPerfData_AG(10, k - 1, nLine - 1) = "*J " Then
                                        sLine = sLine & "2 "
                                    ElseIf vWellPerfData_AG(10, k - 1, nLine - 1) = "*K " Then
                                        sLine = sLine & "3 "
                                    Else
                                        sLine = sLine & " - "
                                    End If

                                    'Check for the skin factor and update if necessary
                                    If vWellPerfData_AG(18, k - 1, nLine - 1) <> "*" Then
                                        sLine = sLine & vWellPerfData_AG(18, k - 1, nLine - 1) & " "
                                    Else
                                        sLine = sLine & " - "
                                    End If

                                    'In the absence of a sensible rw value insert 1.0
                                    sLine = sLine & " 1.0"

                                    'Update Skin factor, Geometric factor and rw values if required
                                    If vWellPerfData_AG(4, k - 1, nLine - 1) <> "*" Then
                                        sLine = sLine & " " & vWellPerfData_AG(4, k - 1, nLine - 1)
                                    End If


                                    sStatus = vWellPerfData_AG(14, k - 1, nLine - 1)
                                    ' InStr returns 0 when the text is absent. *OPEN is tested
                                    ' first and is also the fallback, so a status holding none of
                                    ' the three keywords becomes *OPEN.
                                    If InStr(1, sStatus, "*OPEN") > 0 Then
                                        sLine = sLine & " *OPEN"
                                    ElseIf InStr(1, sStatus, "*CLOSED") > 0 Then
                                        sLine = sLine & " *CLOSED"
                                    ElseIf InStr(1, sStatus, "*AUTO") > 0 Then
                                        sLine = sLine & " *AUTO"
                                    Else
                                        sLine = sLine & " *OPEN"
                                    End If


                                    vWellPerfData_AG(9, k - 1, nLine - 1) = sWDFAC
                                    ' Column 14 is read as the status just above, then replaced by
                                    ' the rebuilt line. That line ends in *OPEN, *CLOSED or *AUTO,
                                    ' so a later pass over the same well still finds the status
                                    ' with InStr.
                                    vWellPerfData_AG(14, k - 1, nLine - 1) = sLine

                                Next k

                                ' While qReturn is True the search goes on, and every Imex well
                                ' whose reference equals the root is updated. When it is False the
                                ' search stops at the first match.
                                If Not qReturn Then
                                    Exit For
                                End If
                            End If

                        Next nLine


                    End If
                    FlagLineAsTransLated(nDepth, nTrans, qError)

                End If
            Next nDepth
        End If

        qOK = True
Exit_Renamed:
        Exit Sub

Err_Renamed:

        ' qOK stays False here. Changes already written to the well arrays before the error are
        ' kept.
        DataImporterDebug("DEBUG", "" & ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyNEWWDFAC",
                          qError)
        Resume Exit_Renamed
    End Sub

    ''' <summary>
    ''' The keyword value, converted to Imex units, replaces the D-factor of every perforation of
    ''' each matching well. qOK is True only if all lines finish without error.
    ''' </summary>
    Public Sub TransLateEclipseKeyWDFAC(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                        ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim nEnd As Integer
        Dim nStart As Integer
        Dim n2Start As Integer
        Dim nDepth As Integer
        Dim value As Double
        Dim nLine As Integer
        Dim nArgLine As Integer
        Dim qError As Boolean
        Dim iw As Integer
        Dim k As Integer
        Dim nLen As Integer

        qOK = False
        On Error GoTo Err_Renamed

        Dim sComment As String = ""
        Dim sLine As String
        Dim sArg As String = ""
        Dim sWell As String = ""
        Dim sWellRoot As String
        Dim iSign As Integer
        Dim sWDFAC As String = ""

        sArg = ""
        sLine = ""
        sWDFAC = ""
        Dim sArgX(1) As String
        Dim sRef As String
        Dim qReturn As Boolean

        '***************************************************************************************
        '                   SCHEDULE Section of Data
        '***************************************************************************************c

        'Find current Position in zEclipse array. Get start and end positions for the keyword arguments in this call to the subroutine
        getEclipseData.getEclipseKeywordLimits(iPos, nStart, n2Start, nEnd, nArgLine, qError)

        'Count the keyword found
        FlagKeywordAsTransLated(iPos, nStart, nTrans, nTransKey, qError)

        'Loop over all the lines of this keyword
        If nArgLine > 0 Then
            For nDepth = n2Start To nEnd

                'Get the lines from the eclipse deck to process
                sComment = EclipseDictionaryGlobals.zEclipse_AG(nDepth - 1)

                If checkIfCommentLine(sComment) Then
                    TransLateCommentsToImex(qComments, nDepth + 1, nDepth, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans,
                                            qError)
                Else

                    'Find how many arguments there are in this line, assumed to be separated by " " characters. Note that this will only work
                    ' if there is only one set of values per well and group per line. i.e. Multiple entries for different wells or 
                    ' different groups CANNOT BE HANDLED

                    getEclipseData.processEclipseArgumentLine(sComment, sArgX, nArgLine, qError)

                    'Two arguments expected but may be 3 if the inline comment is parsed as a third argument?
                    If nArgLine > 0 Then

                        'Extract the well name or group name 
                        sWell = sArgX(0)

                        'Strip off the end digits
                        getNameRoot(sWell, sWellRoot, iw, qReturn)

                        'Match up with imex well names
                        For nLine = 1 To nWellNames_G
                            getWellNames(nLine, qReturn, iw, sWell, sRef, qError)

                            'Get the line number
                            If sRef = sWellRoot Then

                                'Convert the value
                                value = sArgX(1)
                                ' Unlike NEWWDFAC, one converted value from the keyword line is
                                ' written to every perforation of the matched well, replacing
                                ' their own entries.
                                value = convertValue("DFAC", "", zUnits_G, value)
                                sWDFAC = value.ToString

                                'Now update the perforation data
                                nEnd = vWellData_AG(19, nLine - 1)
                                ' As in NEWWDFAC, overwriting nEnd does not change the nDepth
                                ' loop, whose bound was fixed on entry. A well with zero
                                ' perforations gets nothing written.
                                For k = 1 To nEnd
                                    vWellPerfData_AG(9, k - 1, nLine - 1) = sWDFAC
                                Next k

                                ' Same rule as NEWWDFAC: a False qReturn stops at the first
                                ' matching well, otherwise all wells sharing the root are updated.
                                If Not qReturn Then
                                    Exit For
                                End If
                            End If

                        Next nLine
                    End If
                    FlagLineAsTransLated(nDepth, nTrans, qError)

                End If
            Next nDepth
        End If

        qOK = True
Exit_Renamed:
        Exit Sub

Err_Renamed:

        DataImporterDebug("DEBUG", "" & ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWDFAC",
                          qError)
        Resume Exit_Renamed
    End Sub

    ''' <summary>
    ''' Each deck line gives a drawdown limit that is converted as a pressure. It is stored as a
    ''' *DWB target for every Imex well whose reference matches the well name root.
    ''' </summary>
    Public Sub TransLateEclipseKeyWELDRAW(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer,
                                          ByRef nTransKey As Integer, ByRef qOK As Boolean)

        '*****************************************************************************************
        '
        ' Task: Extract the WELDRAW data for the Imex Well Targets array
        '
        '****************************************************************************************

        Dim nEnd As Integer
        Dim nStart As Integer
        Dim n2Start As Integer
        Dim nDepth As Integer
        Dim nArgLine As Integer
        Dim qArg As Boolean
        Dim qError As Boolean
        Dim iw As Integer
        Dim i As Integer
        Dim k As Integer
        Dim value As Double
        Dim qLoop As Boolean

        qOK = False
        On Error GoTo Err_Renamed

        '***************************************************************************************
        '                   SCHEDULE Section of Data
        '***************************************************************************************
        Dim sComment As String = ""
        Dim sArg As String = ""
        Dim sLine As String = ""
        Dim sWell As String = ""
        Dim sImexWell As String = ""
        Dim sWellRoot As String = ""
        Dim sArgX(3) As String
        Dim sTempTargets(3, 0) As String
        Dim sValue As String = ""
        Dim sTarget As String = ""
        Dim nTarget As Integer = 0
        Dim qMatch As Boolean

        sArg = ""
        sLine = ""
        nTarget = 0

        'Find current Position in zEclipse array. Get start and end positions for the keyword arguments in this call to the subroutine
        getEclipseData.getEclipseKeywordLimits(iPos, nStart, n2Start, nEnd, nArgLine, qError)

        'Count the keyword found
        FlagKeywordAsTransLated(iPos, nStart, nTrans, nTransKey, qError)

        'Loop over all the lines of this keyword
        If nArgLine > 0 Then
            For nDepth = n2Start To nEnd

                'Get the lines from the eclipse deck to process
                sComment = EclipseDictionaryGlobals.zEclipse_AG(nDepth - 1)

                'If the first character in Argline is * disregard the line
                qMatch = False
                If checkIfCommentLine(sComment) Then
                    TransLateCommentsToImex(qComments, nDepth + 1, nDepth, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans,
                                            qError)
                Else

                    'Find how many arguments there are in this line, assumed to be separated by " " characters. Note that this will only work
                    getEclipseData.processEclipseArgumentLine(sComment, sArgX, nArgLine, qError)

                    'Two arguments expected but may be 3 if the inline comment is parsed as a third argument?
                    If nArgLine > 0 Then

                        'Extract the well name 
                        sWell = sArgX(0)
                        'Strip off the end digits
                        qLoop = WellNameRoot(sWell, sWellRoot, iw)
                        'Match up with imex well names
                        For k = 1 To nWellNames_G

                            getWellNames(k, qLoop, iw, sImexWell, sTarget, qError)
                            'Get the line number
                            If sTarget = sWellRoot Then
                                ' "PRES" selects the pressure unit conversion for the drawdown
                                ' value.
                                sValue = "PRES"

                                ' Val reads only the leading number and gives 0 for text that is
                                ' not numeric, e.g. "250 psi" gives 250. A bad entry therefore
                                ' yields a zero target rather than an error.
                                value = CDbl(Val(sArgX(1)))
                                value = convertValue(sValue, "", zUnits_G, value)
                                qMatch = False

                                If nTarget > 0 Then
                                    For i = 1 To nTarget
                                        ' A well already in the list has its values replaced, so
                                        ' the last WELDRAW line for a well wins.
                                        If sImexWell = sTempTargets(0, i - 1) Then

                                            'update if well and target match previous well and target
                                            sTempTargets(0, i - 1) = sImexWell
                                            sTempTargets(2, i - 1) = "*DWB"
                                            sTempTargets(3, i - 1) = value.ToString
                                            qMatch = True
                                            Exit For
                                        End If
                                    Next i

                                End If
                                If Not qMatch Then
                                    nTarget = nTarget + 1
                                    ' ReDim Preserve can only resize the last dimension, so
                                    ' targets are indexed by the second subscript. Row 0 holds the
                                    ' well, row 2 the constraint keyword and row 3 the value.
                                    ReDim Preserve sTempTargets(3, nTarget - 1)
                                    sTempTargets(0, nTarget - 1) = sImexWell
                                    sTempTargets(2, nTarget - 1) = "*DWB" 'bottom hole pressure constraint
                                    sTempTargets(3, nTarget - 1) = value.ToString
                                End If

                            End If
                        Next

                    End If
                    FlagLineAsTransLated(nDepth, nTrans, qError)
                End If

            Next nDepth
        End If

        ' Targets are handed over once, after every line is read. An error on any line jumps past
        ' this call, so none of this keyword's targets are recorded.
        If nTarget <> 0 Then UpdateTargetList(sTempTargets, nTarget, qError)

        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:

        DataImporterDebug("DEBUG", "" & ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELDRAW",
                          qError)
        Resume Exit_Renamed
    End Sub


End Module
