' Keeps the importer's shared tables of groups, group limits, child-to-parent links and per-well
' data in step, and writes the IMEX lines that some changes need. Group routines search the first
' nGroupNames_G or nWellGroupList_G entries by exact name, and the first match wins. Well routines
' resolve a name with WellNameRoot, then walk every well index through getWellNames and act on
' each index whose returned name matches; the two routines that test the WellNameRoot result stop
' after the first match when it is False. Type changes and WAG setup emit lines through
' InsertLines and refresh operate, monitor or perforation output. Each routine traps errors, logs
' them through DataImporterDebug and returns without rethrowing.
Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Finds zGroup by exact match among the first nGroupNames_G names and stores zType and zValue
    ''' at the same index in the two limit arrays. An unknown group is silently ignored, and with
    ''' duplicate names only the first entry is updated.
    ''' </summary>
    Public Sub UpdateGroupConstraints(ByRef zGroup As String, ByRef zType As String, ByRef zValue As String)
        'zGroupNames_AG(), nGroupNames_G     - group names
        'zGroupConsTyp_AG(), zGroupConsGde_AG - group limits
        On Error GoTo Err_Section

        Dim n, nn, nnn As Integer
        Dim qOK As Boolean
        Dim zG As String = ""

        nn = 0
        nnn = nGroupNames_G
        If nnn > 0 Then
            For n = 1 To nnn
                zG = zGroupNames_AG(n - 1)
                If zG = zGroup Then
                    nn = n
                    Exit For
                End If
            Next
        End If

        ' nn holds the 1-based position of the match, so zero means not found and nn - 1 is the
        ' array index.
        If nn <> 0 Then
            zGroupConsTyp_AG(nn - 1) = zType
            zGroupConsGde_AG(nn - 1) = zValue
        End If


Exit_Tag:
        Exit Sub

Err_Section:
        ' qOK here is only a local flag handed to the logger, so the caller is not told of the
        ' failure.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpDateGroupConstraits", qOK)
        Resume Exit_Tag


    End Sub
    ''' <summary>
    ''' Records zChild's parent: an existing child entry has its parent overwritten, otherwise a new
    ''' pair is appended. Row 0 of zWellGroupList_AG holds children and row 1 parents, one pair per
    ''' column.
    ''' </summary>
    Public Sub UpdateGroupList(ByRef zChild As String, ByRef zParent As String)
        'mWellGroupList_G, zWellGroupList_AG(,)
        'mWellGroupList_G is No. of lists allocated
        'nWellGroupList_G is the  number of lists used
        On Error GoTo Err_Section

        Dim n, nn, nnn As Integer
        Dim qOK As Boolean
        Dim zG As String = ""

        nn = 0
        nnn = nWellGroupList_G
        If nnn > 0 Then
            For n = 1 To nnn
                zG = zWellGroupList_AG(0, n - 1)
                If zChild = zG Then
                    zWellGroupList_AG(1, n - 1) = zParent
                    nn = n
                    Exit For
                End If
            Next
        End If

        If nn = 0 Then
            nnn = nnn + 1
            ' Capacity grows to nine beyond the new count: with 10 slots allocated and 10 used,
            ' adding an eleventh sets mWellGroupList_G to 20. ReDim Preserve can only resize the
            ' last dimension, which is why pairs run along the second index.
            If nnn > mWellGroupList_G Then
                mWellGroupList_G = nnn + 9
                ReDim Preserve zWellGroupList_AG(1, 0 To mWellGroupList_G - 1)
            End If
            zWellGroupList_AG(0, nnn - 1) = zChild
            zWellGroupList_AG(1, nnn - 1) = zParent
            nWellGroupList_G = nnn
        End If

