' Translates the Eclipse schedule keywords WGRUPCON and WELTARG into IMEX run lines, messages and
' target tables. Each public translator gets the keyword's line range from iPos, marks the keyword
' translated, then walks its record lines from zEclipse_AG, passing comment lines to
' TransLateCommentsToImex and flagging the other lines as translated. Records are matched to wells
' by comparing the WellNameRoot of the record's name with each name from getWellNames over
' nWellNames_G wells. WELTARG gathers one row per record and then hands the rows to
' UpdateTargetList, which appends grouped *TARGET blocks to zTarget_AG and may add entries to
' zTargetOpen_AG. Any runtime error is logged through DataImporterDebug and leaves qOK False.
Partial Module Eclipse2ImexSCHEDULE

#Region "Group Control"

    ''' <summary>
    ''' For every well matching a record, producers (vWellData_AG column 1 = "PROD") get an
    ''' *APPOR-METHOD message, a *GCPOFF message when the flag holds "N", and the original record
    ''' echoed between warnings 2 and 3. Other wells with an "N" flag get a *GCIOFF line that goes
    ''' through TransLateTokenToImex; without an "N" they get only the echoed record. qOK is True
    ''' only when the whole range was processed without a runtime error.
    ''' </summary>
    Public Sub TransLateEclipseKeyWGRUPCON(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed

        Dim iLine As Integer
        Dim n As Integer
        Dim nKeyStartLine As Integer
        Dim nKeyEndLine As Integer
        Dim nKeyLength As Integer
        Dim nChar As Integer
        Dim nCharArg As Integer
        Dim qArg As Boolean
        Dim nWellNames As Integer
        Dim icount As Integer
        Dim iw As Integer
        Dim iend As Integer
        Dim icheck As Integer
        Dim n_OK As Boolean
        Dim qGuide As Boolean
        Dim aLine As String = ""
        Dim zgname As String
        Dim zArg() As String
        Dim zValue() As String
        Dim aArg() As String
        Dim zGrpWells(4, 0) As String
        Dim zGrats() As String
        Dim zGrp() As String
        Dim yLine As String = ""
        Dim OperateType As String = ""
        Dim WellTemp As String = ""
        Dim WName As String = ""
        Dim wName0 As String = ""
        Dim OperateType0 As String = ""
        Dim zGrat As String = ""
        Dim WellGrp As String = ""
        Dim zTarget As String = ""
        Dim zRoot As String = ""
        Dim zwellname As String = ""

        '*******************************************************************************

        ReDim zArg(4)
        ReDim zValue(4)
        ReDim aArg(4)

        ' Default values for the five WGRUPCON items, used by upDateArguments for items the record
        ' leaves out; an omitted flag therefore counts as 'YES', which has no "N".
        aArg(0) = "*"               'Well name
        aArg(1) = "'YES'"           'Group control flag (YES or NO)
        aArg(2) = "-1"
        aArg(3) = ""                'Phase
        aArg(4) = "1.0"

        nWellNames = 0

        ' Finds the first and last record lines and the record count for the keyword at iPos; a
        ' count of zero skips the record loop, and qOK still ends True.
        getEclipseKeywordLimits(iPos, iLine, nKeyStartLine, nKeyEndLine, nKeyLength, qArg)

        ' The keyword line is marked translated before its records, so it is marked even when no
        ' record matches a well.
        FlagKeywordAsTransLated(iPos, iLine, nTrans, nTransKey, qArg)

        'Look through lines after keyword
        '********************************
        Dim nGrpWells As Integer = 0
        Dim nGrat As Integer = 0

        If nKeyLength > 0 Then

            For n = nKeyStartLine To nKeyEndLine

                ' Record line numbers are 1-based, but zEclipse_AG is 0-based, hence n - 1.
                aLine = zEclipse_AG(n - 1)

                'Test For Comments
                '*****************

                If checkIfCommentLine(aLine) Then

                    ' Comment lines are copied into the IMEX run and skip argument parsing and
                    ' FlagLineAsTransLated.
                    TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qArg)

                Else

                    'Process the Macro Argument String
                    '*********************************

                    processEclipseArgumentLine(aLine, zArg, nCharArg, qArg)

                    If nCharArg > 0 Then

                        ' Merges the nCharArg parsed items over the defaults in aArg, so zValue
                        ' always holds five entries.
                        upDateArguments(zArg, nCharArg, aArg, 5, zValue, qArg)

                        'Check for matching well names
                        '*****************************

                        WellTemp = zValue(0)

                        ' WellNameRoot gives the name root compared against every well name; its
                        ' Boolean result is passed to getWellNames and also decides whether the
                        ' well loop stops after the first match.
                        n_OK = WellNameRoot(WellTemp, zRoot, icount)

                        For iw = 1 To nWellNames_G
                            ' getWellNames fills zwellname for well iw, so zwellname changes on
                            ' every pass through the loop.
                            Call getWellNames(iw, n_OK, icount, WellTemp, zwellname, qArg)
                            If zwellname = zRoot Then

                                yLine = ""

                                If String.IsNullOrEmpty(zValue(1)) Then
                                    nChar = 0
                                Else
                                    nChar = zValue(1).Length()
                                End If

                                If nChar > 1 Then
                                    ' zGrat keeps only the first two characters of the flag, quote
                                    ' included, so "'NO'" gives "'N" and "'YES'" gives "'Y"; only
                                    ' the "N" test below uses it.
                                    zGrat = zValue(1).Substring(0, 2).Trim()
                                Else
                                    zGrat = zValue(1).Substring(0, nChar)
                                End If

                                ' A phase shorter than three characters gives shorter prefixes,
                                ' and an empty one gives none. The quote
                                ' is kept, so "'RESV'" gives WellGrp "'R" and zTarget "'RE".
                                WellGrp = Left(zValue(3), 2).Trim()
                                zTarget = Left(zValue(3), 3).Trim()

                                ' The letters are tested in a fixed order, and the first match
                                ' wins: "'ORAT'" gives "'O" and *STO, "'GRAT'" gives *STG, and
                                ' "'RESV'" matches none of O, W, G or L, so it reaches the "RE"
                                ' test on zTarget and gives *BHF.
                                If InStr(1, WellGrp, "O", CompareMethod.Binary) > 0 Then
                                    OperateType = "*STO "
                                ElseIf InStr(1, WellGrp, "W", CompareMethod.Binary) > 0 Then
                                    OperateType = "*STW "
                                ElseIf InStr(1, WellGrp, "G", CompareMethod.Binary) > 0 Then
                                    OperateType = "*STG "
                                ElseIf InStr(1, WellGrp, "L", CompareMethod.Binary) > 0 Then
                                    OperateType = "*STL "
                                ElseIf InStr(1, zTarget, "RE", CompareMethod.Binary) > 0 Then
                                    OperateType = "*BHF"
                                Else
                                    OperateType = ""
                                End If

                                qGuide = False

                                If vWellData_AG(1, iw - 1) = "PROD" Then

                                    OperateType0 = "*PROD"

                                End If
                                If vWellData_AG(1, iw - 1) = "PROD" Then

                                    ' Column 5 of vWellData_AG holds the well's group name; this
                                    ' feeds both the apportionment message and the zGrats list.
                                    zgname = CStr(vWellData_AG(5, iw - 1))

                                    'Test to see if grup name string already exists, if yes set flag
                                    '***************************************************************

                                    If nGrat > 1 Then
                                        ' This scan runs only once more than one group name is
                                        ' stored; a match sets qGuide so the name is not appended
                                        ' to zGrats and zGrp.
                                        For i As Integer = 1 To nGrat
                                            If zGrats(i - 1) = zgname Then
                                                qGuide = True
                                            End If
                                        Next
                                    End If

                                    'string not there add to array and increment index

                                    If qGuide = False Then
                                        ' zGrats and zGrp grow in step, so index k of one always
                                        ' pairs with index k of the other.
                                        nGrat += 1
                                        ReDim Preserve zGrats(nGrat - 1)
                                        ReDim Preserve zGrp(nGrat - 1)
                                        zGrats(nGrat - 1) = setWellName(zgname)
                                        zGrp(nGrat - 1) = "*PROD"

                                    End If

                                    'Keep well names that are to be used in groups

                                    nGrpWells = nGrpWells + 1
                                    ' Each matched producer adds one column to zGrpWells: the
                                    ' record's name, item 2 value, the phase target, the group
                                    ' name and "*PROD".
                                    ReDim Preserve zGrpWells(4, nGrpWells - 1)

                                    zGrpWells(0, nGrpWells - 1) = WellTemp
                                    zGrpWells(1, nGrpWells - 1) = zValue(2)
                                    zGrpWells(2, nGrpWells - 1) = OperateType
                                    zGrpWells(3, nGrpWells - 1) = zgname
                                    zGrpWells(4, nGrpWells - 1) = OperateType0

                                    ' The apportionment line is sent through InsertMessage with
                                    ' code 7 instead of being written as run data.
                                    yLine = "*APPOR-METHOD *PROD " & setWellName(zgname) & " *GUIDE"
                                    Call InsertMessage(yLine, 7, qArg)
                                    ' An "N" anywhere in the two-character flag, such as the "'N"
                                    ' from "'NO'", turns off group control for the matched well.
                                    If InStr(1, zGrat, "N", CompareMethod.Binary) > 0 Then

                                        yLine = "*GCPOFF " & setWellName(getActiveWellName(iw))
                                        Call InsertMessage(yLine, 7, qArg)

                                    End If
                                    ' The original WGRUPCON record is echoed between warning codes
                                    ' 2 and 3; clearing yLine afterwards keeps producers out of
                                    ' TransLateTokenToImex.
                                    Call InsertWarning(2, 7, qArg)
                                    yLine = "WGRUPCON"
                                    Call InsertMessage(yLine, 7, qArg)
                                    yLine = aLine
                                    Call InsertMessage(yLine, 7, qArg)
                                    Call InsertWarning(3, 7, qArg)
                                    yLine = ""

                                Else
                                    ' For wells that are not producers, only an "N" flag produces
                                    ' a run line (*GCIOFF); every other flag just echoes the
                                    ' record as a message.
                                    If InStr(1, zGrat, "N", CompareMethod.Binary) > 0 Then
                                        yLine = "*GCIOFF " & setWellName(getActiveWellName(iw))
                                    Else
                                        Call InsertWarning(2, 7, qArg)
                                        yLine = "WGRUPCON"
                                        Call InsertMessage(yLine, 7, qArg)
                                        yLine = aLine
                                        Call InsertMessage(yLine, 7, qArg)
                                        Call InsertWarning(3, 7, qArg)
                                        yLine = ""
                                    End If
                                End If

                                ' Only the *GCIOFF line is left non-empty at this point, so it is
                                ' the one case here that is written into zImexRun_AG.
                                If Not String.IsNullOrEmpty(yLine) Then
                                    Call TransLateTokenToImex(0, 0, 0, yLine, WName, nWellNames, wName0, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iend, icheck, qArg)
                                End If

                                ' When WellNameRoot returned False, the loop ends after the first
                                ' matching well, so that record applies to one well only.
                                If Not n_OK Then
                                    Exit For
                                End If

                            End If

                        Next  'iw

                    End If

                    'Flag Line (and continuation lines) as translated
                    '************************************************
                    Call FlagLineAsTransLated(n, nTrans, qArg)

                End If

            Next   'n

        End If

        ' Reached only when no runtime error occurred; the error path skips this assignment and
        ' leaves qOK False.
        qOK = True

Exit_Renamed:
        Exit Sub

Err_Renamed:
        ' The error text names this routine; Resume Exit_Renamed clears the error state before
        ' leaving.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWGRUPCON", qArg)
        Resume Exit_Renamed

    End Sub

#End Region   'GroupControl

#Region "Well Targets"

    ''' <summary>
    ''' Each record is classified by its control mode. Rate and pressure values go through
    ''' convertValue with the units in zUnits_G, a VFP table number goes to UpdateWellProperty, and
    ''' WAG wells get their water or gas value stored. Every parsed record becomes one row for
    ''' UpdateTargetList, whose result decides qOK.
    ''' </summary>
    Public Sub TransLateEclipseKeyWELTARG(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err_Renamed

        Dim iLine As Integer
        Dim n As Integer
        Dim nKeyStartLine As Integer
        Dim nKeyEndLine As Integer
        Dim nKeyLength As Integer
        Dim nVal As Integer
        Dim nVFP As Integer
        Dim qArg As Boolean
        Dim nWellTargets As Integer
        Dim value As Double
        Dim xLine As String = ""
        Dim yLine As String = ""
        Dim xline2 As String
        Dim zArg() As String
        Dim WellName As String = ""
        Dim Leveltype As String = ""
        Dim OilValue As String
        Dim WGNameTECH As String = ""
        Dim ControlMode As String = ""
        Dim Flevel As String = ""

        '*******************************************************************************

        getEclipseKeywordLimits(iPos, iLine, nKeyStartLine, nKeyEndLine, nKeyLength, qArg)
        FlagKeywordAsTransLated(iPos, iLine, nTrans, nTransKey, qArg)

        ' Row layout: column 0 is the well name, column 2 is the IMEX target keyword (possibly
        ' empty) and column 3 is the converted value; column 1 is not filled here.
        Dim zWellTargets(3, 0) As String
        ReDim zArg(2)

        'Look through lines after keyword

        If nKeyLength > 0 Then

            For n = nKeyStartLine To nKeyEndLine

                xLine = zEclipse_AG(n - 1)

                'Test For Comments
                If checkIfCommentLine(xLine) Then

                    TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qArg)

                Else

                    'Process the Macro Argument String

                    processEclipseArgumentLine(xLine, zArg, nVal, qArg)

                    If nVal > 0 Then

                        ' Two- and three-character prefixes of the mode: "ORAT" gives "OR" and
                        ' "ORA". A mode shorter than three characters makes Substring raise, which
                        ' ends the keyword through the error handler with qOK False.
                        WGNameTECH = zArg(1).Substring(0, 2).Trim()
                        Leveltype = zArg(1).Substring(0, 3).Trim()
                        yLine = ""

                        If InStr(1, WGNameTECH, "O", CompareMethod.Binary) > 0 Then

                            ' Assigning the text value to a Double converts it implicitly; a
                            ' non-numeric value raises and goes to Err_Renamed.
                            value = zArg(2)
                            xline2 = "STO"
                            OilValue = ""
                            value = convertValue(xline2, OilValue, zUnits_G, value)
                            zArg(2) = value.ToString()

                            yLine = "*STO"

                        ElseIf InStr(1, WGNameTECH, "W", CompareMethod.Binary) > 0 Then

                            ' The oil, water and liquid branches all call convertValue with "STO"
                            ' first and an empty second argument; only the gas branch passes
                            ' "GRAT".
                            value = zArg(2)
                            OilValue = "STO"
                            xline2 = ""
                            value = convertValue(OilValue, xline2, zUnits_G, value)
                            zArg(2) = value.ToString()

                            yLine = "*STW"

                        ElseIf InStr(1, Leveltype, "GR", CompareMethod.Binary) > 0 Then

                            value = zArg(2)
                            OilValue = "GRAT"
                            xline2 = ""
                            value = convertValue(OilValue, xline2, zUnits_G, value)
                            zArg(2) = value.ToString()

                            yLine = "*STG"

                        ElseIf InStr(1, Leveltype, "LR", CompareMethod.Binary) > 0 Then

                            value = zArg(2)
                            OilValue = "STO"
                            xline2 = ""
                            value = convertValue(OilValue, xline2, zUnits_G, value)
                            zArg(2) = value.ToString()

                            yLine = "*STL"

                        ElseIf InStr(1, Leveltype, "RE", CompareMethod.Binary) > 0 Then
                            yLine = "*BHF"
                        ElseIf InStr(1, WGNameTECH, "B", CompareMethod.Binary) > 0 Then
                            ' "BHP" reaches this branch because its prefixes contain no O or W and
                            ' "BHP" has no GR, LR or RE; the pressure value is converted with
                            ' "PRES".
                            OilValue = "PRES"
                            xline2 = ""
                            value = convertValue(OilValue, xline2, zUnits_G, CDbl(zArg(2)))
                            zArg(2) = value.ToString()
                            yLine = "*BHP"
                        ElseIf InStr(1, WGNameTECH, "T", CompareMethod.Binary) > 0 Then
                            OilValue = "PRES"
                            xline2 = ""
                            value = convertValue(OilValue, xline2, zUnits_G, CDbl(zArg(2)))
                            zArg(2) = value.ToString()
                            yLine = "*WHP"
                        ElseIf InStr(1, WGNameTECH, "V", CompareMethod.Binary) > 0 Then
                            yLine = ""
                            ' nVFP keeps its earlier value, zero on the first record, when the
                            ' value is not numeric, and that value is still written to well
                            ' property 23.
                            If IsNumeric(zArg(2)) Then
                                Flevel = CheckVFPINDEX("VFPPROD", zArg(2))
                                nVFP = CInt(Flevel)
                            End If

                            UpdateWellProperty(zArg(0), nVFP.ToString(), 23, qArg)
                        ElseIf InStr(1, Leveltype, "LI", CompareMethod.Binary) <> 0 Then
                            yLine = ""
                        ElseIf InStr(1, Leveltype, "GU", CompareMethod.Binary) <> 0 Then
                            yLine = ""
                        End If

                        ' ControlMode holds the value after any unit conversion, so the target
                        ' rows and the WAG list receive the converted number.
                        WellName = zArg(0)
                        ControlMode = zArg(2)

                        ' A row is added for every parsed record, even when no mode matched and
                        ' yLine is empty; UpdateTargetList skips those rows.
                        nWellTargets += 1
                        ReDim Preserve zWellTargets(3, nWellTargets - 1)
                        zWellTargets(0, nWellTargets - 1) = WellName
                        zWellTargets(2, nWellTargets - 1) = yLine
                        zWellTargets(3, nWellTargets - 1) = ControlMode

                        ' Wells listed in zWELLWAGList_AG store their water target value in column
                        ' 1 and their gas target value in column 2; other target types leave the
                        ' list unchanged.
                        For i As Integer = 1 To nWELLWAGList_G
                            If WellName = zWELLWAGList_AG(0, i - 1) Then
                                If yLine = "*STW" Then
                                    zWELLWAGList_AG(1, i - 1) = ControlMode
                                ElseIf yLine = "*STG" Then
                                    zWELLWAGList_AG(2, i - 1) = ControlMode
                                End If
                            End If
                        Next

                    End If

                    'Flag Line (and continuation lines) as translated

                    Call FlagLineAsTransLated(n, nTrans, qArg)

                End If

            Next 'n

            ' UpdateTargetList reports through qArg; a False result leaves via Exit_Renamed before
            ' qOK is set True.
            If nWellTargets > 0 Then
                UpdateTargetList(zWellTargets, nWellTargets, qArg)
                If Not qArg Then GoTo Exit_Renamed
            End If

        End If
        qOK = True

Exit_Renamed:
        Exit Sub

Err_Renamed:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELTARG", qArg)
        Resume Exit_Renamed

    End Sub

    ''' <summary>
    ''' For each of the 13 target keywords in turn, the rows of that type are expanded to matching
    ''' wells, duplicate wells are dropped, and the rest are written to zTarget_AG as blocks of four
    ''' lines: a blank line, "*TARGET type", the well names and the values. A names line or values
    ''' line is ended before it would reach 512 characters.
    ''' </summary>
    Private Sub UpdateTargetList(ByRef zWellTargets(,) As String, ByRef nWellTargets As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim r As Integer
        Dim i1 As Integer
        Dim m1 As Integer
        Dim m2 As Integer
        Dim n As Integer
        Dim iZ As Integer
        Dim jZ As Integer
        Dim icount As Integer
        Dim iw As Integer
        Dim qArg As Boolean
        Dim qTest As Boolean
        Dim WellName As String = ""
        Dim Atype0 As String = ""
        Dim ownerWell As String = ""
        Dim zRoot As String = ""
        Dim wName0 As String = ""
        Dim Wtype As String
        Dim zWType(12) As String
        Dim zGroupX() As String
        Dim zWTypeX() As String
        Dim MaxLength As Integer
        Dim targetList As String = ""
        Dim targetType As String = ""
        Dim targetList0 As String = ""

        '*******************************************************************************
        ReDim zGroupX(0)
        ReDim zWTypeX(0)

        ' Indices 5 to 7 are written out as *STO, *STW and *STG by the Select Case below; the
        ' other entries are written as they are.
        zWType(0) = "*STO"
        zWType(1) = "*STW"
        zWType(2) = "*STG"
        zWType(3) = "*STL"
        zWType(4) = "*BHF"
        zWType(5) = "*OIL"
        zWType(6) = "*WATER"
        zWType(7) = "*GAS"
        zWType(8) = "*BHP"
        zWType(9) = "*WHP"
        zWType(10) = "*DWB"
        zWType(11) = "*BHW"
        zWType(12) = "*BHG"

        MaxLength = 512

        For i1 = 1 To 13
            targetList = ""
            targetList0 = ""
            For r = 1 To nWellTargets
                WellName = zWellTargets(0, r - 1)
                targetType = zWellTargets(2, r - 1)
                Atype0 = zWellTargets(3, r - 1)

                ' Rows with an empty target type never match, because the type must equal one of
                ' the 13 non-empty keywords.
                If Not String.IsNullOrEmpty(targetType) And targetType = zWType(i1 - 1) Then

                    ' As in WGRUPCON, the root is compared with every well name; a False result
                    ' stops the scan at the first match.
                    qTest = WellNameRoot(WellName, zRoot, icount)

                    For iw = 1 To nWellNames_G
                        Call getWellNames(iw, qTest, icount, ownerWell, wName0, qArg)
                        If wName0 = zRoot Then
                            ' Names are joined with "&" and values with spaces; each match adds
                            ' exactly one of each, so entry k of both lists belongs to the same
                            ' well.
                            targetList = targetList + setWellName(getActiveWellName(iw)) & "&"
                            targetList0 = targetList0 & Atype0 & " "
                            ' A nonzero target for a well whose zOperateType_AG column 2 lacks
                            ' "*OPEN" copies that column 2 entry into zTargetOpen_AG.
                            If InStr(1, zOperateType_AG(2, iw - 1), "*OPEN") = 0 And Not Atype0 = 0 Then
                                nTargetOpen_G = nTargetOpen_G + 1
                                ReDim Preserve zTargetOpen_AG(nTargetOpen_G - 1)
                                zTargetOpen_AG(nTargetOpen_G - 1) = zOperateType_AG(2, iw - 1)
                            End If
                            If Not qTest Then
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next

            If Not targetList = "" And Not targetList0 = "" Then

                Select Case i1 - 1
                    Case 5
                        Wtype = "*STO"
                    Case 6
                        Wtype = "*STW"
                    Case 7
                        Wtype = "*STG"
                    Case Else
                        Wtype = zWType(i1 - 1)
                End Select

                targetList = targetList.Trim()
                targetList0 = targetList0.Trim()

                ' Splitting gives parallel arrays of names and values, indexed alike.
                Dim zwTest() As String = targetList.Split(New Char() {"&"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim zwTest2() As String = targetList0.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

                n = 0
                m1 = zwTest.Length()
                ' Each name is compared with every earlier name, and the earlier copies are
                ' marked, so the last occurrence survives: names A, B, A keep B and the second A,
                ' each with its own value.
                For iZ = m1 - 1 To 1 Step -1
                    For jZ = iZ - 1 To 0 Step -1
                        If zwTest(iZ) = zwTest(jZ) Then
                            zwTest(jZ) = "Duplicate"
                        End If
                    Next
                Next


                ' ReDim Preserve sizes zGroupX and zWTypeX to the number of names kept, dropping
                ' any larger size left from an earlier target type.
                For iZ = 0 To m1 - 1
                    If Not zwTest(iZ) = "Duplicate" Then
                        ReDim Preserve zGroupX(n)
                        ReDim Preserve zWTypeX(n)
                        n += 1
                        zGroupX(n - 1) = zwTest(iZ)
                        zWTypeX(n - 1) = zwTest2(iZ)
                    End If
                Next

                'create target lists no longer than 512 characters each
                '*******************************************************

                iZ = 0
                jZ = 0

                ' jZ marks where the current block starts and iZ where the next one starts; each
                ' pass writes one block.
                Do Until jZ >= zGroupX.Length

                    m1 = 0
                    m2 = 0

                    ' Each entry adds its length plus one separator. With 99-character names, five
                    ' entries bring m1 to 500, and a sixth fails because 500 + 99 is not below
                    ' 512, so that block holds five names.
                    Do While ((m1 + zGroupX(iZ).Length) < MaxLength And (m2 + zWTypeX(iZ).Length) < MaxLength)
                        m1 += zGroupX(iZ).Length() + 1
                        m2 += zWTypeX(iZ).Length() + 1
                        iZ += 1
                        If iZ >= zGroupX.Length Then Exit Do
                    Loop

                    ' zTarget_AG grows by four lines per block; nTarget_G counts all lines, not
                    ' blocks.
                    nTarget_G += 4
                    ReDim Preserve zTarget_AG(nTarget_G - 1)
                    zTarget_AG(nTarget_G - 4) = ""
                    zTarget_AG(nTarget_G - 3) = "*TARGET " & Wtype
                    zTarget_AG(nTarget_G - 2) = String.Join(" ", zGroupX, jZ, iZ - jZ)
                    zTarget_AG(nTarget_G - 1) = String.Join(" ", zWTypeX, jZ, iZ - jZ)

                    ' The next block starts at the first entry the size test left out.
                    jZ = iZ

                Loop

            End If

        Next

        qOK = True

Exit_Renamed:
        Exit Sub

Err_Renamed:
        ' Any runtime error in the grouping is logged under this routine's name, and qOK stays
        ' False for the caller.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateTargetList", qArg)
        Resume Exit_Renamed

    End Sub

#End Region   'Well Targets

End Module
