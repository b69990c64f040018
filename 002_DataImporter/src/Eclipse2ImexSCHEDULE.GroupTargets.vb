' Translates four Eclipse schedule keywords (GRUPTARG, QDRILL, GRUPTREE and GPMAINT) into IMEX
' keyword lines. Each Sub follows the same pattern: getEclipseKeywordLimits finds the keyword's
' record range in zEclipse_AG, FlagKeywordAsTransLated marks the keyword, and then each record is
' either handed to TransLateCommentsToImex as a comment or tokenized by
' processEclipseArgumentLine, translated, and marked with FlagLineAsTransLated. GRUPTARG and
' GPMAINT match each record's group against the shared group list read through getGroupNames for
' kk from 1 to nGroupNames_G. Each Sub reports through qOK, which becomes True only when the end
' is reached without a runtime error.
Imports DataImporter.s3dllext
Imports DataImporter.getEclipseData
Imports DataImporter.ECLipse2Imex

Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Emits a *GCONP header and a constraint line, or a single *GUIDEP line, for every known group
    ''' that matches the record's group. The choice depends on the quantity keyword in the second
    ''' item.
    ''' </summary>
    Sub TransLateEclipseKeyGRUPTARG(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        ' Any runtime error, including a failed string-to-Double conversion or a Substring past
        ' the end of a short token, jumps to PROC_ERR. The rest of the keyword's records are then
        ' left untranslated and qOK stays False.
        On Error GoTo PROC_ERR

        Dim GroupConstraint As Double
        Dim nLineTokens As Integer
        Dim nKeyWordRecord As Integer
        Dim nPosTokens As Integer
        Dim nTokens As Integer
        Dim iCount As Integer
        Dim iLine As Integer
        Dim nLinesProcessed As Integer
        Dim nLinesTranslated As Integer
        Dim nHierarchy As Integer
        Dim jj As Integer
        Dim kk As Integer
        Dim KeyWordStringOut As String = ""
        Dim InRecord As String = ""
        Dim KeyWordPhrase As String = ""
        Dim GroupPhrase As String = ""
        Dim EclipseKeyWord As String = ""
        Dim OptionString As String = ""
        Dim Msg As String
        Dim keyWordTokens(2) As String
        Dim UpdateTokens(2) As String
        Dim GroupConstraintToken(2) As String
        Dim qGroup As Boolean
        Dim EclipseGroup As String = ""
        Dim EclipseSubGroup As String = ""
        Dim ImexConstraint As String = ""
        Dim GroupConstraintText As String = ""
        Dim GroupConstraintType As String = ""
        Dim GuideConstraintEclipse As String = ""
        Dim DefConstraintEclipse As String = ""
        Dim ImexConstraintLHS As String = ""
        Dim qDecode As Boolean

        ' Defaults for the three record items (group, quantity, value), passed to upDateArguments
        ' below; the value default is 1.0E+20.
        GroupConstraintToken(0) = "*"
        GroupConstraintToken(1) = "*"
        GroupConstraintToken(2) = "1.0E+20"

        nLinesProcessed = 0

        ' iCount and nKeyWordRecord bound the keyword's records as one-based line numbers, and
        ' nPosTokens gates whether any records are read at all.
        getEclipseKeywordLimits(iPos, nLineTokens, iCount, nKeyWordRecord, nPosTokens, qDecode)
        FlagKeywordAsTransLated(iPos, nLineTokens, nTrans, nTransKey, qDecode)

        ' When nPosTokens is zero the loop is skipped, but qOK still ends True.
        If (nPosTokens > 0) Then
            For iLine = iCount To nKeyWordRecord
                ' zEclipse_AG is zero-based while iLine is one-based, hence the minus one.
                KeyWordPhrase = zEclipse_AG(iLine - 1)

                If (checkIfCommentLine(KeyWordPhrase)) Then
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDecode)
                Else

                    processEclipseArgumentLine(KeyWordPhrase, keyWordTokens, nTokens, qDecode)
                    If (nTokens > 0) Then
                        'Update GroupLists
                        Call upDateArguments(keyWordTokens, nTokens, GroupConstraintToken, 3, UpdateTokens, qDecode)
                        ' After upDateArguments, UpdateTokens slot 0 holds the group name, slot 1
                        ' the quantity keyword and slot 2 the target value.
                        GroupPhrase = UpdateTokens(0)
                        ' getNameRoot yields the name to compare against each known group, plus
                        ' qGroup, which decides below whether the scan stops after the first
                        ' match.
                        getNameRoot(GroupPhrase, EclipseGroup, jj, qGroup)

                        For kk = 1 To nGroupNames_G

                            getGroupNames(kk, qGroup, jj, GroupPhrase, EclipseSubGroup, qDecode)

                            ' Only groups whose name from getGroupNames equals the root produce
                            ' output. If none match, the record produces nothing but is still
                            ' flagged as translated.
                            If EclipseSubGroup = EclipseGroup Then
                                ' Example: "ORAT" gives OptionString "OR" and EclipseKeyWord
                                ' "ORA". A quantity token shorter than three characters makes
                                ' Substring raise an error, which ends the keyword at PROC_ERR.
                                OptionString = UpdateTokens(1).Substring(0, 2).Trim
                                EclipseKeyWord = UpdateTokens(1).Substring(0, 3).Trim

                                GroupConstraintText = UpdateTokens(2)
                                ' The tests run in this order and the first match wins, so any
                                ' token with O in its first two characters becomes *STO before the
                                ' WR, GR and L tests are tried. "WRAT" reaches the second test
                                ' because "WR" has no O.
                                If InStr(1, OptionString, "O") > 0 Then
                                    ImexConstraint = "*STO "
                                    ' The assignment converts the text to Double implicitly; the
                                    ' 1.0E+20 default converts directly. convertValue then
                                    ' rescales it using the STO category and the unit system in
                                    ' zUnits_G.
                                    GroupConstraint = GroupConstraintText
                                    GroupConstraint = convertValue("STO", "", zUnits_G, GroupConstraint)
                                    GroupConstraintText = GroupConstraint.ToString
                                Else
                                    If InStr(1, EclipseKeyWord, "WR") > 0 Then
                                        ImexConstraint = "*STW "
                                        GroupConstraint = GroupConstraintText
                                        GroupConstraint = convertValue("STO", "", zUnits_G, GroupConstraint)
                                        GroupConstraintText = GroupConstraint.ToString
                                    Else
                                        If InStr(1, EclipseKeyWord, "GR") > 0 Then
                                            ImexConstraint = "*STG "
                                            GroupConstraint = GroupConstraintText
                                            ' Gas rates use the GRAT conversion category; the oil,
                                            ' water and liquid branches all use STO.
                                            GroupConstraint = convertValue("GRAT", "", zUnits_G, GroupConstraint)
                                            GroupConstraintText = GroupConstraint.ToString
                                        Else
                                            If InStr(1, OptionString, "L") > 0 Then
                                                ImexConstraint = "*STL "
                                                GroupConstraint = GroupConstraintText
                                                GroupConstraint = convertValue("STO", "", zUnits_G, GroupConstraint)
                                                GroupConstraintText = GroupConstraint.ToString
                                            Else
                                                ' Keywords starting WG or RE, and options containing
                                                ' C or P, leave ImexConstraint empty, so nothing is
                                                ' written for them.
                                                If InStr(1, EclipseKeyWord, "WG") > 0 Then 'Unchecked
                                                    ImexConstraint = ""
                                                Else
                                                    If InStr(1, EclipseKeyWord, "RE") > 0 Then 'Unchecked
                                                        ImexConstraint = ""
                                                    Else
                                                        If InStr(1, OptionString, "C") > 0 Then 'Unchecked
                                                            ImexConstraint = ""
                                                        Else
                                                            If InStr(1, OptionString, "P") > 0 Then 'Unchecked
                                                                ImexConstraint = ""
                                                            Else
                                                                ' GU marks guide-rate control; the phase then comes
                                                                ' from the per-group guide array in the GUIDE branch
                                                                ' below, not from this token.
                                                                If InStr(1, EclipseKeyWord, "GU") > 0 Then
                                                                    ImexConstraint = "GUIDE"
                                                                Else
                                                                    ImexConstraint = ""
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' An empty ImexConstraint skips output for this group entirely,
                                ' yet the scan may still stop at the Exit For below.
                                If (Not String.IsNullOrEmpty(ImexConstraint)) Then
                                    If (ImexConstraint <> "GUIDE") Then

                                        ' setWellName formats the group name for the header line
                                        ' that the constraint line follows.
                                        ImexConstraintLHS = "*GCONP " & setWellName(GroupPhrase)
                                        Call TransLateTokenToImex(0, 0, 0, ImexConstraintLHS, InRecord, nLinesProcessed, KeyWordStringOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nLinesTranslated, nHierarchy, qDecode)
                                        ' zGroupConsTyp_AG is zero-based and indexed in step with
                                        ' the group numbering kk.
                                        GroupConstraintType = zGroupConsTyp_AG(kk - 1)
                                        DefConstraintEclipse = " *CONT"
                                        ' ImexConstraint carries a trailing space, so the line is
                                        ' type, a blank, the constraint, two blanks, the value and
                                        ' " *CONT". For example, "*STW " with a value of 500 that
                                        ' conversion leaves unchanged gives "<type> *STW  500
                                        ' *CONT".
                                        ImexConstraintLHS = GroupConstraintType & " " & ImexConstraint & " " & GroupConstraintText & DefConstraintEclipse
                                        Call TransLateTokenToImex(0, 0, 0, ImexConstraintLHS, InRecord, nLinesProcessed, KeyWordStringOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nLinesTranslated, nHierarchy, qDecode)
                                    Else
                                        ' Group Guidance
                                        GuideConstraintEclipse = zGroupConsGde_AG(kk - 1)
                                        ' The guide phase uses other tests than the main branch:
                                        ' "OI" is matched in the first three characters, then W, G
                                        ' and L in the first two. Again the first match wins.
                                        OptionString = GuideConstraintEclipse.Substring(0, 2).Trim
                                        EclipseKeyWord = GuideConstraintEclipse.Substring(0, 3).Trim
                                        If InStr(1, EclipseKeyWord, "OI") > 0 Then
                                            ImexConstraint = "*STO "
                                            ' GroupConstraintText still holds the raw
                                            ' UpdateTokens(2) text here, because the GU path did
                                            ' no conversion above.
                                            GroupConstraint = GroupConstraintText
                                            GroupConstraint = convertValue("STO", "", zUnits_G, GroupConstraint)
                                            GroupConstraintText = GroupConstraint.ToString

                                        Else
                                            If InStr(1, OptionString, "W") > 0 Then
                                                ImexConstraint = "*STW "
                                                GroupConstraint = GroupConstraintText
                                                GroupConstraint = convertValue("STO", "", zUnits_G, GroupConstraint)
                                                GroupConstraintText = GroupConstraint.ToString

                                            Else
                                                If InStr(1, OptionString, "G") > 0 Then
                                                    ImexConstraint = "*STG "
                                                    GroupConstraint = GroupConstraintText
                                                    GroupConstraint = convertValue("GRAT", "", zUnits_G, GroupConstraint)
                                                    GroupConstraintText = GroupConstraint.ToString
                                                Else
                                                    If InStr(1, OptionString, "L") > 0 Then
                                                        ImexConstraint = "*STL "
                                                        GroupConstraint = GroupConstraintText
                                                        GroupConstraint = convertValue("STO", "", zUnits_G, GroupConstraint)
                                                        GroupConstraintText = GroupConstraint.ToString
                                                    Else
                                                        ' Guide phases with R, I, P or F, and any other
                                                        ' phase, leave ImexConstraint empty, so no *GUIDEP
                                                        ' line is written.
                                                        If InStr(1, OptionString, "R") > 0 Then
                                                            ImexConstraint = ""
                                                        Else
                                                            If InStr(1, OptionString, "I") > 0 Then
                                                                ImexConstraint = ""
                                                            Else
                                                                If InStr(1, OptionString, "P") > 0 Then
                                                                    ImexConstraint = ""
                                                                Else
                                                                    If InStr(1, OptionString, "F") > 0 Then
                                                                        ImexConstraint = ""
                                                                    Else
                                                                        ImexConstraint = ""
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        If (Not String.IsNullOrEmpty(ImexConstraint)) Then
                                            ' One line holds the constraint, the group name and
                                            ' the converted value, e.g. "*GUIDEP *STO  <group>
                                            ' <value>".
                                            Call TransLateTokenToImex(0, 0, 0, "*GUIDEP " & ImexConstraint & " " & setWellName(GroupPhrase) & " " & GroupConstraintText, InRecord, nLinesProcessed, KeyWordStringOut, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nLinesTranslated, nHierarchy, qDecode)
                                        End If
                                    End If
                                End If
                                ' When qGroup is False only the first matching group is processed;
                                ' otherwise every later match in the list is translated too.
                                If Not qGroup Then Exit For
                            End If
                        Next kk
                    End If
                    ' flag this as translated
                    FlagLineAsTransLated(iLine, nTrans, qDecode)
                End If
            Next iLine
        End If

        ' Reached only when no error occurred; PROC_EXIT is shared with the error path.
        qOK = True
PROC_EXIT:
        Exit Sub

' The error text names this Sub and goes to DataImporterDebug. Resume then leaves through
' PROC_EXIT with qOK still False.
PROC_ERR:
        Dim Source = "DEBUG"
        Msg = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGRUPTARG"
        Call DataImporterDebug(Source, Msg, qDecode)

        Resume PROC_EXIT
    End Sub
    ''' <summary>
    ''' Emits one *DRILLQ line for every well name on each record, queueing the wells for drilling.
    ''' </summary>
    Sub TransLateEclipseKeyQDRILL(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo PROC_ERR

        Dim nLineTokens As Integer
        Dim nKeyWordRecord As Integer
        Dim nPosTokens As Integer
        Dim iCount As Integer
        Dim iLine As Integer
        Dim nLinesProcessed As Integer
        Dim nLinesTranslated As Integer
        Dim nLevels As Integer
        Dim nHierarchy As Integer
        Dim jj As Integer
        Dim KeyWordString As String = ""
        Dim InRecord As String = ""
        Dim OutRecord As String = ""
        Dim KeyWord As String = ""
        Dim Tokens(49) As String
        Dim WellInString As String = ""
        Dim qDecode As Boolean

        nLinesProcessed = 0

        getEclipseKeywordLimits(iPos, nLineTokens, iCount, nKeyWordRecord, nPosTokens, qDecode)
        FlagKeywordAsTransLated(iPos, nLineTokens, nTrans, nTransKey, qDecode)

        If (nPosTokens > 0) Then
            For iLine = iCount To nKeyWordRecord

                KeyWord = zEclipse_AG(iLine - 1)

                If (checkIfCommentLine(KeyWord)) Then
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDecode)
                Else
                    ' nHierarchy receives the token count here, not a hierarchy depth. Tokens has
                    ' room for 50 names.
                    Call processEclipseArgumentLine(KeyWord, Tokens, nHierarchy, qDecode)

                    ' A non-comment record with no tokens writes nothing, but it is still flagged
                    ' as translated.
                    If (nHierarchy > 0) Then
                        For jj = 1 To nHierarchy
                            ' The name comes from the record's token at position jj, so the
                            ' wells are queued in the order the record lists them.
                            WellInString = Tokens(jj - 1)

                            ' For example, a record listing three wells produces three separate
                            ' *DRILLQ lines.
                            KeyWordString = "*DRILLQ " & setWellName(WellInString)
                            Call TransLateTokenToImex(0, 0, 0, KeyWordString, InRecord, nLinesProcessed, OutRecord, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nLinesTranslated, nLevels, qDecode)
                        Next jj
                    End If
                    FlagLineAsTransLated(iLine, nTrans, qDecode)
                End If
            Next iLine
        End If

        qOK = True
PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim Source = "DEBUG"
        Dim Msg = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyQDRILL"
        Call DataImporterDebug(Source, Msg, qDecode)
        Resume PROC_EXIT
    End Sub
    ''' <summary>
    ''' Builds the IMEX group tree: each record's first token is the child group and its optional
    ''' second token is the parent.
    ''' </summary>
    Sub TransLateEclipseKeyGRUPTREE(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo PROC_ERR

        Dim nLineTokens As Integer
        Dim nKeyWordRecord As Integer
        Dim nPosTokens As Integer
        Dim iCount As Integer
        Dim iLine As Integer
        Dim nLinesProcessed As Integer
        Dim nLinesTranslated As Integer
        Dim nLevels As Integer
        Dim nHierarchy As Integer

        Dim Comments As String = ""
        Dim KeyWord As String = ""
        Dim Name As String = ""
        Dim Parent As String = ""
        Dim KeyWordOutString As String = ""
        Dim OneLine As String = ""
        Dim qDecode As Boolean

        Dim Tokens(2) As String
        nLinesProcessed = 0

        getEclipseKeywordLimits(iPos, nLineTokens, iCount, nKeyWordRecord, nPosTokens, qDecode)
        FlagKeywordAsTransLated(iPos, nLineTokens, nTrans, nTransKey, qDecode)

        If (nPosTokens > 0) Then
            For iLine = iCount To nKeyWordRecord

                KeyWord = zEclipse_AG(iLine - 1)


                If (checkIfCommentLine(KeyWord)) Then
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDecode)
                Else
                    ' nHierarchy receives the token count; Tokens holds up to three items.
                    Call processEclipseArgumentLine(KeyWord, Tokens, nHierarchy, qDecode)

                    If (nHierarchy > 0) Then
                        Name = Tokens(0)
                        ' The parent defaults to FIELD when only one token is present or when the
                        ' second is empty. "'G1' /" attaches G1 to FIELD, while "'G1' 'PLAT' /"
                        ' attaches it to PLAT.
                        If (nHierarchy < 2) Then
                            Parent = "FIELD"
                        Else
                            If String.IsNullOrEmpty(Tokens(1)) Then
                                Parent = "FIELD"
                            Else
                                Parent = Tokens(1)
                            End If
                        End If

                        ' The group list is updated before the line is emitted. UpdateGroupNames
                        ' receives only the parent, not the child Name.
                        Call UpdateGroupList(Name, Parent)
                        Call UpdateGroupNames(Parent)
                        ' Both names pass through setWellName so they are formatted the same way
                        ' as in other emitted keywords.
                        OneLine = "*GROUP " & setWellName(Name) & " *ATTACHTO " & setWellName(Parent)
                        checkWellGroupDefinition(Name)
                        Call TransLateTokenToImex(0, 0, 0, OneLine, KeyWordOutString, nLinesProcessed, Comments, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nLinesTranslated, nLevels, qDecode)
                    End If
                    FlagLineAsTransLated(iLine, nTrans, qDecode)
                End If
            Next iLine
        End If

        qOK = True
PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim Source = "DEBUG"
        Dim Msg = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGRUPTREE"
        Call DataImporterDebug(Source, Msg, qDecode)
        Resume PROC_EXIT
    End Sub
    Sub TransLateEclipseKeyGPMAINT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo PROC_ERR

        Dim GroupConstraint As Double
        Dim nLineTokens As Integer
        Dim nKeyWordRecord As Integer
        Dim nPosTokens As Integer
        Dim nTokens As Integer
        Dim iCount As Integer
        Dim iLine As Integer
        Dim jj As Integer
        Dim kk As Integer
        Dim OneLine As String = ""
        Dim KeyWordPhrase As String = ""
        Dim GroupPhrase As String = ""
        Dim Msg As String = ""
        Dim keyWordTokens(6) As String
        Dim ImexConstraint As String = ""
        Dim UpdateTokens(6) As String
        Dim TargetSector As String = ""
        Dim MaxPressureLimitCon As String = ""
        Dim EclipseGroup As String = ""
        Dim EclipseSubGroup As String = ""
        ' Buffer for the deferred output lines; RecordLimit below is set to its size of 100, and
        ' nDef counts the filled entries.
        Dim eclGroupNames(99) As String
        Dim qGroup As Boolean

        Dim GroupConstraintToken(6) As String
        Dim nDef As Integer
        Dim RecordLimit As Integer
        Dim qDecode As Boolean

        nDef = 0
        RecordLimit = 100
        ' Defaults for the seven record items. Slot 1 is read as the injection phase, slot 2 as
        ' the sector and slot 4 as the pressure target.
        GroupConstraintToken(0) = "*"
        GroupConstraintToken(1) = "*"
        GroupConstraintToken(2) = "*"
        GroupConstraintToken(3) = "*"
        GroupConstraintToken(4) = "*"
        GroupConstraintToken(5) = "*"
        GroupConstraintToken(6) = "*"

        getEclipseKeywordLimits(iPos, nLineTokens, iCount, nKeyWordRecord, nPosTokens, qDecode)
        FlagKeywordAsTransLated(iPos, nLineTokens, nTrans, nTransKey, qDecode)

        If (nPosTokens > 0) Then
            For iLine = iCount To nKeyWordRecord

                KeyWordPhrase = zEclipse_AG(iLine - 1)

                If (checkIfCommentLine(KeyWordPhrase)) Then
                    TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDecode)
                Else

                    processEclipseArgumentLine(KeyWordPhrase, keyWordTokens, nTokens, qDecode)

                    If (nTokens > 0) Then
                        'Update GroupLists
                        Call upDateArguments(keyWordTokens, nTokens, GroupConstraintToken, 7, UpdateTokens, qDecode)

                        ' The group match below works the same way as in GRUPTARG: the root from
                        ' getNameRoot is compared with each name from getGroupNames.
                        GroupPhrase = UpdateTokens(0)
                        getNameRoot(GroupPhrase, EclipseGroup, jj, qGroup)

                        For kk = 1 To nGroupNames_G

                            getGroupNames(kk, qGroup, jj, GroupPhrase, EclipseSubGroup, qDecode)

                            If EclipseSubGroup = EclipseGroup Then

                                ' The comparison is exact, so only the upper-case tokens WINJ and
                                ' GINJ are supported.
                                If UpdateTokens(1) = "WINJ" Then
                                    ImexConstraint = " *Water"
                                Else
                                    If UpdateTokens(1) = "GINJ" Then
                                        ImexConstraint = " *GAS"
                                    Else
                                        ImexConstraint = ""
                                        ' Because Exit For sits inside the emission block, an
                                        ' unsupported option never stops the scan. The warning is
                                        ' therefore shown and logged once for each matching group,
                                        ' and the MsgBox is suppressed when qSilent_G is set.
                                        Msg = "Warning: " & UpdateTokens(1) & " option is not supported in the ECL keyword GPMAINT conversion."
                                        If Not qSilent_G Then MsgBox(Msg)
                                        Call DataImporterDebug("DEBUG", Msg, qDecode)
                                    End If
                                End If

                                ' The sector item is wrapped in quotes with a prefix; for example
                                ' "3" gives 'SECTOR 3'.
                                TargetSector = "'SECTOR " & UpdateTokens(2) & "'"

                                ' Conversion runs before the phase check. If slot 4 still holds
                                ' the "*" default text, the conversion to Double raises an error
                                ' and control goes to PROC_ERR.
                                GroupConstraint = UpdateTokens(4)
                                ' The pressure is rescaled with the PRES category for the unit
                                ' system in zUnits_G.
                                GroupConstraint = convertValue("PRES", "", zUnits_G, GroupConstraint)

                                MaxPressureLimitCon = GroupConstraint.ToString

                                ' Four buffered lines per matching group, in the order *GCONI,
                                ' *PMAINT, *PMSECT and *PMTARG; the last two are indented.
                                If Not String.IsNullOrEmpty(ImexConstraint) Then
                                    OneLine = "*GCONI " & setWellName(GroupPhrase)
                                    Call recordItem(OneLine, eclGroupNames, nDef, RecordLimit, qDecode)
                                    OneLine = "*PMAINT " & ImexConstraint
                                    Call recordItem(OneLine, eclGroupNames, nDef, RecordLimit, qDecode)
                                    OneLine = "    *PMSECT " & TargetSector
                                    Call recordItem(OneLine, eclGroupNames, nDef, RecordLimit, qDecode)
                                    OneLine = "    *PMTARG " & MaxPressureLimitCon
                                    Call recordItem(OneLine, eclGroupNames, nDef, RecordLimit, qDecode)

                                    ' Without qGroup the scan stops after the first group that
                                    ' produced lines.
                                    If Not qGroup Then Exit For

                                End If
                            End If
                        Next kk
                    End If
                    ' flag this as translated
                    FlagLineAsTransLated(iLine, nTrans, qDecode)
                End If
            Next iLine
        End If

        ' Output is deferred: checkGroups runs first, and then buffer entries 1 to nDef are
        ' translated. An error anywhere earlier skips this step, so none of the buffered lines are
        ' written.
        If nDef > 0 Then
            Call checkGroups(qDecode)
            Call TransLateLines(eclGroupNames, 1, nDef, 7, qDecode)
        End If

        ' qOK is set only after the deferred lines have been written.
        qOK = True
PROC_EXIT:
        Exit Sub

' The error is logged with this Sub's name, and control leaves through PROC_EXIT with qOK False.
PROC_ERR:
        Dim Source = "DEBUG"
        Msg = ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGPMAINT"
        Call DataImporterDebug(Source, Msg, qDecode)

        Resume PROC_EXIT
    End Sub

End Module