Exit_Tag:
        Exit Sub

Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - updateGroupList", qOK)
        Resume Exit_Tag


    End Sub
    ''' <summary>
    ''' Builds the separator text for each well matching zWell from every zSeparator_AG row named
    ''' zSeparatorName, storing the active well name in row 0 and the text in row 1 of
    ''' zSeparatorWell_AG. qOK becomes True only when the search ends without error.
    ''' </summary>
    Private Sub UpdateWellSeparator(ByRef zWell As String, ByRef zSeparatorName As String, ByRef qOK As Boolean)
        'zWell is 8 char string
        On Error GoTo Err_Section

        Dim m, k, n, nn, nnn, o As Integer
        Dim qDef, qF As Boolean
        Dim zG As String = ""
        Dim zWell_act, zSepName, zSepGroup, zSepStage, zTemp, zPres, zLiqOut, zGasOut, zKval, zPlantMult, zEOS As String
        Dim zN As String = ""
        zSepName = "" : zSepGroup = ""
        zSepStage = "" : zTemp = ""
        zPres = "" : zLiqOut = "" : zGasOut = "" : zKval = "" : zPlantMult = "" : zEOS = ""

        ' WellNameRoot yields the name to compare and m, which getWellNames needs to return the
        ' compared name zN for each well index.
        qDef = WellNameRoot(zWell, zWell_act, m)
        For n = 1 To nWellNames_G
            Call getWellNames(n, qDef, m, zG, zN, qF)
            If zN = zWell_act Then
                zG = getActiveWellName(n)
                zSeparatorWell_AG(0, n - 1) = zG
                ' Stage rows must come in order: a stage 1 row starts a fresh *WELSEP string
                ' numbered by the well index and later stages append to it, so a later stage met
                ' before stage 1 is overwritten.
                For nn = 1 To nSeparator
                    zSepName = zSeparator_AG(IS_SEPNAME_CG - 1, nn - 1) 'Index is 1 biased
                    If zSepName = zSeparatorName Then
                        zSepGroup = zSeparator_AG(IS_SEPGROUP_CG - 1, nn - 1)
                        zSepStage = zSeparator_AG(IS_STAGE_CG - 1, nn - 1)
                        zTemp = zSeparator_AG(IS_SEPTEMP_CG - 1, nn - 1)
                        zPres = zSeparator_AG(IS_SEPPRES_CG - 1, nn - 1)
                        ' Only the pressure is converted from the unit system in zUnits_G;
                        ' temperature and the other fields are written as stored.
                        zPres = CStr(convertValue("PRES", "", zUnits_G, zPres))
                        zLiqOut = zSeparator_AG(IS_LIQOUT_CG - 1, nn - 1) 'Index is 1 biased
                        zGasOut = zSeparator_AG(IS_GASOUT_CG - 1, nn - 1) 'Index is 1 biased
                        zKval = zSeparator_AG(IS_KVAL_CG - 1, nn - 1) 'Index is 1 biased
                        zPlantMult = zSeparator_AG(IS_GASPLANT_CG - 1, nn - 1) 'Index is 1 biased
                        zEOS = zSeparator_AG(IS_EOS_CG - 1, nn - 1) 'Index is 1 biased
                        ' A plant multiplier of zero selects the EOS stage form, any other value a
                        ' *PLANT stage. An empty or non-numeric field makes Int raise, which ends
                        ' the routine through the handler with qOK left as it was.
                        If Int(zPlantMult) = 0 Then
                            If Int(zSepStage) = 1 Then
                                zSeparatorWell_AG(1, n - 1) = "*WELSEP " & n.ToString & " *STAGES  *EOS " & zEOS & " " & zPres & " " & zTemp & " *LIQUID-TO " & zLiqOut & Environment.NewLine & "                                  *VAPOR-TO " & zGasOut
                            Else
                                zSeparatorWell_AG(1, n - 1) = zSeparatorWell_AG(1, n - 1) & Environment.NewLine & "                    *EOS " & zEOS & " " & zPres & " " & zTemp & " *LIQUID-TO " & zLiqOut & Environment.NewLine & "                                  *VAPOR-TO " & zGasOut
                            End If
                        Else
                            If Int(zSepStage) = 1 Then
                                zSeparatorWell_AG(1, n - 1) = "*WELSEP " & n.ToString & " *STAGES  *PLANT " & zPlantMult & " *LIQUID-TO " & zLiqOut & Environment.NewLine & "                                  *VAPOR-TO " & zGasOut
                            Else
                                zSeparatorWell_AG(1, n - 1) = zSeparatorWell_AG(1, n - 1) & Environment.NewLine & "                   *PLANT " & zPlantMult & " *LIQUID-TO " & zLiqOut & Environment.NewLine & "                                  *VAPOR-TO " & zGasOut
                            End If
                        End If
                    End If
                Next
                ' When WellNameRoot returned False, only the first matching well is updated.
                If Not qDef Then
                    Exit For
                End If
            End If
        Next

        qOK = True

Exit_Tag:
        Exit Sub

Err_Section:
        ' The error is logged through the local qF, so the caller's qOK stays unchanged.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateWellSeparator", qF)
        Resume Exit_Tag

    End Sub
    ''' <summary>
    ''' Returns the parent stored by UpdateGroupList for zChild, or an empty string when the child
    ''' is absent or an error occurs.
    ''' </summary>
    Public Function getParentGroup(ByRef zChild As String) As String
        On Error GoTo Err_Section

        Dim n As Integer
        Dim zParent As String = ""
        Dim qOK As Boolean

        zParent = ""
        For n = 1 To nWellGroupList_G
            If zChild = zWellGroupList_AG(0, n - 1) Then
                zParent = zWellGroupList_AG(1, n - 1)
                Exit For
            End If
        Next

        getParentGroup = zParent

Exit_Tag:
        Exit Function

Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - getParentGroup", qOK)
        Resume Exit_Tag

    End Function
    ''' <summary>
    ''' Sets or changes the type of each well matching zWell and returns True when a first type is
    ''' stored or a replacement well is created. An empty zType returns False at once. Slot 24 of
    ''' vWellData_AG holds the current type, slot 21 the replacement well name and slot 23 its type.
    ''' </summary>
    Public Function UpdateWellTypes(ByRef zWell As String, ByRef zType As String) As Boolean
        'zWell is 8 char string
        On Error GoTo Err_Section

        Dim m, n, nn, nnn, o As Integer
        Dim qDef, qF As Boolean

        Dim zG As String = ""
        Dim zN As String = ""

        Dim zD(9), zDEF_data As String
        UpdateWellTypes = False
        nnn = nWellNames_G
        If String.IsNullOrEmpty(zType) Then nnn = 0
        If nnn > 0 Then
            Dim zWell_act, zTypOld, zType_shrt, zNewWell As String

            zTypOld = "" : zType_shrt = "" : zNewWell = "" : zDEF_data = "" : zWell_act = ""
            qDef = WellNameRoot(zWell, zWell_act, m)
            For n = 1 To nnn
                Call getWellNames(n, qDef, m, zG, zN, qF)
                If zN = zWell_act Then
                    ' A well with no type in slot 1 just takes zType as both its first and current
                    ' type; no IMEX lines are written.
                    If String.IsNullOrEmpty(CStr(vWellData_AG(1, n - 1))) Then
                        vWellData_AG(1, n - 1) = zType
                        vWellData_AG(24, n - 1) = zType
                        If Not UpdateWellTypes Then UpdateWellTypes = True
                    Else
                        ' Only the first three characters, trimmed, are compared. Types that share
                        ' a prefix count as the same and trigger nothing. zType needs at least
                        ' three characters, or Substring raises an error.
                        zTypOld = Left(CStr(vWellData_AG(24, n - 1)), 3).Trim
                        zType_shrt = zType.Substring(0, 3).Trim
                        If zTypOld <> zType_shrt Then
                            '******* changing type - Eclipse default is to renew the well so duplicate
                            zNewWell = ""
                            o = 0
                            ' With no replacement name yet, a new well is named from the active
                            ' name plus _pd for exactly PROD or _ij for any other type, attached
                            ' to the parent in slot 5, given the cross-flow model flagged in slot
                            ' 11, and the old well is shut in. For example, active name P1
                            ' changing to WINJ gives P1_ij.
                            If String.IsNullOrEmpty(CStr(vWellData_AG(21, n - 1))) Then
                                'if WALIAS not used - just use active wellname
                                If zType = "PROD" Then
                                    zNewWell = zG & "_pd"
                                Else
                                    zNewWell = zG & "_ij"
                                End If
                                vWellData_AG(21, n - 1) = zNewWell
                                vWellData_AG(23, n - 1) = zType
                                If Not UpdateWellTypes Then UpdateWellTypes = True
                                Call OutputOperateList(qF)
                                o = o + 1
                                zD(o - 1) = "** WARNING  - Cannot change well type in IMEX  - WARNING **"
                                o = o + 1
                                zD(o - 1) = "** Well " & zG & " will be closed and mapped onto new well " & zNewWell

                                o = o + 1
                                zDEF_data = "*WELL " & setWellName(zNewWell)
                                zD(o - 1) = zDEF_data & " *ATTACHTO " & setWellName(vWellData_AG(5, n - 1))
                                zDEF_data = "*XFLOW-MODEL " & setWellName(zNewWell)
                                If CBool(vWellData_AG(11, n - 1)) Then
                                    zDEF_data = zDEF_data & " *FULLY-MIXED"
                                Else
                                    zDEF_data = zDEF_data & " *ZERO-FLOW"
                                End If
                                o = o + 1
                                zD(o - 1) = zDEF_data

                                o = o + 1
                                zD(o - 1) = "*SHUTIN " & setWellName(zG)
                            Else
                                'if WALIAS is used any old wells are already closed
                                zG = getActiveWellName(n)
                                ' When a replacement name already exists, the active well is only
                                ' shut in, and the function result is not set to True on this
                                ' path.
                                o = o + 1
                                zD(o - 1) = "*SHUTIN " & setWellName(zG)
                            End If

                            ' o counts the filled lines of zD: five on the new-well path, one
                            ' otherwise, well within its ten slots.
                            Call InsertLines(zD, o, 7, qF)
                            Call ResetOperateList(zWell, qF, n)
                            Call ResetMonitorList(zWell, qF, n)
                            ' Storing zType last means a repeated call with the same
                            ' three-character prefix makes no further change.
                            vWellData_AG(24, n - 1) = zType
                        End If
                    End If
                    If Not qDef Then Exit For
                End If
            Next
        End If
        ' Because the function name holds the result, the error path also returns whatever was set
        ' before the failure.
        Return UpdateWellTypes

