' Translates the WELPI, WLISTNAM, WLISTARG, WLIFTOPT and WPIMULT schedule keywords from
' zEclipse_AG into output-deck lines. Each public translator follows the same path:
' getEclipseKeywordLimits locates the keyword's argument lines and FlagKeywordAsTransLated marks
' the keyword. Each argument line is then either sent to TransLateCommentsToImex as a comment, or
' parsed by processEclipseArgumentLine, translated and marked by FlagLineAsTransLated. Output is
' added through InsertLines, or token by token through TransLateTokenToImex into zImexRun_AG.
' WLISTNAM records list members through UpdateTargList, and WLISTARG matches names against
' zWellTargList_AG. Every routine sets qOK False on entry and True only when its body finishes; a
' runtime error is logged through DataImporterDebug and returns with qOK still False.
Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Appends one well name to the global zOpen_AG array and bumps nOpen_G, keeping nOpen_G equal
    ''' to the number of filled slots. For example, with nOpen_G at 2, the array is resized to
    ''' indices 0..2 and the name is stored at index 2. An empty or Nothing name is ignored, but qOK
    ''' still comes back True.
    ''' </summary>
    Private Sub UpdateOpenList(ByRef zWellOpen As String, ByRef qOK As Boolean)

        Dim qLine As Boolean

        ' qOK starts False, so a jump to ErrorHandler leaves the caller seeing a failure.
        qOK = False

        On Error GoTo ErrorHandler

        If String.IsNullOrEmpty(zWellOpen) = False Then
            nOpen_G += 1
            ' ReDim Preserve keeps the existing names while the upper bound grows to the new count
            ' minus one.
            ReDim Preserve zOpen_AG(0 To nOpen_G - 1)
            zOpen_AG(nOpen_G - 1) = zWellOpen
        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        ' Resume ExitHere clears the error and leaves the routine without reaching the qOK = True
        ' step.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - UpdateOpenList", qLine)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Reads records whose first field is a well name or name pattern and whose second field is a
    ''' productivity value. For every matching well it writes a two-line *SETPI entry. The phase
    ''' keyword comes from that well's type, and the value is passed through convertValue.
    ''' </summary>
    Public Sub TransLateEclipseKeyWELPI(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim thisLine As String
        Dim thisArgLine As String
        Dim thisArgKey As String
        Dim thisField As String
        Dim thisDataString As String
        Dim WellNameRoot As String
        Dim WellNameTail As String
        Dim iWell As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim thisType As String
        Dim CnvrtValue As Double
        Dim nFields As Integer
        Dim nRoot As Integer
        Dim qWellNameTail As Boolean
        Dim nArg As Integer
        Dim jPos1 As Integer
        Dim jPos2 As Integer
        Dim nKey As Integer
        Dim qLine As Boolean
        Dim qMatch As Boolean
        Dim thisWell As String

        Dim zStrings(1) As String
        Dim thisLines(1) As String

        qOK = False
        On Error GoTo ErrorHandler

        thisArgKey = ""
        thisLine = ""
        thisArgLine = ""
        thisField = ""
        thisType = ""
        WellNameRoot = ""
        WellNameTail = ""
        ReDim thisLines(1)
        ReDim zStrings(1)
        thisDataString = ""

        ' The argument lines are walked with 1-based indices from jPos1 to nKey, which is why
        ' zEclipse_AG is read at j - 1. When nFields is zero, only the keyword flagging takes
        ' effect.
        Call getEclipseKeywordLimits(iPos, jPos2, jPos1, nKey, nFields, qLine)

        Call FlagKeywordAsTransLated(iPos, jPos2, nTrans, nTransKey, qLine)

        If (nFields > 0) Then

            For j = jPos1 To nKey

                thisArgLine = zEclipse_AG(j - 1)

                If (checkIfCommentLine(thisArgLine) = True) Then

                    ' Comment lines are copied across and jump past FlagLineAsTransLated.
                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qLine)

                    GoTo skip1

                End If

                ' Here iWell receives the number of parsed fields, not a well index; zStrings(0)
                ' and zStrings(1) are read only when at least one field was found.
                Call processEclipseArgumentLine(thisArgLine, zStrings, iWell, qLine)

                If (iWell > 0) Then

                    thisDataString = zStrings(0)

                    ' qWellNameTail decides how many wells one record may hit: when it is False,
                    ' the scan below stops at the first match; when it is True, every well whose
                    ' compared name part equals WellNameRoot gets its own *SETPI entry.
                    Call getNameRoot(thisDataString, WellNameRoot, nRoot, qWellNameTail)

                    For i = 1 To nWellNames_G

                        ' For well i, getWellNames produces the part of its name that is compared
                        ' with the root from getNameRoot.
                        Call getWellNames(i, qWellNameTail, nRoot, thisDataString, WellNameTail, qLine)

                        If (WellNameTail = WellNameRoot) Then

                            thisLine = "*SETPI "

                            ' The first character of column 7 of vWellData_AG picks the phase: O,
                            ' W, G and L map to their keywords, and any other character falls
                            ' through to *TOT.
                            thisType = CStr(vWellData_AG(7, i - 1).substring(0, 1))

                            If (thisType = "O") Then
                                thisLine = thisLine & "*OIL "
                            ElseIf (thisType = "W") Then
                                thisLine = thisLine & "*WAT "
                            ElseIf (thisType = "G") Then
                                thisLine = thisLine & "*GAS "
                            ElseIf (thisType = "L") Then
                                thisLine = thisLine & "*LIQ "
                            Else
                                thisLine = thisLine & "*TOT "
                            End If

                            ' The quoted name is the name as written in the record, so every
                            ' matched well's entry carries the same text.
                            thisLine = thisLine & "'" & thisDataString & "'"

                            ' CDbl raises an error on a non-numeric value, which ends the whole
                            ' keyword through ErrorHandler with qOK False.
                            CnvrtValue = convertValue("WELPI", "", zUnits_G, CDbl(zStrings(1)))

                            thisLines(0) = thisLine
                            ' For gas wells in FIELD units the converted value is scaled again, so
                            ' a converted 2.5 is written as 2500.
                            If thisType = "G" And zUnits_G = "FIELD" Then CnvrtValue = 1000 * CnvrtValue
                            thisLines(1) = CnvrtValue.ToString

                            ' Both the *SETPI line and the value line are handed over together as
                            ' a two-line block.
                            Call InsertLines(thisLines, 2, 7, qLine)

                            If qWellNameTail = False Then
                                Exit For
                            End If

                        End If
                    Next i

                End If

                ' Only non-comment lines are marked here, whether or not any well matched.
                Call FlagLineAsTransLated(j, nTrans, qLine)

skip1:
            Next j

        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELPI", qLine)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Each record names a list in its first field, followed by member entries. Every field after
    ''' the first is paired with the list name through UpdateTargList, so WLISTARG can later resolve
    ''' the list.
    ''' </summary>
    Public Sub TransLateEclipseKeyWLISTNAM(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim thisLine As String
        Dim thisArgLine As String
        Dim thisArg As String
        Dim targetName As String
        Dim j As Integer
        Dim k As Integer
        Dim nFields As Integer
        Dim nArgs As Integer
        Dim jPos1 As Integer
        Dim jPos2 As Integer
        Dim nKey As Integer
        Dim qLine As Boolean
        Dim thisList() As String

        qOK = False
        On Error GoTo ErrorHandler

        thisArgLine = ""
        thisLine = ""
        thisArg = ""
        targetName = ""
        ' Gives room for 51 parsed fields per record.
        ReDim thisList(50)

        Call getEclipseKeywordLimits(iPos, jPos2, jPos1, nKey, nFields, qLine)

        Call FlagKeywordAsTransLated(iPos, jPos2, nTrans, nTransKey, qLine)

        If (nFields > 0) Then

            For j = jPos1 To nKey

                thisLine = zEclipse_AG(j - 1)

                If (checkIfCommentLine(thisLine) = True) Then

                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qLine)

                    GoTo skip1

                End If

                Call processEclipseArgumentLine(thisLine, thisList, nArgs, qLine)

                If (nArgs > 0) Then

                    targetName = thisList(0)

                    ' k starts at 2 to skip the list name in thisList(0).
                    For k = 2 To nArgs

                        thisArg = thisList(k - 1)
                        ' A defaulted "1*" or a lone quote is stored as an empty member. For
                        ' example, fields L1, P1, 1* record the pairs (L1, P1) and (L1, "").
                        If (thisArg = "1*" Or thisArg = "'") Then
                            thisArg = ""
                        End If

                        Call UpdateTargList(targetName, thisArg)
                    Next k

                End If

                Call FlagLineAsTransLated(j, nTrans, qLine)
