' Translates efficiency-factor schedule keywords into *ON-TIME entries and keeps module-level well
' and group tables current as schedule records are read. The two keyword translators walk the data
' lines of one keyword, turn each data row into a name/value pair and append it through
' UpdateWellEffList to the shared zWellEff_AG list. The well-efficiency path also writes the
' complementary factor into the matching xFHF_AG time slot for the current simulation time. The
' two definition updaters keep a caller-owned five-row table, one column per well, and report
' through flags which stored attributes the new record matched. UpdateGroupNames and
' UpdateWellTemperature keep global state (zGroupNames_AG and its sibling arrays, zOperateTemp_AG)
' that is indexed in parallel with the global name counts.
Option Strict Off
Option Explicit On

Imports MemoryCopy

Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Copies the first three entries of zWellTemp into zOperateTemp_AG for every known well whose
    ''' name matches zWell. The pattern comes from WellNameRoot and is compared with each well via
    ''' getWellNames. qOK ends True only when the routine finishes without an error.
    ''' </summary>
    Public Sub UpdateWellTemperature(ByRef zWell As String, _
                                     ByRef zWellTemp() As String, _
                                     ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim iw, iwtm, ioff, it As Integer
        Dim qStarOper, qWellOK As Boolean
        Dim zWellTmp, zWell1, zWell2 As String

        zWellTmp = ""
        zWell1 = ""
        zWell2 = ""

        iwtm = nWellNames_G

        ' With no wells registered there is nothing to match, and the routine reports success with
        ' no change.
        If iwtm <= 0 Then GoTo Wrapup

        ' The returned flag and ioff are passed unchanged into getWellNames, so both calls must
        ' see the same name and offset for the comparison below to be consistent.
        qStarOper = WellNameRoot(zWell, zWellTmp, ioff)

        For iw = 1 To iwtm

            getWellNames(iw, qStarOper, ioff, zWell2, zWell1, qWellOK)

            If zWellTmp = zWell1 Then
                it = 1
                Do
                    ' Column iw-1 of zOperateTemp_AG lines up with well index iw, and rows 0 to 2
                    ' receive zWellTemp(0) to zWellTemp(2), so zWellTemp must hold at least three
                    ' elements.
                    zOperateTemp_AG(it - 1, iw - 1) = zWellTemp(it - 1)
                    it = it + 1
                Loop While it <= 3
            End If

        Next iw

Wrapup:
        qOK = True

Finish:
        Exit Sub

ErrorHandler:
        ' An error skips Wrapup, so qOK keeps the False set at entry; qWellOK is only used as the
        ' debug call's status argument here.
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - UpdateWellState", qWellOK)
        Resume Finish

    End Sub


    ''' <summary>
    ''' Records a logged well definition (name, open/shut control, mode, keyword, VFP table) against
    ''' every known well matching the name pattern. It adds a column to zWellList for a well not yet
    ''' listed, or else compares and overwrites the stored attributes. The flags describe the last
    ''' matching well processed, because the local match flags are overwritten on each match.
    ''' </summary>
    Public Sub UpdateWellDefinitionLog(ByRef zWellDefinition() As String, _
                                       ByRef zWellList(,) As String, _
                                       ByRef nWellList As Integer, _
                                       ByRef HistoryMode As String, _
                                       ByRef VFPtableNumber As Integer, _
                                       ByRef qWellNameDefined As Boolean, _
                                       ByRef qWellModeMatch As Boolean, _
                                       ByRef qWellValueMatch As Boolean, _
                                       ByRef qWellOpenShutMatch As Boolean, _
                                       ByRef qVFPtableMatch As Boolean)

        'UPDEFWP  Update well definition for case of statistics logs (*WLOG). 

        On Error GoTo ErrorHandler

        Dim iw, iwtm, ioff, iw2, iwg As Integer
        Dim qStarOper, qWellMatch, qOK, qMatchMode, qValue, qOpenShut, qVFPvalue As Boolean
        Dim zNRoot1, zNRoot2, zWell2, zWellOper, zMode, zKeyword, zcontrol, zVFPtableNum As String

        zNRoot1 = ""
        zcontrol = ""
        zMode = ""
        zKeyword = ""
        zVFPtableNum = ""
        zWellOper = ""
        zWell2 = ""
        zNRoot2 = ""

        zNRoot1 = zWellDefinition(0)
        zcontrol = zWellDefinition(1)
        zMode = zWellDefinition(2)
        zKeyword = zWellDefinition(3)
        ' The VFP number is stored and compared as text, so the table holds only strings; for
        ' example, table 3 is stored as "3".
        zVFPtableNum = CStr(VFPtableNumber)

        qMatchMode = False
        qOpenShut = False
        qWellMatch = False
        qValue = False
        qVFPvalue = False

        iwtm = nWellNames_G

        If iwtm <= 0 Then GoTo Wrapup

        ' zNRoot1 may be a pattern; zWellOper is the root that is compared with the second name
        ' that getWellNames gives for each well.
        qStarOper = WellNameRoot(zNRoot1, zWellOper, ioff)

        For iw = 1 To iwtm

            getWellNames(iw, qStarOper, ioff, zNRoot2, zWell2, qOK)

            ' zNRoot2, the first name from getWellNames, is the key stored in row 0 of zWellList,
            ' not the pattern itself.
            If zWellOper = zWell2 Then

                ' Reset per matched well so a hit for an earlier well cannot make a later unlisted
                ' well look already defined.
                qWellMatch = False
                For iw2 = 1 To nWellList

                    If zNRoot2 = zWellList(0, iw2 - 1) Then
                        qWellMatch = True
                        iwg = iw2
                        Exit For
                    End If

                Next iw2

                If Not qWellMatch Then

                    nWellList = nWellList + 1
                    ' ReDim Preserve can only resize the last dimension, which is why wells are
                    ' columns and the five attributes are rows 0 to 4.
                    ReDim Preserve zWellList(4, nWellList - 1)
                    zWellList(0, nWellList - 1) = zNRoot2
                    zWellList(1, nWellList - 1) = zcontrol
                    zWellList(2, nWellList - 1) = zMode
                    zWellList(3, nWellList - 1) = zKeyword
                    zWellList(4, nWellList - 1) = zVFPtableNum

                Else

                    ' When the mode changes, the keyword is always overwritten too and counted as
                    ' a mismatch, so qValue is True only when both mode and keyword are unchanged.
                    If zWellList(2, iwg - 1) = zMode Then

                        qMatchMode = True

                        If zWellList(3, iwg - 1) = zKeyword Then
                            qValue = True
                        Else
                            zWellList(3, iwg - 1) = zKeyword
                            qValue = False
                        End If

                    Else

                        zWellList(2, iwg - 1) = zMode
                        zWellList(3, iwg - 1) = zKeyword

                        qMatchMode = False
                        qValue = False

                    End If

                    ' Row 1 holds the open/shut control; a difference is stored and reported
                    ' through qOpenShut = False.
                    If zWellList(1, iwg - 1) = zcontrol Then
                        qOpenShut = True
                    Else
                        zWellList(1, iwg - 1) = zcontrol
                        qOpenShut = False
                    End If

                    ' Compared as strings, so a stored "3" matches table number 3 and anything
                    ' else replaces it.
                    If zWellList(4, iwg - 1) = zVFPtableNum Then
                        qVFPvalue = True
                    Else
                        zWellList(4, iwg - 1) = zVFPtableNum
                        qVFPvalue = False
                    End If

                End If

            End If

        Next iw

        GoTo Wrapup

ErrorHandler:
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - UpdateWellDefinitionLog", qOK)
        ' Unlike the temperature routine, an error still falls through to Wrapup, so the output
        ' flags are always assigned from whatever the locals held when the error occurred.
        Resume Wrapup

Wrapup:
        ' qWellNameDefined is True when the last matching well was newly added, and also when no
        ' well matched the pattern at all.
        qWellNameDefined = Not qWellMatch
        qWellOpenShutMatch = qOpenShut
        qWellModeMatch = qMatchMode
        qWellValueMatch = qValue
        qVFPtableMatch = qVFPvalue

    End Sub
    ''' <summary>
    ''' Same bookkeeping as UpdateWellDefinitionLog, but the name in zWellDefinition(0) is looked up
    ''' directly in zWellList with no pattern expansion or global well list, so at most one column
    ''' is added or updated per call.
    ''' </summary>
    Public Sub UpdateGroupWellDefinition(ByRef zWellDefinition() As String, _
                                         ByRef zWellList(,) As String, _
                                         ByRef nWellList As Integer, _
                                         ByRef VFPtableNumber As Integer, _
                                         ByRef qWellNameDefined As Boolean, _
                                         ByRef qWellModeMatch As Boolean, _
                                         ByRef qWellValueMatch As Boolean, _
                                         ByRef qWellOpenShutMatch As Boolean, _
                                         ByRef qVFPtableMatch As Boolean)

        On Error GoTo ErrorHandler

        Dim iw, iwg As Integer
        Dim qWellMatch, qMatchMode, qOK, qValue, qOpenShut, qVFPvalue As Boolean

        Dim zWellGroup, zNameRoot, zcontrol, zMode, zKeyword, zVFPtableNum As String

        zNameRoot = ""
        zcontrol = ""
        zMode = ""
        zKeyword = ""
        zVFPtableNum = ""
        zWellGroup = ""

        zNameRoot = zWellDefinition(0)
        zcontrol = zWellDefinition(1)
        zMode = zWellDefinition(2)
        zKeyword = zWellDefinition(3)
        zVFPtableNum = CStr(VFPtableNumber)

        qMatchMode = False
        qOpenShut = False
        qWellMatch = False
        qValue = False
        qVFPvalue = False

        'Check if well has been previously defined

        For iw = 1 To nWellList

            ' Stops at the first column whose row 0 equals the name, so duplicate names further
            ' along the table are never reached.
            If zNameRoot = zWellList(0, iw - 1) Then
                qWellMatch = True
                iwg = iw
                Exit For
            End If

        Next iw

        If Not qWellMatch Then
            nWellList = nWellList + 1
            ReDim Preserve zWellList(4, nWellList - 1)
            zWellList(0, nWellList - 1) = zNameRoot
            zWellList(1, nWellList - 1) = zcontrol
            zWellList(2, nWellList - 1) = zMode
            zWellList(3, nWellList - 1) = zKeyword
            zWellList(4, nWellList - 1) = zVFPtableNum
        Else

            If zWellList(2, iwg - 1) = zMode Then
                qMatchMode = True

                If zWellList(3, iwg - 1) = zKeyword Then
                    qValue = True
                Else
                    zWellList(3, iwg - 1) = zKeyword
                    qValue = False
                End If

            Else
                zWellList(2, iwg - 1) = zMode
                zWellList(3, iwg - 1) = zKeyword
                qMatchMode = False
                qValue = False
            End If

            If zWellList(1, iwg - 1) = zcontrol Then
                qOpenShut = True
            Else
                zWellList(1, iwg - 1) = zcontrol
                qOpenShut = False
            End If

            If zWellList(4, iwg - 1) = zVFPtableNum Then
                qVFPvalue = True
            Else
                zWellList(4, iwg - 1) = zVFPtableNum
                qVFPvalue = False
            End If

        End If

        GoTo Wrapup