Exit_Tag:
        Exit Function

Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpDateWellTypes", qF)
        Resume Exit_Tag

    End Function
    ''' <summary>
    ''' Replaces each matching well with a water-alternating-gas pair: pass b = 1 defines gas
    ''' injector &lt;root&gt;_G and pass b = 2 water injector &lt;root&gt;_W, both attached to group
    ''' &lt;root&gt;_Grp, which is created under FIELD on the first pass. The well loop does not
    ''' stop at the first match.
    ''' </summary>
    Public Sub UpdateWellWAG(ByRef zWell As String, ByRef zMode_W As String, ByRef zMode_G As String, ByRef zVFP_W As String, ByRef zVFP_G As String)
        'Insert WAG into model
        'modify the original well as a group
        'add 2 wells attacheted to the group
        ' GRUPNAME_G, GRUPNAME_W is added to original well name
        On Error GoTo Err_Section

        Dim qDef, qOK As Boolean
        Dim zN_Grp As String = ""
        Dim b, i, k, kk, m, n, nnn, o As Integer
        Dim qF As Boolean
        Dim zM As String = ""
        Dim zModeNow As String = ""
        Dim zCmd As String = ""
        Dim zWell_Frst, zWell_Scnd, zWell_act, zDEF_data, zNewWell, zTypNew As String
        Dim zTracer As String = ""
        Dim zDepth As String = ""
        Dim zD(10), zVfpTab As String
        Dim dDat As Double

        zVfpTab = "" : zDEF_data = ""
        zWell_Frst = "" : zWell_Scnd = "" : zWell_act = "" : zNewWell = "" : zTypNew = ""

        nnn = nWellNames_G
        If nnn > 0 Then
            qDef = WellNameRoot(zWell, zWell_act, o)
            For n = 1 To nnn
                Call getWellNames(n, qDef, o, zWell_Frst, zWell_Scnd, qF)
                If zWell_act = zWell_Scnd Then

                    For b = 1 To 2
                        '*****************************
                        zNewWell = ""
                        'if WALIAS is used any old wells are already closed
                        i = 0
                        'GRUPNAME_G defined via  GROUP *WAG
                        zN_Grp = zWell_Frst & "_Grp"
                        If b = 1 Then
                            zNewWell = zWell_Frst & "_G"
                            zTypNew = "INJG"
                        Else
                            zNewWell = zWell_Frst & "_W"
                            zTypNew = "INJW"
                        End If
                        ' These slots are overwritten on each pass, so after both passes they hold
                        ' the water well name and INJW.
                        vWellData_AG(21, n - 1) = zNewWell
                        vWellData_AG(23, n - 1) = zTypNew
                        '** Set up group
                        If b = 1 Then
                            '** set only for first time
                            i = i + 1
                            zDEF_data = "*GROUP " & setWellName(zN_Grp)
                            zD(i - 1) = zDEF_data & " *ATTACHTO 'FIELD'"
                        End If
                        i = i + 1
                        zD(i - 1) = "** WARNING  - ** Well " & zWell_Frst & " will be closed and mapped onto new well " & setWellName(zNewWell)

                        i = i + 1
                        zDEF_data = "*WELL " & setWellName(zNewWell)
                        zD(i - 1) = zDEF_data & " *ATTACHTO " & setWellName(zN_Grp)
                        zDEF_data = "*XFLOW-MODEL " & setWellName(zNewWell)
                        If CBool(vWellData_AG(11, n - 1)) Then
                            zDEF_data = zDEF_data & " *FULLY-MIXED"
                        Else
                            zDEF_data = zDEF_data & " *ZERO-FLOW"
                        End If
                        i = i + 1
                        zD(i - 1) = zDEF_data

                        i = i + 1
                        ' *MOBWEIGHT is added to the injector line except when QE300_G is set.
                        If QE300_G Then
                            zDEF_data = "*INJECTOR "
                        Else
                            zDEF_data = "*INJECTOR *MOBWEIGHT "
                        End If
                        zD(i - 1) = zDEF_data & setWellName(zNewWell)

                        ' The outer test compares strings against "0.0" while the inner tests
                        ' convert to numbers, so a table is looked up only for the current pass's
                        ' fluid and only when its value is non-zero. With zVFP_G = "2" and zVFP_W
                        ' = "0.0", pass 1 looks up table 2 and pass 2 none.
                        If zVFP_G <> "0.0" Or zVFP_W <> "0.0" Then
                            zVfpTab = ""
                            If (b = 1 And zVFP_G <> 0.0) Then
                                zVfpTab = CheckVFPINDEX("VFPINJ", zVFP_G)
                            Else
                                If b = 2 And zVFP_W <> 0.0 Then
                                    zVfpTab = CheckVFPINDEX("VFPINJ", zVFP_W)
                                End If
                            End If

                            zDepth = CStr(vWellData_AG(6, n - 1))
                            ' A depth of * or a negative value is replaced by getRefDepth; the
                            ' *IWELLBORE line is written only when CheckVFPINDEX returned a table.
                            If zDepth = "*" Or Val(zDepth) < 0.0 Then
                                Call getRefDepth(n, zDepth, qOK, qF)
                            End If
                            If zVfpTab <> "" Then
                                i = i + 1
                                zDEF_data = "*IWELLBORE  *TABLE  "
                                zD(i - 1) = zDEF_data & zDepth & "  " & zVfpTab
                            End If

                        End If

                        i = i + 1
                        zDEF_data = "*INCOMP "
                        If b = 1 Then
                            zD(i - 1) = zDEF_data & "*GAS"
                        Else
                            zD(i - 1) = zDEF_data & "*WATER"
                        End If

                        '** Get starting cumulative injection
                        zCmd = ""
                        ' If the root occurs more than once in the WAG list, the last matching row
                        ' supplies the command. No matching row, or a mode other than RATE, BHP or
                        ' THP, leaves zCmd empty and no *OPERATE line is written.
                        For k = 1 To nWELLWAGList_G
                            If zWELLWAGList_AG(0, k - 1) = zWell_Frst Then
                                'for water or gas set *OPERATE constraint assume no limit
                                If b = 1 Then
                                    zModeNow = zMode_G
                                Else
                                    zModeNow = zMode_W
                                End If

                                If zModeNow = "RATE" Then
                                    If b = 1 Then
                                        'zWELLWAGList_AG(0, k - 1) = Wellname root
                                        'zWELLWAGList_AG(1, k - 1) = STOInj
                                        'zWELLWAGList_AG(2, k - 1) = GRATInj
                                        'zWELLWAGList_AG(3, k - 1) = BHP
                                        'zWELLWAGList_AG(4, k - 1) = THP

                                        dDat = CDbl(zWELLWAGList_AG(2, k - 1))
                                        dDat = convertValue("GRAT", "", zUnits_G, dDat)
                                        ' Converted values are written back into the list, so each
                                        ' cell must be converted only once per call.
                                        zWELLWAGList_AG(2, k - 1) = dDat.ToString

                                        zCmd = "*OPERATE *MAX *STG " & zWELLWAGList_AG(2, k - 1)
                                    ElseIf b = 2 Then
                                        dDat = CDbl(zWELLWAGList_AG(1, k - 1))
                                        dDat = convertValue("STO", "", zUnits_G, dDat)
                                        zWELLWAGList_AG(1, k - 1) = dDat.ToString

                                        zCmd = "*OPERATE *MAX *STW " & zWELLWAGList_AG(1, k - 1)
                                    End If
                                ElseIf zModeNow = "BHP" Then
                                    ' The BHP cell is shared by both passes; the water pass skips
                                    ' conversion when the gas pass has already converted it. With
                                    ' both modes BHP, pass 1 converts and pass 2 reuses the value;
                                    ' with gas on RATE and water on BHP, pass 2 converts.
                                    If b = 1 Or zMode_G <> "BHP" Then
                                        dDat = CDbl(zWELLWAGList_AG(3, k - 1))
                                        dDat = convertValue("PRES", "", zUnits_G, dDat)
                                        zWELLWAGList_AG(3, k - 1) = dDat.ToString
                                    End If

                                    zCmd = "*OPERATE *MAX *BHP " & zWELLWAGList_AG(3, k - 1) & ""
                                ElseIf zModeNow = "THP" Then
                                    ' The same guard protects the THP cell, which is written as
                                    ' *WHP.
                                    If b = 1 Or zMode_G <> "THP" Then
                                        dDat = CDbl(zWELLWAGList_AG(4, k - 1))
                                        dDat = convertValue("PRES", "", zUnits_G, dDat)
                                        zWELLWAGList_AG(4, k - 1) = dDat.ToString
                                    End If

                                    zCmd = "*OPERATE *MAX *WHP " & zWELLWAGList_AG(4, k - 1) & ""
                                End If
                            End If
                        Next
                        If zCmd <> "" Then
                            i = i + 1
                            zD(i - 1) = zCmd
                        End If

                        ' The original well is shut in once, on the gas pass; pass 1 can fill up
                        ' to nine of zD's eleven slots.
                        If b = 1 Then
                            i = i + 1
                            zD(i - 1) = "*SHUTIN " & setWellName(zWell_Frst)
                        End If

                        Call InsertLines(zD, i, 7, qF)
                        ' A blank current type makes any later non-blank type differ in
                        ' UpdateWellTypes, which then treats it as a change.
                        vWellData_AG(24, n - 1) = " "
                        'trace information ?
                        qNewPerf_G = True
                        ' qNewPerf_G is raised only while perforations of the wells gathered by
                        ' UpdateLocalWellList are output; the list is then reset to ten empty
                        ' slots for the next pass.
                        Call UpdateLocalWellList(zWell_Frst, zWellList_AG, iWellList_AG, nWellList_G)
                        For k = 1 To nWellList_G
                            ' zWell is ByRef, so this assignment leaves the caller's variable
                            ' holding the last listed name; matching already uses zWell_act, so
                            ' later passes are unaffected.
                            zWell = zWellList_AG(k - 1)
                            kk = iWellList_AG(k - 1)
                            OutputWellPerfSet(zWell, kk, Nothing, "NONE")
                        Next
                        qNewPerf_G = False
                        ReDim zWellList_AG(9)
                        ReDim iWellList_AG(9)
                        nWellList_G = 0

                    Next

                End If
            Next
        End If

        Exit Sub