skip1:
            Next j

        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWLISTNAM", qLine)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Gathers each record across lines until a line containing "/" closes it, then parses it.
    ''' Field 0 is a list name and field 1 is a control mode, and values follow from field 2. For
    ''' each target-list entry whose name equals field 0, three tokens are emitted in turn: *TARGET
    ''' with the mapped key, the entry's well name, and the value.
    ''' </summary>
    Public Sub TransLateEclipseKeyWLISTARG(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim thisLine As String
        Dim thisArgLine As String
        Dim thisField As String
        Dim WellNameRoot As String
        Dim WellNameTail As String
        Dim checkArgLine As String
        Dim iWell As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim thisType As String
        Dim CnvrtValue As Double
        Dim nFields As Integer
        Dim nArgs As Integer
        Dim nArg As Integer
        Dim nTokenFields As Integer
        Dim jTokenPos As Integer
        Dim qWellNameTail As Boolean
        Dim jPos1 As Integer
        Dim jPos2 As Integer
        Dim nKey As Integer
        Dim qLine As Boolean
        Dim qMatch As Boolean
        Dim IMEXTargetType As String
        Dim ECLTargetType As String
        Dim ECLTargetName As String
        Dim ECLTargetAbbr As String
        Dim nKeyWord As Integer
        Dim thisWell As String
        Dim thisWellTarg As String
        Dim ECLTargetArg As String
        Dim thisComment As String
        Dim thisArgKey As String
        Dim thisArg As String
        Dim findPos As Integer

        Dim thisList() As String

        qOK = False
        On Error GoTo ErrorHandler

        thisArgKey = ""
        thisField = ""
        thisComment = ""
        thisArg = ""
        thisLine = ""
        thisArgLine = ""
        ECLTargetAbbr = ""
        ECLTargetType = ""
        ECLTargetArg = ""
        ECLTargetName = ""
        thisWell = ""
        thisWellTarg = ""
        ReDim thisList(49)
        nArg = 0

        Call getEclipseKeywordLimits(iPos, jPos2, jPos1, nKey, nFields, qLine)

        Call FlagKeywordAsTransLated(iPos, jPos2, nTrans, nTransKey, qLine)

        If (nFields > 0) Then

            For j = jPos1 To nKey

                thisLine = zEclipse_AG(j - 1)

                If (checkIfCommentLine(thisLine) = True) Then

                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qLine)

                    GoTo skip1

                End If

                ' Joining with a space lets a record that spans several lines be parsed as one;
                ' the buffer is cleared only after the closing line is processed.
                thisArgLine = thisArgLine & " " & thisLine

                ' InStr is 1-based and returns 0 when "/" is absent, so lines before the
                ' terminator only accumulate.
                findPos = InStr(1, thisLine, "/")

                If (findPos > 0) Then

                    Call processEclipseArgumentLine(thisArgLine, thisList, nArgs, qLine)

                    If (nArgs > 0) Then

                        ' The mode is tested on its first two characters and then its first three,
                        ' and the order of the tests decides overlaps. Traced: ORAT gives *STO;
                        ' WRAT gives *STW; GRAT gives *STG; LRAT gives *STL; RESV gives *BHF; BHP
                        ' gives *BHP; and THP gives *WHP. Modes that reach the V, LI or GU
                        ' branches leave the key empty, so nothing is written for them.
                        ECLTargetType = thisList(1).Substring(0, 2).Trim()
                        ECLTargetAbbr = thisList(1).Substring(0, 3).Trim()
                        thisArgKey = ""
                        thisType = ""

                        If (InStr(1, ECLTargetType, "O") > 0) Then
                            thisType = "STO"
                            thisArgKey = "*STO"
                        ElseIf (InStr(1, ECLTargetType, "W") > 0) Then
                            thisType = "STO"
                            thisArgKey = "*STW"
                        ElseIf (InStr(1, ECLTargetAbbr, "GR") > 0) Then
                            thisType = "GRAT"
                            thisArgKey = "*STG"
                        ElseIf (InStr(1, ECLTargetAbbr, "LR") > 0) Then
                            thisType = "STO"
                            thisArgKey = "*STL"
                        ElseIf (InStr(1, ECLTargetAbbr, "RE") > 0) Then
                            thisArgKey = "*BHF"
                        ElseIf (InStr(1, ECLTargetType, "B") > 0) Then
                            thisArgKey = "*BHP"
                        ElseIf (InStr(1, ECLTargetType, "T") > 0) Then
                            thisArgKey = "*WHP"
                        ElseIf (InStr(1, ECLTargetType, "V") > 0) Then
                            thisArgKey = ""
                        ElseIf (InStr(1, ECLTargetAbbr, "LI") > 0) Then
                            thisArgKey = ""
                        ElseIf (InStr(1, ECLTargetAbbr, "GU") > 0) Then
                            thisArgKey = ""
                        End If

                        thisWell = thisList(0)
                        ' nKeyWord counts matching entries, so the first match reads its value
                        ' from field 2, the second from field 3, and so on.
                        nKeyWord = 0

                        For k = 1 To nWellTargList_G

                            ECLTargetName = zWellTargList_AG(k - 1, 0)
                            ECLTargetArg = zWellTargList_AG(k - 1, 1)

                            If (thisWell = ECLTargetName) Then

                                nKeyWord = nKeyWord + 1

                                ' With an empty key, matches are still counted but produce no
                                ' output.
                                If (String.IsNullOrEmpty(thisArgKey) = False) Then

                                    thisWellTarg = "*TARGET " & thisArgKey

                                    ' nArg and the other by-reference arguments carry state
                                    ' between the three calls, so the tokens are appended in order
                                    ' into zImexRun_AG.
                                    Call TransLateTokenToImex(0, 0, 0, thisWellTarg, thisComment, nArg, thisField _
                                                             , zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTokenFields, jTokenPos, qLine)

                                    ' The member name stored for the entry is mapped to a well
                                    ' number, then to its active name, which setWellName formats
                                    ' for output.
                                    Call QueryWellNumber(ECLTargetArg, iWell)

                                    thisWellTarg = getActiveWellName(iWell)

                                    thisWellTarg = setWellName(thisWellTarg)

                                    Call TransLateTokenToImex(0, 0, 0, thisWellTarg, thisComment, nArg, thisField _
                                                             , zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTokenFields, jTokenPos, qLine)

                                    thisWellTarg = thisList(nKeyWord + 1)
                                    ' Only modes mapped to STO or GRAT get a unit conversion; the
                                    ' BHF, BHP and WHP values are written as they appear in the
                                    ' record.
                                    If (String.IsNullOrEmpty(thisType) = False) Then
                                        CnvrtValue = convertValue(thisType, "", zUnits_G, CDbl(thisWellTarg))
                                        thisWellTarg = CnvrtValue.ToString
                                    End If

                                    Call TransLateTokenToImex(0, 0, 0, thisWellTarg, thisComment, nArg, thisField _
                                                             , zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTokenFields, jTokenPos, qLine)

                                End If

                            End If

                        Next k

                    End If

                    ' Clearing the buffer starts the next record fresh after a terminated one.
                    thisArgLine = ""

                End If

                Call FlagLineAsTransLated(j, nTrans, qLine)