ErrorHandler:
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - UpdateGroupWellDefinition", qOK)
        Resume Wrapup

Wrapup:
        ' Outputs are assigned on both normal and error paths; after a new column is added every
        ' match flag is False and qWellNameDefined is True.
        qWellNameDefined = Not qWellMatch
        qWellOpenShutMatch = qOpenShut
        qWellModeMatch = qMatchMode
        qWellValueMatch = qValue
        qVFPtableMatch = qVFPvalue

    End Sub

    ''' <summary>
    ''' Adds zGroup to zGroupNames_AG if it is not already present, and gives it empty constraint
    ''' type and guide entries in the parallel arrays.
    ''' </summary>
    Public Sub UpdateGroupNames(ByRef zGroup As String)

        On Error GoTo ErrorHandler

        Dim zGroup_1 As String
        Dim n, ngtm, ng As Integer
        Dim qOK As Boolean

        zGroup_1 = ""

        n = 0

        ngtm = nGroupNames_G

        If ngtm > 0 Then

            For ng = 1 To ngtm
                zGroup_1 = zGroupNames_AG(ng - 1)
                If zGroup_1 = zGroup Then
                    n = ng
                    Exit For
                End If
            Next ng
        End If

        ' n stays 0 only when no existing entry equals zGroup, so an existing name is never added
        ' twice.
        If n = 0 Then

            ngtm = ngtm + 1

            ' Capacity grows in steps of ten beyond the new count; for example, with 5 names in 5
            ' slots the new count 6 exceeds 5, so mGroupNames_G becomes 15 and all three arrays
            ' are resized to 15 slots.
            If ngtm > mGroupNames_G Then

                mGroupNames_G = ngtm + 9
                ReDim Preserve zGroupNames_AG(mGroupNames_G - 1)
                ReDim Preserve zGroupConsTyp_AG(mGroupNames_G - 1)
                ReDim Preserve zGroupConsGde_AG(mGroupNames_G - 1)

            End If

            ' The three arrays share one index, so they are written together to keep each group's
            ' type and guide aligned with its name.
            zGroupNames_AG(ngtm - 1) = zGroup
            zGroupConsTyp_AG(ngtm - 1) = ""
            zGroupConsGde_AG(ngtm - 1) = ""

            nGroupNames_G = ngtm

        End If

        GoTo Wrapup