Err_Section:
        ' With no Resume, the routine ends after logging, skipping any remaining passes and wells.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpDateWellWAG", qF)

    End Sub

    ''' <summary>
    ''' Stores a state for each matching well in slot 18 and as the operate command in
    ''' zOperateType_AG, with the well name appended there. qOK becomes True only after a run
    ''' without error.
    ''' </summary>
    Public Sub UpdateWellState(ByRef zWell As String, ByRef zWellState As String, ByRef qOK As Boolean)

        'Change state of well to MODELOPEN or MODELSHUT
        'zWell is 8 char string
        qOK = False
        On Error GoTo Err_Section

        Dim m, n, nn, nnn, o As Integer
        Dim qDef, qF, qWel As Boolean
        Dim zG As String = ""
        Dim zWell_act, zN As String
        Dim zStateIn As String = zWellState
        zN = "" : zWell_act = ""

        nnn = nWellNames_G
        If nnn > 0 Then
            qDef = WellNameRoot(zWell, zWell_act, m)
            For n = 1 To nnn
                Call getWellNames(n, qDef, m, zG, zN, qF)
                If zWell_act = zN Then
                    ' zWellState is ByRef and may be replaced below, so it is reset from the saved
                    ' input for each match; the caller ends up with the text built for the last
                    ' match.
                    zWellState = zStateIn
                    If InStr(1, zWellState, "MODELSHUT") > 0 Then
                        qWel = CBool(vWellData_AG(11, n - 1))
                        ' For a MODELSHUT state on a well whose slot 11 flag is False, the text
                        ' becomes a *MODELSHUT line with *OFF followed by *SHUTIN, and the name
                        ' appended below completes the *SHUTIN line.
                        If Not qWel Then
                            zWellState = _
                            "*MODELSHUT " & setWellName(zG) & " *OFF" & Environment.NewLine & _
                            "*SHUTIN "
                        End If
                    End If

                    vWellData_AG(18, n - 1) = zWellState
                    zOperateType_AG(2, n - 1) = zWellState & setWellName(zG)
                End If
            Next
        End If

        qOK = True

Exit_Tag:
        Exit Sub

Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateWellState", qF)
        Resume Exit_Tag


    End Sub
    ''' <summary>
    ''' Stores zWellCtrlMode in slot 26 of every matching well without checking the mode or writing
    ''' any lines. qOK becomes True only after a run without error.
    ''' </summary>
    Public Sub UpdateWellControlMode(ByRef zWell As String, ByRef zWellCtrlMode As String, ByRef qOK As Boolean)

        'Change Control Mode e.g GRAT or RESV for the well
        'zWell is 8 char string
        qOK = False
        On Error GoTo Err_Section

        Dim m, n, nn, nnn, o As Integer
        Dim qDef, qF As Boolean
        Dim zG As String = ""
        Dim zWell_act, zN As String
        zN = "" : zWell_act = ""

        nnn = nWellNames_G
        If nnn > 0 Then
            qDef = WellNameRoot(zWell, zWell_act, m)
            For n = 1 To nnn
                Call getWellNames(n, qDef, m, zG, zN, qF)
                If zWell_act = zN Then
                    vWellData_AG(26, n - 1) = zWellCtrlMode
                End If
            Next
        End If

        qOK = True

Exit_Tag:
        Exit Sub

Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateWellControlMode", qF)
        Resume Exit_Tag


    End Sub
End Module