skip1:
            Next j

        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWLISTARG", qLine)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Parses each record, fills missing fields from defArgList through upDateArguments, and finds
    ''' the wells matching the name in the first field. For each match, it emits *GLIFT *RATE with
    ''' the well name, followed by the rate taken from the third field.
    ''' </summary>
    Public Sub TransLateEclipseKeyWLIFTOPT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim thisLine As String
        Dim thisArgLine As String
        Dim thisField As String
        Dim thisComment As String
        Dim WellNameRoot As String
        Dim WellNameTail As String
        Dim checkArgLine As String
        Dim rateString As String
        Dim Rate As Double
        Dim iWell As Integer
        Dim j As Integer
        Dim nFields As Integer
        Dim nRoot As Integer
        Dim nTokenFields As Integer
        Dim jTokenPos As Integer
        Dim qWellNameTail As Boolean
        Dim jPos1 As Integer
        Dim jPos2 As Integer
        Dim nKey As Integer
        Dim qLine As Boolean
        Dim qMatch As Boolean
        Dim nArg As Integer
        Dim i As Integer
        Dim targetName As String
        Dim targetWell As String

        Dim thisList() As String
        Dim testList() As String
        Dim defArgList() As String

        qOK = False
        On Error GoTo ErrorHandler

        rateString = ""
        thisArgLine = ""
        thisComment = ""
        thisField = ""
        targetName = ""
        thisLine = ""
        WellNameRoot = ""
        WellNameTail = ""
        targetWell = ""

        ReDim thisList(4)
        ReDim testList(4)
        ReDim defArgList(4)

        ' There is one default per field position; upDateArguments combines them with the parsed
        ' fields into the five-entry testList.
        defArgList(0) = "*"
        defArgList(1) = "'YES'"
        defArgList(2) = "*"
        defArgList(3) = "1.0"
        defArgList(4) = "0.0"

        nArg = 0

        Call getEclipseKeywordLimits(iPos, jPos2, jPos1, nKey, nFields, qLine)

        Call FlagKeywordAsTransLated(iPos, jPos2, nTrans, nTransKey, qLine)

        If (nFields > 0) Then

            For j = jPos1 To nKey

                thisLine = zEclipse_AG(j - 1)

                If (checkIfCommentLine(thisLine) = True) Then

                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qLine)

                    GoTo skip1

                End If

                Call processEclipseArgumentLine(thisLine, thisList, iWell, qLine)

                If (iWell > 0) Then

                    Call upDateArguments(thisList, iWell, defArgList, 5, testList, qLine)

                    targetName = testList(0)

                    Call getNameRoot(targetName, WellNameRoot, nRoot, qWellNameTail)

                    For i = 1 To nWellNames_G

                        Call getWellNames(i, qWellNameTail, nRoot, targetName, WellNameTail, qLine)

                        If (WellNameTail = WellNameRoot) Then

                            ' The emitted name is the matched well's active name, not the pattern
                            ' from the record.
                            thisArgLine = "*GLIFT *RATE " & setWellName(getActiveWellName(i))

                            Call TransLateTokenToImex(0, 0, 0, thisArgLine, thisComment, nArg, thisField _
                                                     , zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTokenFields, jTokenPos, qLine)

                            Rate = CDbl(testList(2))
                            ' In FIELD units the rate is scaled by 1000 without calling
                            ' convertValue, so 1.5 is written as 1500.
                            If (zUnits_G = "FIELD") Then Rate = 1000 * Rate
                            thisArgLine = Rate.ToString

                            Call TransLateTokenToImex(0, 0, 0, thisArgLine, thisComment, nArg, thisField _
                                                     , zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTokenFields, jTokenPos, qLine)

                            ' A plain well name stops the scan at its first match; a root pattern
                            ' keeps scanning for more wells.
                            If qWellNameTail = False Then
                                Exit For
                            End If

                        End If

                    Next i

                End If

                Call FlagLineAsTransLated(j, nTrans, qLine)
skip1:
            Next j

        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWLIFTOPT", qLine)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Reads a well or list name, a multiplier and up to three location filters. With no filters,
    ''' or filters that are all "*", each matched well gets a two-line *SETPI *MULT entry.
    ''' Otherwise, the multiplier is applied to the column-5 value of every matching perforation in
    ''' vWellPerfData_AG, and the result is recorded through UpdatePerfList.
    ''' </summary>
    Public Sub TransLateEclipseKeyWPIMULT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim thisLine As String
        Dim thisArgLine As String
        Dim thisField As String
        Dim WellNameTail As String
        Dim thisID As String
        Dim checkArgLine As String
        Dim rateString As String
        Dim Rate As Double
        Dim iWell As Integer
        Dim nRoot As Integer
        Dim nperf As Integer
        Dim iPerf As Integer
        Dim iWellPerf As Integer
        Dim j As Integer
        Dim nFields As Integer
        Dim qWellNameTail As Boolean
        Dim jPos1 As Integer
        Dim jPos2 As Integer
        Dim nKey As Integer
        Dim qLine As Boolean
        Dim qMatch As Boolean
        Dim nArg As Integer
        Dim i As Integer
        Dim targetName As String
        Dim targetWell As String

        Dim thisList() As String
        Dim testList() As String
        Dim writeList() As String
        Dim thisWloc As String
        Dim thisRop As String
        Dim thisCf As String
        Dim thisWstr As String
        Dim I1 As String
        Dim J1 As String
        Dim jb1 As String
        Dim thisKb As String
        Dim thisSkin As String
        Dim thisDpacc As String
        Dim thisNpn As String
        Dim thisWp As String
        Dim thisJam As String
        Dim thisGeo As String
        Dim thisPin As String
        Dim thisD As String
        Dim targetType As String
        Dim perfKeyWord As String
        Dim perfCF As String
        Dim Mult As Boolean
        Dim Cnvrt As Boolean

        Dim perfString As String

        Dim qMatchO As Boolean
        Dim qMatchTarget As Boolean

        Dim thisWO As String

        Dim CnvString1() As String

        qOK = False
        On Error GoTo ErrorHandler

        perfString = ""

        writeList = New String(1) {}

        thisWstr = ""

        thisID = ""
        thisWloc = ""
        thisRop = ""
        thisCf = ""
        thisWstr = ""
        thisWp = ""
        thisJam = ""
        thisGeo = ""
        thisSkin = ""
        thisDpacc = ""
        thisNpn = ""

        thisArgLine = ""
        thisField = ""
        targetName = ""
        thisLine = ""
        thisWO = ""
        targetWell = ""
        WellNameTail = ""

        ReDim thisList(0)
        ReDim testList(1)


        Call getEclipseKeywordLimits(iPos, jPos2, jPos1, nKey, nFields, qLine)

        Call FlagKeywordAsTransLated(iPos, jPos2, nTrans, nTransKey, qLine)

        If (nFields > 0) Then

            For j = jPos1 To nKey

                thisArgLine = zEclipse_AG(j - 1)

                If (checkIfCommentLine(thisArgLine) = True) Then

                    Call TransLateCommentsToImex(qComments, j + 1, j, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qLine)

                    GoTo skip1

                End If

                Call processEclipseArgumentLine(thisArgLine, testList, iWell, qLine)

                If (iWell > 0) Then


                    ' qMatchO stays True only when fields 3 to 5 are absent or all "*". A record
                    ' with fields P1 and 2.0 uses *SETPI *MULT, while P1 2.0 10 sends the record
                    ' to the per-perforation path.
                    qMatchO = True

                    If (iWell > 2) Then

                        If (iWell >= 3) Then
                            targetType = testList(2)
                        Else
                            targetType = "*"
                        End If

                        If targetType <> "*" Then
                            qMatchO = False
                        End If

                        If (iWell >= 4) Then
                            targetName = testList(3)
                        Else
                            targetName = "*"
                        End If

                        If targetName <> "*" Then
                            qMatchO = False
                        End If

                        If (iWell >= 5) Then
                            perfKeyWord = testList(4)
                        Else
                            perfKeyWord = "*"
                        End If

                        If perfKeyWord <> "*" Then
                            qMatchO = False
                        End If

                    End If

                    ' checkWellList expands the first field into nperf names in thisList, so a
                    ' list name can fan out to several wells.
                    Call checkWellList(testList(0), thisList, nperf, qOK)

                    For iPerf = 1 To nperf

                        testList(0) = thisList(iPerf - 1)

                        targetWell = testList(0)

                        ' The Boolean returned here later decides whether the well scan continues
                        ' after a match.
                        qMatch = WellNameRoot(targetWell, WellNameTail, nRoot)

                        For i = 1 To nWellNames_G

                            Call getWellNames(i, qMatch, nRoot, targetWell, thisWO, qLine)

                            If (thisWO = WellNameTail) Then

                                If (qMatchO = True) Then

                                    ' The multiplier is written as the text given in the record,
                                    ' without conversion.
                                    writeList(0) = "*SETPI  *MULT  " + setWellName(getActiveWellName(i))
                                    writeList(1) = testList(1)


                                    Call InsertLines(writeList, 2, 7, qLine)

                                Else
                                    ' Column 19 of vWellData_AG holds the perforation count for
                                    ' well i, and vWellPerfData_AG is indexed by column,
                                    ' perforation and well.
                                    nArg = CInt(vWellData_AG(19, i - 1))

                                    For iWellPerf = 1 To nArg

                                        I1 = CStr(vWellPerfData_AG(0, iWellPerf - 1, i - 1))
                                        J1 = CStr(vWellPerfData_AG(1, iWellPerf - 1, i - 1))
                                        jb1 = CStr(vWellPerfData_AG(2, iWellPerf - 1, i - 1))
                                        qMatchTarget = False
                                        ' A "*" filter matches any value, and a perforation
                                        ' qualifies only when all three filters match.
                                        If I1 = targetType Or targetType = "*" Then
                                            If J1 = targetName Or targetName = "*" Then
                                                If jb1 = perfKeyWord Or perfKeyWord = "*" Then
                                                    qMatchTarget = True
                                                End If
                                            End If
                                        End If

                                        ' A non-numeric multiplier skips every perforation without
                                        ' any output.
                                        If (IsNumeric(testList(1)) And qMatchTarget = True) Then

                                            ' The well is added to the local well list, and
                                            ' qNewPerf_G is raised so later steps know perforation
                                            ' data changed.
                                            Call UpdateLocalWellList(getActiveWellName(i), zWellList_AG, iWellList_AG, nWellList_G)
                                            qNewPerf_G = True

                                            thisRop = CStr(vWellPerfData_AG(4, iWellPerf - 1, i - 1))

                                            ' A "*" or non-positive value is replaced by "1"
                                            ' before being passed on.
                                            If (thisRop = "*") Then
                                                thisRop = "1"
                                            Else
                                                If (CDbl(thisRop) <= 0) Then
                                                    thisRop = "1"
                                                End If
                                            End If

                                            thisCf = CStr(vWellPerfData_AG(3, iWellPerf - 1, i - 1))
                                            thisKb = CStr(vWellPerfData_AG(5, iWellPerf - 1, i - 1))
                                            thisWp = CStr(vWellPerfData_AG(9, iWellPerf - 1, i - 1))
                                            thisSkin = CStr(vWellPerfData_AG(7, iWellPerf - 1, i - 1))
                                            thisDpacc = CStr(vWellPerfData_AG(12, iWellPerf - 1, i - 1))
                                            thisNpn = CStr(vWellPerfData_AG(13, iWellPerf - 1, i - 1))
                                            thisGeo = CStr(vWellPerfData_AG(14, iWellPerf - 1, i - 1))
                                            thisPin = CStr(vWellPerfData_AG(21, iWellPerf - 1, i - 1))

                                            If IsNumeric(thisKb) Then
                                                ' With a multiplier other than 1, a positive value
                                                ' is scaled, so 200 with 0.5 gives 100. A zero or
                                                ' negative value is replaced by the multiplier
                                                ' itself, so 0 with 3 gives 3.
                                                If Val(testList(1)) <> 1 Then

                                                    Dim thisK1 As Double
                                                    Dim thisKb1 As Double

                                                    thisK1 = Val(thisKb)

                                                    If (thisK1 < 0) Or (thisK1 = 0) Then
                                                        thisKb = testList(1)
                                                    Else

                                                        thisKb1 = thisK1 * Val(testList(1))
                                                        thisKb = thisKb1.ToString
                                                    End If

                                                    ' perfString has the form " I J K value rop [wp]
                                                    ' *cf" and replaces thisGeo for this call only; with
                                                    ' a multiplier of 1, the stored value is passed
                                                    ' instead.
                                                    perfString = " " & I1 & " " & J1 & " " & jb1

                                                    perfString = perfString & " " & thisKb
                                                    perfString = perfString & " " & thisRop

                                                    If IsNumeric(thisWp) Then
                                                        perfString = perfString & " " & thisWp
                                                    End If
                                                    perfString = perfString & " *" & thisCf

                                                    thisGeo = perfString

                                                End If

                                                ' UpdatePerfList is reached for every matching
                                                ' perforation whose column-5 value is numeric,
                                                ' including when the multiplier is 1.
                                                perfCF = "*K"

                                                Call UpdatePerfList(getActiveWellName(i), I1, J1, jb1, thisCf, thisKb, thisRop _
                                                                    , thisSkin, thisWp, perfCF, thisDpacc, thisNpn _
                                                                    , thisGeo, thisPin, "", "", "")

                                            End If

                                        End If

                                    Next iWellPerf

                                End If

                                ' When qMatch is False, only the first matching well is processed.
                                If qMatch Then

                                Else
                                    Exit For

                                End If

                            End If
                        Next i

                    Next iPerf

                End If

                ' Non-comment lines are marked as translated even when no well or perforation
                ' matched.
                Call FlagLineAsTransLated(j, nTrans, qLine)

skip1:
            Next j

        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWPIMULT", qLine)
        Resume ExitHere
    End Sub

End Module
