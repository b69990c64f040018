' Converts the data lines of an Eclipse WCONINJH keyword into Imex injector well text and records
' each line's injection rate and pressure in the per-well history table xFHF_AG. The keyword's
' line range is found and flagged first. Each line is then either passed on as a comment, or
' parsed, padded with defaults and matched against the known well names. For wells whose type
' value is not negative, the line becomes *INJECTOR, *INCOMP, *OPERATE and status text. Old wells
' that need a new constraint are queued in a local table, which is handed to UpdateTargetList only
' once, after every line is done. Any runtime error goes to the handler, which logs it and leaves
' qOK False.
Imports DataImporter.ECLipse2Imex
Imports DataImporter.getEclipseData
Imports DataImporter.getImexData
Imports DataImporter.Ecl2ImexGlobals
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices

Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' qOK is cleared on entry and set True only when every line has been handled without a runtime
    ''' error; nTrans and nTransKey are passed on to the flagging and comment routines.
    ''' </summary>
    Public Sub TransLateEclipseKeyWCONINJH(ByRef qComments As Boolean,
                                       ByRef iPos As Integer,
                                       ByRef nTrans As Integer,
                                       ByRef nTransKey As Integer,
                                       ByRef qOK As Boolean)

        Dim iStart As Integer
        Dim iEnd As Integer
        Dim iStep As Integer
        Dim iTransLated As Integer
        Dim nPos As Integer

        Dim i As Integer
        Dim ii As Integer
        Dim iL As Integer
        Dim iLast As Integer
        Dim iMisc As Integer
        Dim iCount As Integer
        Dim iType As Integer
        Dim nArgs As Integer
        Dim iVFP As Integer
        Dim iNameLength As Integer
        Dim j As Integer
        Dim k As Integer
        Dim jj As Integer
        Dim kk As Integer
        Dim dValue As Double

        Dim qTranslated As Boolean
        Dim qNewPerf As Boolean
        Dim qRecomplete As Boolean
        Dim qComplete As Boolean
        Dim qAddOperate As Boolean
        Dim qHaveOpenPerfs As Boolean
        Dim qFound As Boolean
        Dim qForward As Boolean = True
        Dim qOldWell As Boolean
        Dim qUpdateTargets As Boolean = True
        Dim qWellShut As Boolean = False
        Dim qWellNameContainsQuotes As Boolean
        Dim qFirstOperate As Boolean
        Dim qStatus As Boolean

        ' sArguments holds the parsed fields; zBuffer holds the same eight fields after missing
        ' ones are filled from zDefault. In zBuffer, slot 0 is the well name, 1 the fluid, 2 the
        ' status, 3 the rate, 4 the reference pressure and 6 the VFP table number.
        Dim sArguments(7) As String
        Dim zBuffer(7) As String
        Dim zDefault(7) As String
        Dim sSplit() As String
        Dim sTargets(2) As String
        ' sOperate collects the *OPERATE lines for one well, indexed by iTransLated - 1.
        Dim sOperate(14) As String
        Dim qFoundVFPTable As Boolean
        Dim sWell As String

        Dim zDataLine As String = ""
        Dim zNoFlo As String = ""
        Dim zRootWellName As String = ""
        Dim zNameHolder As String = ""
        Dim zShort As String = ""
        Dim zSimWellStatus As String = ""
        Dim zWellType As String = ""
        Dim zWellName As String = ""
        Dim VFPINDEX As String = ""
        Dim zNewWellName As String = ""
        Dim sNewWellName As String = ""

        ' x is the four-field row for the well definition log. z is the deferred constraint table
        ' with one column per queued well (row 0 name, row 2 fluid, row 3 rate); it starts with
        ' one column, so the first ReDim Preserve keeps its size.
        Dim x(3) As String
        Dim z(3, 0) As String

        ' nWellFound counts the columns of z in use; while it stays zero, UpdateTargetList is
        ' never called.
        Dim nWellFound As Integer
        Dim iActive As Integer

        qOK = False
        On Error GoTo ErrHandler

        ' Fields absent from a line take these values, so a line giving only a name and a fluid
        ' becomes an open well with zero rate and pressure.
        zDefault(0) = "*"
        zDefault(1) = "*"
        zDefault(2) = "'OPEN'"
        zDefault(3) = "0.0"
        zDefault(4) = "0.0"
        zDefault(5) = "0.0"
        zDefault(6) = "0"
        zDefault(7) = "0.0"

        'Find limits of keyword
        Call getEclipseKeywordLimits(iPos, nPos, iStart, iEnd, iStep, qStatus)
        'Take a look at this!
        Call FlagKeywordAsTransLated(iPos, nPos, nTrans, nTransKey, qStatus)

        ' Lines are visited one at a time from iStart to iEnd whatever the step size; a step that
        ' is not positive skips the body, although the keyword has already been flagged as
        ' translated.
        If iStep > 0 Then
            For i = iStart To iEnd

                ' zEclipse_AG is zero-based while i counts lines from one.
                zDataLine = zEclipse_AG(i - 1)
                If checkIfCommentLine(zDataLine) Then
                    'Found a comment - translate to *COMMENTS
                    Call TransLateCommentsToImex(qComments, i + 1, i, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qStatus)
                Else
                    Call processEclipseArgumentLine(zDataLine, sArguments, nArgs, qStatus)
                    If nArgs > 0 Then

                        Call upDateArguments(sArguments, nArgs, zDefault, 8, zBuffer, qStatus)

                        '*****************************************************************************
                        'Check to see if we will model this well
                        '*****************************************************************************
                        zWellName = zBuffer(0)
                        'Look for matching well name
                        If nWellNames_G > 0 Then

                            ' Wells are matched by name root, so every registered name whose root
                            ' equals this line's root is processed, and one line can apply to
                            ' several wells.
                            qWellNameContainsQuotes = WellNameRoot(zWellName, zRootWellName, iNameLength)

                            For iL = 1 To nWellNames_G
                                Call getWellNames(iL, qWellNameContainsQuotes, iNameLength, _
                                   zNewWellName, zNameHolder, qStatus)
                                If zRootWellName <> zNameHolder Then Continue For

                                'Check if this is a producer or injector
                                iType = vWellData_AG(19, iL - 1)
                                ' Column 19 of the well data decides the branch; a negative value
                                ' falls into the empty production branch, so no well text is
                                ' written, but the history block below still records the line.
                                If iType >= 0 Then       'injection well
                                    '******************************************************************************
                                    'Have an injection well
                                    '******************************************************************************
                                    If QE300_G = True Then
                                        ' QE300_G selects the injector header without *MOBWEIGHT.
                                        sTargets(0) = "*INJECTOR "
                                    Else
                                        sTargets(0) = "*INJECTOR *MOBWEIGHT "
                                    End If

                                    ' The first two characters are tested for O, then G, then W,
                                    ' so "GAS" gives *GAS. A fluid with none of these letters
                                    ' leaves zNoFlo and zWellType as set by the previous line, and
                                    ' a field shorter than two characters raises an error that
                                    ' ends in the handler.
                                    zShort = zBuffer(1).Substring(0, 2).Trim
                                    'Only fetch first character of injected fluid
                                    If InStr(1, zShort, "O") > 0 Then
                                        zNoFlo = "*OIL"
                                        zWellType = "INJO"
                                    ElseIf InStr(1, zShort, "G") > 0 Then
                                        zNoFlo = "*GAS"
                                        zWellType = "INJG"
                                    ElseIf InStr(1, zShort, "W") > 0 Then
                                        zNoFlo = "*WATER"
                                        zWellType = "INJW"
                                    End If

                                    ' A True result from UpdateWellTypes raises the shared
                                    ' qNewPerf_G flag and adds the well to the local well list.
                                    qOldWell = UpdateWellTypes(zWellName, zWellType)
                                    If qOldWell Then
                                        qNewPerf_G = True
                                        Call UpdateLocalWellList(zWellName, zWellList_AG, iWellList_AG, nWellList_G)
                                    End If

                                    'fluid flow/enthalpy
                                    sTargets(1) = "*INCOMP " & zNoFlo

                                    ' The pressure is converted in place, so the history block
                                    ' below stores the converted value.
                                    If IsNumeric(zBuffer(4)) Then        'injection reference pressure
                                        dValue = CDbl(zBuffer(4))
                                        dValue = ConvertValue("PRES", "", zUnits_G, dValue)
                                        zBuffer(4) = dValue.ToString
                                    End If

                                    If IsNumeric(zBuffer(5)) Then        'temperature
                                        dValue = CDbl(zBuffer(5))
                                        dValue = ConvertValue("PRES", "", zUnits_G, dValue)
                                        zBuffer(5) = dValue.ToString
                                    End If

                                    ' The loop runs twice, but its test holds only on the first
                                    ' pass (iLast = 1), so exactly one constraint is built and
                                    ' iTransLated leaves as 1. Oil and water rates convert as STO
                                    ' and gas and solvent as GRAT; a water rate of 500 becomes
                                    ' "*OPERATE *MAX *STW " plus the converted 500. dValue then
                                    ' holds that converted rate for the status test.
                                    iTransLated = 0
                                    iMisc = 4
                                    iLast = 1
                                    Do
                                        qTranslated = False
                                        If (iMisc = 4 And iLast = 1) Or qTranslated Then
                                            'Inject constrainst
                                            iTransLated = iTransLated + 1
                                            If zNoFlo = "*OIL" Then
                                                dValue = CDbl(zBuffer(3))
                                                dValue = ConvertValue("STO", "", zUnits_G, dValue)
                                                zBuffer(3) = dValue.ToString
                                                sOperate(iTransLated - 1) = "*OPERATE *MAX *STO " & zBuffer(3)
                                            ElseIf zNoFlo = "*GAS" Then
                                                dValue = CDbl(zBuffer(3))
                                                dValue = ConvertValue("GRAT", "", zUnits_G, dValue)
                                                zBuffer(3) = dValue.ToString
                                                sOperate(iTransLated - 1) = "*OPERATE *MAX *STG " & zBuffer(3)
                                            ElseIf zNoFlo = "*WATER" Then
                                                dValue = CDbl(zBuffer(3))
                                                dValue = ConvertValue("STO", "", zUnits_G, dValue)
                                                zBuffer(3) = dValue.ToString
                                                sOperate(iTransLated - 1) = "*OPERATE *MAX *STW " & zBuffer(3)
                                            ElseIf zNoFlo = "*SOLVENT" Then
                                                dValue = CDbl(zBuffer(3))
                                                dValue = ConvertValue("GRAT", "", zUnits_G, dValue)
                                                zBuffer(3) = dValue.ToString
                                                sOperate(iTransLated - 1) = "*OPERATE *MAX *STS " & zBuffer(3)
                                            End If
                                        End If

                                        iLast += 1
                                    Loop While iLast <= 2

                                    'Fetch first character of injection status
                                    zShort = zBuffer(2).Substring(0, 2).Trim
                                    ' The status copies keep the leading quote of values such as
                                    ' the default 'OPEN': 'SHUT' gives "'SH", 'STOP' gives "'ST",
                                    ' and the two-character copy of 'OPEN' is "'O". A status
                                    ' shorter than three characters raises an error.
                                    zSimWellStatus = zBuffer(2).Substring(0, 3).Trim
                                    ' SHUT goes straight to *SHUTIN with no *MODELSHUT line.
                                    If InStr(1, zSimWellStatus, "SH") > 0 Or iTransLated = 0 Then
                                        'If well injector status is SHUT or starts shut we want the entire history muted
                                        'Also want to mute if stat < 0 and start not = OPEN
                                        sTargets(2) = "*SHUTIN "
                                    Else
                                        If InStr(1, zShort, "O") > 0 Then
                                            '*Keyword is open - need to check constraint and shut off if necesary
                                            sTargets(2) = "*OPEN "
                                            ' An open well whose rate converted to zero is shut.
                                            ' If checkwellstatus reports it already shut, only
                                            ' *SHUTIN is written; otherwise "*MODELSHUT name *ON"
                                            ' is written, followed by *SHUTIN on a new line.
                                            If dValue = 0 Then
                                                '*Keyword states open, but injection constraint is zero, so shut the interval in Imex
                                                checkwellstatus(zWellName, qWellShut)
                                                If qWellShut Then
                                                    sTargets(2) = "*SHUTIN "
                                                Else
                                                    sTargets(2) = "*MODELSHUT " & setWellName(zWellName) & " *ON" & Environment.NewLine &
                                                "*SHUTIN "
                                                End If
                                            End If
                                        Else
                                            'Eclipse says STOP or just omited data
                                            If InStr(1, zSimWellStatus, "ST") > 0 Then
                                                checkwellstatus(zWellName, qWellShut)
                                                If qWellShut Then
                                                    'If well has already been shut off then do nothing here
                                                    sTargets(2) = "*SHUTIN "
                                                Else
                                                    sTargets(2) = "*MODELSHUT " & setWellName(zWellName) & " *ON" & Environment.NewLine &
                                                                   "*SHUTIN "
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' The chosen status text is recorded for the well before the
                                    ' definition log is written.
                                    Call UpdateWellState(zWellName, sTargets(2), qStatus)

                                    'Update well definition log
                                    x(0) = zWellName
                                    x(1) = sTargets(2)
                                    x(2) = zNoFlo
                                    x(3) = zBuffer(3)
                                    ' The VFP number is read only when the line has more than six
                                    ' fields and the seventh is numeric. Otherwise iVFP keeps the
                                    ' value from an earlier line (0 at first), and that value is
                                    ' what gets logged and stored as property 23.
                                    If nArgs > 6 Then
                                        If IsNumeric(zBuffer(6)) Then
                                            VFPINDEX = CheckVFPINDEX("VFPINJ", zBuffer(6))
                                            iVFP = CInt(VFPINDEX)
                                        End If
                                    End If

                                    ' The flags returned here decide whether this well's targets
                                    ' are rewritten now or deferred.
                                    Call UpdateWellDefinitionLog(x, zWCONINJHWellList_AG, nWCONINJHWellList_G, "WCONINJH", iVFP.ToString, _
                                                                 qUpdateTargets, qNewPerf, qRecomplete, qAddOperate, qForward)

                                    ' A full rewrite first resets the well's operate list with
                                    ' -99999 and then adds each constraint; only the first is
                                    ' flagged, which lets UpdateOperateList treat it differently
                                    ' from the rest.
                                    If qUpdateTargets Or qNewPerf = False Or qForward = False Then
                                        'Have new well - Add targets and operating constraints
                                        Call ResetOperateList(zBuffer(0), qStatus, -99999)

                                        '-Update operating constraints
                                        For ii = 1 To iTransLated
                                            If ii = 1 Then
                                                qFirstOperate = True
                                                Call UpdateOperateList(sTargets, qFirstOperate, zBuffer(0), sOperate(ii - 1), qStatus)
                                            Else
                                                qFirstOperate = False
                                                Call UpdateOperateList(sTargets, qFirstOperate, zBuffer(0), sOperate(ii - 1), qStatus)
                                            End If
                                        Next ii
                                    End If

                                    ' When qForward is False, this block and the one above both
                                    ' run for the same well.
                                    If qUpdateTargets = False And qNewPerf = True Then
                                        'Have old well and need to add a new operate constraint - save injection constraint until after 
                                        'node pressure has been updated
                                        nWellFound += 1
                                        ' ReDim Preserve can only resize the last dimension, which
                                        ' is why queued wells are stored as columns.
                                        ReDim Preserve z(3, nWellFound - 1)

                                        z(0, nWellFound - 1) = zWellName
                                        z(2, nWellFound - 1) = zNoFlo
                                        z(3, nWellFound - 1) = zBuffer(3)
                                    End If

                                    ' The VFP number is stored as property 23 of the well named in
                                    ' the line.
                                    Call UpdateWellProperty(zBuffer(0), iVFP.ToString, 23, qStatus)

                                Else        'Production well
                                    '******************************************************************************
                                    'Have production well
                                    '******************************************************************************
                                End If

                            Next iL
                        End If
                    End If

                    'Match rates to output history
                    If nArgs > 0 Then
                        ' History matching is redone with getNameRoot and has no injector test, so
                        ' producer lines are recorded as well.
                        Call getNameRoot(zWellName, zRootWellName, iNameLength, qWellNameContainsQuotes)
                        For iL = 1 To nWellNames_G
                            Call getWellNames(iL, qWellNameContainsQuotes, iNameLength, _
                               zWellName, zNameHolder, qStatus)
                            If zNameHolder <> zRootWellName Then Continue For

                            ' A non-empty column 21 replaces the name used as the history key.
                            sNewWellName = vWellData_AG(21, iL - 1)
                            If Not String.IsNullOrEmpty(sNewWellName) Then zWellName = sNewWellName

                            ' Linear search by name; qFound is cleared at the end of each matched
                            ' well so the next search starts fresh.
                            For ii = 1 To iFHF_G
                                If xFHF_AG(ii - 1).zName = zWellName Then      'Well exists
                                    qFound = True
                                    Exit For
                                End If
                            Next

                            If qFound = False Then
                                'Have a new well. Increment counter insert a well name and initialize. Incoming name will
                                'be a formatted/trimmed or Imex-compatible well name - original Eclipse name stored elsewhere.
                                iFHF_G += 1
                                ' Capacity grows in blocks of ten. The first well creates ten
                                ' entries; when the count passes capacity, the array grows to
                                ' count + 10 entries. For example, the 11th well raises the upper
                                ' bound to 20, and the loop initializes indices 10 through 20.
                                If iFHF_G = 1 Then                  'First entry - size array and initialize
                                    'Dimension array and initialize
                                    ReDim xFHF_AG(9)
                                    For ii = 1 To 10
                                        xFHF_AG(ii - 1).Initialize()
                                    Next ii
                                Else
                                    If iFHF_G > UBound(xFHF_AG) + 1 Then    'Not first entry - check array size and initialize
                                        ReDim Preserve xFHF_AG(iFHF_G + 9)
                                        For ii = UBound(xFHF_AG) - 9 To UBound(xFHF_AG) + 1
                                            xFHF_AG(ii - 1).Initialize()
                                        Next ii
                                    End If
                                End If
                                xFHF_AG(iFHF_G - 1).zName = zWellName         'initialize well name, not used
                                xFHF_AG(iFHF_G - 1).qUsed = False               'Initialize to False - set True when have text data
                                ' New wells start with one-slot history arrays, and iTimeRates
                                ' counts the slots in use.
                                ReDim xFHF_AG(iFHF_G - 1).zTimeRates(0)           'Initialize array for storing time and text
                                ReDim xFHF_AG(iFHF_G - 1).dTimeRates(8, 0)        'Intialize array used to store dates and rate history
                                ReDim xFHF_AG(iFHF_G - 1).dWEFAC(0)               'Initialize array used to store WEFACs
                            End If

                            If iFHF_G = 0 Then Exit For
                            ' The loop leaves ii at the well's one-based position, which exists
                            ' because the well was either found or just appended.
                            For ii = 1 To iFHF_G
                                If xFHF_AG(ii - 1).zName = zWellName Then Exit For
                            Next ii
                            ' Growth happens when the slots are full. After the first line,
                            ' iTimeRates 1 exceeds UBound 0, so iCount becomes 10 and the arrays
                            ' hold ten slots; the next growth gives nineteen. Only the last
                            ' dimension of dTimeRates changes.
                            If xFHF_AG(ii - 1).iTimeRates > UBound(xFHF_AG(ii - 1).zTimeRates) Then
                                iCount = UBound(xFHF_AG(ii - 1).zTimeRates) + 10
                                ReDim Preserve xFHF_AG(ii - 1).zTimeRates(iCount - 1)
                                ReDim Preserve xFHF_AG(ii - 1).dTimeRates(8, iCount - 1)
                                ReDim Preserve xFHF_AG(ii - 1).dWEFAC(iCount - 1)
                            End If
                            xFHF_AG(ii - 1).zName = zWellName             'Insert a well name - replace unused name with same name
                            xFHF_AG(ii - 1).qUsed = True                    'Well is used
                            iCount = xFHF_AG(ii - 1).iTimeRates + 1
                            xFHF_AG(ii - 1).iTimeRates = iCount       'Increment pointer for time and rate history
                            ' The date text and the current simulation time are kept side by side,
                            ' so rows can be ordered by time later.
                            xFHF_AG(ii - 1).zTimeRates(iCount - 1) = zBuffer(1)                 'Save date
                            xFHF_AG(ii - 1).dTimeRates(0, iCount - 1) = dCurrSimulTime_G        'Save actual Eclipse time for sorting later

                            'Fill in future string for QM/QO
                            If zNoFlo = "*OIL" Then
                                xFHF_AG(ii - 1).dTimeRates(1, iCount - 1) = zBuffer(3)          'Save data
                            ElseIf zNoFlo = "*GAS" Then
                                xFHF_AG(ii - 1).dTimeRates(3, iCount - 1) = zBuffer(3)          'Save data
                            ElseIf zNoFlo = "*WATER" Then
                                xFHF_AG(ii - 1).dTimeRates(2, iCount - 1) = zBuffer(3)          'Save data
                            End If
                            If IsNumeric(zBuffer(4)) Then
                                xFHF_AG(ii - 1).dTimeRates(6, iCount - 1) = zBuffer(4)          'Save data
                            End If
                            qFound = False
                        Next iL
                    End If

                    'Flag line as translated
                    Call FlagLineAsTransLated(i, nTrans, qStatus)
                End If
            Next i
        End If

        ' Deferred constraints for all queued wells are applied in one call after every line has
        ' been read.
        If nWellFound <> 0 Then Call UpdateTargetList(z, nWellFound, qStatus)

        'If we get here then all is ok
        qOK = True

WrapUpAndExit:
        Exit Sub

' The error text is logged with the routine's name, and control resumes at the exit, so qOK stays
' False.
ErrHandler:
        Call DataImporterDebug("DEBUG", ErrorToString & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWCONINJH", qStatus)
        Resume WrapUpAndExit
    End Sub

End Module