ErrorHandler:
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - UpDateGroupNames", qOK)
        Resume Wrapup

Wrapup:

    End Sub

    ''' <summary>
    ''' Translates a well efficiency keyword: each data row names a well or pattern and an optional
    ''' factor, and each matching well yields an *ON-TIME name and value pair plus an update of the
    ''' complementary factor in xFHF_AG.
    ''' </summary>
    Public Sub TransLateEclipseKeyWEFAC(ByRef qComments As Boolean, _
                                        ByRef iPos As Integer, _
                                        ByRef nTrans As Integer, _
                                        ByRef nTransKey As Integer, _
                                        ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim i, itrans, iend, iStart As Integer
        Dim nData, narg, ioff, iw, nw, iw2 As Integer
        Dim qWWEFAC, qMatchWell, qStarOper As Boolean
        Dim znam, zData1, zRoot, zOper, zWell, zcom2 As String
        Dim zEffList() As String
        Dim zData2, zNameRoot As String
        Dim zcomment() As String

        zNameRoot = ""
        zRoot = ""
        zWell = ""
        zOper = ""
        znam = ""
        zData1 = ""
        zcom2 = ""
        zData2 = ""

        ReDim zcomment(1)

        ReDim zEffList(1)
        For i = 0 To 0
            zEffList(i) = ""
        Next i

        ' Supplies the data line range iStart..itrans and nData; the loop below reads
        ' zEclipse_AG(i - 1), so these positions are one-based.
        getEclipseKeywordLimits(iPos, iend, iStart, itrans, nData, qWWEFAC)
        ' Marks the keyword as translated before its data is read, so it is flagged even when
        ' nData is 0.
        FlagKeywordAsTransLated(iPos, iend, nTrans, nTransKey, qWWEFAC)

        If nData > 0 Then

            For i = iStart To itrans

                znam = zEclipse_AG(i - 1)

                If checkIfCommentLine(znam) Then
                    'Data line is a comment

                    TransLateCommentsToImex(qComments, i + 1, i, zImexRun_AG, _
                                            nImexRun_G, mImexRun_G, nTrans, qWWEFAC)

                Else
                    'Data line is keyword data

                    processEclipseArgumentLine(znam, zcomment, narg, qWWEFAC)

                    If narg > 0 Then

                        zNameRoot = zcomment(0)
                        ' getNameRoot gives the root to match and whether the entry is a pattern;
                        ' zNameRoot is then reused as getWellNames' first output.
                        getNameRoot(zNameRoot, zRoot, ioff, qStarOper)

                        For iw = 1 To nWellNames_G

                            getWellNames(iw, qStarOper, ioff, zNameRoot, zWell, qWWEFAC)

                            If zWell = zRoot Then

                                ' The active well name, not the pattern, goes into the *ON-TIME
                                ' line and is used to find the xFHF_AG record.
                                zOper = getActiveWellName(iw)
                                zcom2 = "*ON-TIME " + setWellName(zOper)

                                zEffList(0) = zcom2

                                If narg > 1 Then
                                    zData1 = zcomment(1)
                                    ' A "*" default or a missing second value becomes "1.0", which
                                    ' stores 0 in dWEFAC below.
                                    If zData1 = "*" Then zData1 = "1.0"
                                Else
                                    zData1 = "1.0"
                                End If

                                zEffList(1) = zData1
                                UpdateWellEffList(zEffList, qWWEFAC)

                                qMatchWell = False
                                ' Only the record named zOper is searched for a time entry exactly
                                ' equal to dCurrSimulTime_G; if none matches, dWEFAC is left
                                ' unchanged.
                                For nw = 1 To iFHF_G
                                    If zOper = xFHF_AG(nw - 1).zName Then
                                        For iw2 = 1 To xFHF_AG(nw - 1).iTimeRates
                                            If dCurrSimulTime_G = xFHF_AG(nw - 1).dTimeRates(0, iw2 - 1) Then
                                                ' Stores one minus the efficiency; for example, a
                                                ' factor of "0.8" gives 1.0 - 0.8 = 0.2. A value
                                                ' that CDbl cannot convert raises an error, so qOK
                                                ' stays False.
                                                xFHF_AG(nw - 1).dWEFAC(iw2 - 1) = CSng(1.0# - CDbl(zData1))
                                                qMatchWell = True
                                                Exit For
                                            End If
                                        Next iw2
                                        If qMatchWell Then Exit For
                                    End If
                                Next nw
                                ' A plain name stops at its first matching well, while a pattern
                                ' goes on to apply the factor to every matching well.
                                If Not qStarOper Then Exit For

                            End If

                        Next iw

                    End If

                    ' Every non-comment data line is flagged, including lines whose argument count
                    ' is 0.
                    FlagLineAsTransLated(i, nTrans, qWWEFAC)

                End If

            Next i

        End If

Wrapup:
        qOK = True

Finish:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWEFAC", qWWEFAC)
        Resume Finish

    End Sub

    ''' <summary>
    ''' Translates a group efficiency keyword into *ON-TIME name and value pairs using the name as
    ''' given, with no pattern matching and no xFHF_AG update.
    ''' </summary>
    Public Sub TransLateEclipseKeyGEFAC(ByRef qComments As Boolean, _
                                        ByRef iPos As Integer, _
                                        ByRef nTrans As Integer, _
                                        ByRef nTransKey As Integer, _
                                        ByRef qOK As Boolean)

        'TRANSLATION OF *GEFAC Eclipse keyword

        qOK = False

        On Error GoTo ErrorHandler

        Dim i, itrans, iend, iStart, nData, narg As Integer
        Dim qWGEFAC As Boolean
        Dim znam, zRoot, zWell, zcom2, zEff, zMsg As String
        Dim zEffList() As String
        Dim zNameRoot, zEngLine As String
        Dim zcomment() As String

        zNameRoot = ""
        zRoot = ""
        zEngLine = ""
        zWell = ""
        znam = ""
        zcom2 = ""
        zEff = ""
        zMsg = ""

        ReDim zcomment(1)

        ReDim zEffList(1)
        For i = 0 To 0
            zEffList(i) = ""
        Next i

        getEclipseKeywordLimits(iPos, iend, iStart, itrans, nData, qWGEFAC)
        FlagKeywordAsTransLated(iPos, iend, nTrans, nTransKey, qWGEFAC)

        If nData > 0 Then

            For i = iStart To itrans

                znam = zEclipse_AG(i - 1)

                If checkIfCommentLine(znam) Then
                    'Data line is a comment

                    TransLateCommentsToImex(qComments, i + 1, i, zImexRun_AG, _
                                            nImexRun_G, mImexRun_G, nTrans, qWGEFAC)

                Else
                    'Data line is keyword data

                    processEclipseArgumentLine(znam, zcomment, narg, qWGEFAC)

                    If narg > 0 Then

                        ' The group name goes straight into the *ON-TIME line; unlike the well
                        ' keyword, no active-name lookup is made.
                        zWell = zcomment(0)
                        zcom2 = "*ON-TIME " + setWellName(zWell)
                        zEffList(0) = zcom2

                        If narg > 1 Then
                            zEff = zcomment(1)
                            If zEff = "*" Then zEff = "1.0"
                            ' Values above 1 are capped and reported; for example, "1.2" becomes
                            ' "1.0", and the warning also goes to a message box unless qSilent_G
                            ' is set.
                            If CDbl(zEff) > 1.0# Then

                                zEff = "1.0"
                                zMsg = "WARNING: The Efficiency factor for the group " _
                                       + zWell + " is greater than 1.0 which has been changed to 1.0 at date " + zCurrentDate
                                If Not qSilent_G Then MsgBox(zMsg)
                                Call DataImporterDebug("DEBUG", zMsg, qWGEFAC)

                            End If
                        Else
                            zEff = "1.0"
                        End If

                        zEffList(1) = zEff
                        ' Each data row adds exactly one pair through UpdateWellEffList, in line
                        ' order.
                        UpdateWellEffList(zEffList, qWGEFAC)

                    End If

                    FlagLineAsTransLated(i, nTrans, qWGEFAC)

                End If

            Next i

        End If

Wrapup:
        qOK = True

Finish:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGEFAC", qWGEFAC)
        Resume Finish

    End Sub

    ''' <summary>
    ''' Appends a name and value pair from zWellEff(0) and zWellEff(1) to the global zWellEff_AG,
    ''' growing it by two, so entries stay in alternating name and value order.
    ''' </summary>
    Private Sub UpdateWellEffList(ByRef zWellEff() As String, _
                                  ByRef qOK As Boolean)

        qOK = False

        On Error GoTo ErrorHandler

        Dim qDebug As Boolean

        ' Both entries are appended together or not at all, so the alternating name and value
        ' order in zWellEff_AG is kept.
        If Not String.IsNullOrEmpty(zWellEff(0)) Or String.IsNullOrEmpty(zWellEff(1)) Then
            nWellEff_G = nWellEff_G + 2
            ' The array is resized on each append, and the pair fills its two last slots.
            ReDim Preserve zWellEff_AG(nWellEff_G - 1)
            zWellEff_AG(nWellEff_G - 2) = zWellEff(0)
            zWellEff_AG(nWellEff_G - 1) = zWellEff(1)
        End If

Wrapup:
        qOK = True

Finish:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", Err.Description & " in ECLipse2ImexSCHEDULE - UpdateWellEffList", qDebug)
        Resume Finish

    End Sub
End Module
