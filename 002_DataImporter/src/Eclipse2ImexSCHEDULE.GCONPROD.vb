' Translates the GCONPROD schedule keyword into IMEX group production controls. Each data line is
' split into items, merged with the defaults in zMask, and matched against the global group list.
' Matching groups get a *GCONP line with a *GTARGET or *MAX rate limit, and a *GUIDEP line when a
' positive guide rate with a known phase is given. All output lines go into the local buffer
' zImex. Comment lines inside the keyword go to the comment translator instead. After the last
' line, checkGroups runs and the buffer is passed in one block to TransLateLines.
Imports DataImporter.ECLipse2Imex
Imports DataImporter.getEclipseData
Imports DataImporter.s3dllext

Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' qOK is False until the whole keyword, including the final TransLateLines call, has run
    ''' without error. The caller can test it to tell a full translation from one cut short by the
    ''' error handler.
    ''' </summary>
    Public Sub TransLateEclipseKeyGCONPROD(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)


        '   Translate all items of the Eclipse Keyword
        '   GCONPROD

        qOK = False
        ' Any runtime error jumps to errHandler, which logs it and leaves through Finish with qOK
        ' still False. This includes CDbl on a non-numeric rate and Substring on a control item
        ' shorter than two characters. Lines already buffered in zImex are then never written.
        On Error GoTo errHandler


        Dim nKeyLen, iStart, i, iStop, nArgs, nLines, iMax As Integer
        Dim nLineArgs, j As Integer
        Dim qTodo, qRoot As Boolean
        Dim value As Double

        Dim Keyword, zLine, Line, zee, zBlank As String
        '
        Dim zWellOrWellSet, zLineOut, dumm1 As String
        Dim zWell, zGroupName, zRootName, zListName As String
        Dim zLimit, zConstraint, zTargetType As String
        Dim zImexValue, ratio, zRatioArg As String
        Dim jG, jW As Integer
        Dim zGroupNames() As String

        Dim zGConPProd() As String

        Dim zImex() As String
        Dim zMask() As String
        Dim nBig, nUsed As Integer

        zLineOut = ""
        zLine = ""
        zLimit = ""
        zTargetType = ""
        zGroupName = ""
        zWellOrWellSet = ""
        zBlank = ""
        zConstraint = ""
        zImexValue = ""
        zRootName = ""
        zListName = ""
        ratio = ""
        zRatioArg = ""

        ' zGroupNames, zGConPProd and zMask hold the 15 items of one GCONPROD line (indexes 0 to
        ' 14). zImex holds up to 100 output lines.
        zGroupNames = New String(14) {}
        zGConPProd = New String(14) {}
        zMask = New String(14) {}
        zImex = New String(99) {}
        '
        nUsed = 0
        ' nBig is passed to recordItem as the buffer size and matches the 100 slots of zImex.
        ' nUsed counts the lines recorded so far.
        nBig = 100
        '
        '                1   2     3        4      5        6     7     8    9    10    11
        '                2   3     4        5      6        7     8     9    10   11    12
        ' GCONPROD     'G3'  'OIL' 10* 'LIQUID' 1000*   1*   200* 'RATE' 'RESV'  9*

        zMask(0) = "*"
        ' A line that leaves the control mode out or defaults it gets "NONE". Its first two
        ' letters "NO" contain N, so it takes the no-limit branch and no *GCONP is written.
        zMask(1) = "NONE"
        ' Rate items 2 to 5 default to "1.0E+20". CDbl always parses this, so a chosen rate that
        ' is defaulted still converts instead of raising an error.
        zMask(2) = "1.0E+20"
        zMask(3) = "1.0E+20"
        zMask(4) = "1.0E+20"
        zMask(5) = "1.0E+20"
        zMask(6) = "NONE"
        zMask(7) = "YES"
        zMask(8) = "*"
        ' A blank default for the guide-rate phase trims to "", matches no phase branch, and so
        ' gives no *GUIDEP line.
        zMask(9) = " "
        ' Ratio items 10 to 12 default to "*". That makes ratio equal "*" below, so defaulted
        ' lines get *GTARGET rather than *MAX.
        zMask(10) = "*"
        zMask(11) = "*"
        zMask(12) = "*"
        zMask(13) = "1.0E+20"
        zMask(14) = "1.0E+20"


        ' Supplies the range of lines that belong to this keyword (iStop to nLines) and the
        ' argument count nArgs for the keyword at iPos.
        Call getEclipseKeywordLimits(iPos, iStart, iStop, nLines, nArgs, qTodo)


        '   flag keyword as translated etc
        Call FlagKeywordAsTransLated(iPos, iStart, nTrans, nTransKey, qTodo)

        ' With no arguments nothing is buffered, nUsed stays 0, no output is written, and qOK
        ' still ends True.
        If nArgs > 0 Then

            '   Loop over lines
            For i = iStop To nLines

                ' The line store is indexed from zero, so line i is read from element i - 1.
                zLine = zEclipse_AG(i - 1)

                If checkIfCommentLine(zLine) Then

                    '   Line is a comment on GCONPROD
                    '   convert to Imex 

                    Call TransLateCommentsToImex(qComments, i + 1, i, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qTodo)


                Else

                    '   Process the keyword line

                    Call processEclipseArgumentLine(zLine, zGConPProd, nLineArgs, qTodo)

                    ' A line that yields no items skips the group matching. It is still flagged as
                    ' translated below.
                    If nLineArgs > 0 Then

                        '   Overwrite defaults with values from GCONPROD entry 
                        Call upDateArguments(zGConPProd, nLineArgs, zMask, 15, zGroupNames, qTodo)
                        '
                        zGroupName = zGroupNames(0)
                        '
                        '   Extract just the name, non-wildcard root
                        Call getNameRoot(zGroupName, zRootName, jW, qRoot)

                        '   is this name in the large list of Groups
                        For j = 1 To nGroupNames_G
                            ' The list name for index j is compared with the root name. When qRoot
                            ' is set, every group in the list that matches can produce output, not
                            ' just the first.
                            Call getGroupNames(j, qRoot, jW, zGroupName, zListName, qTodo)
                            If zListName = zRootName Then
                                '
                                zLimit = zGroupNames(1).Substring(0, 2).Trim
                                ' Branches are tested in order on the first two letters (zLimit)
                                ' or the first three (zTargetType) of the control mode, so the
                                ' order decides overlaps. For example, "ORAT" gives "OR", which
                                ' contains O, so it is oil. "WRAT" gives "WRA", which contains WR,
                                ' so it is water. "NONE" gives "NO" and is caught by the N test
                                ' first.
                                zTargetType = zGroupNames(1).Substring(0, 3).Trim

                                If InStr(1, zLimit, "N") > 0 Then
                                    '   No limit
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                    '
                                ElseIf InStr(1, zLimit, "O") > 0 Then
                                    '   Maximum oil rate 
                                    zConstraint = "*STO "
                                    zImexValue = zGroupNames(2)
                                    ' Values are converted from the Eclipse unit set in zUnits_G.
                                    ' Oil, water and liquid pass the "STO" tag to convertValue,
                                    ' while gas passes "GRAT".
                                    value = CDbl(zImexValue)
                                    zee = "STO" : dumm1 = ""
                                    value = convertValue(zee, dumm1, zUnits_G, value)
                                    zImexValue = value.ToString
                                    ratio = ""
                                    '
                                ElseIf InStr(1, zTargetType, "WR") > 0 Then
                                    '   Maximum water rate 
                                    zConstraint = "*STW "
                                    zImexValue = zGroupNames(3)
                                    value = CDbl(zImexValue)
                                    dumm1 = "STO" : zee = ""
                                    value = convertValue(dumm1, zee, zUnits_G, value)
                                    zImexValue = value.ToString
                                    ' A ratio item that is neither empty nor "*" switches the output
                                    ' keyword from *GTARGET to *MAX. Only the oil branch clears ratio,
                                    ' so the other limits give *GTARGET only when their item comes
                                    ' back empty or defaulted.
                                    ratio = zGroupNames(10)
                                    '
                                ElseIf InStr(1, zLimit, "G") = 1 Then
                                    '   Maximum gas rate 
                                    zConstraint = "*STG "
                                    zImexValue = zGroupNames(4)
                                    value = CDbl(zImexValue)
                                    dumm1 = "GRAT" : zee = ""
                                    value = convertValue(dumm1, zee, zUnits_G, value)
                                    zImexValue = value.ToString
                                    ' The gas and liquid limits take their ratio items from 11 and
                                    ' 12, just as water uses item 10.
                                    ratio = zGroupNames(11)
                                    '
                                ElseIf InStr(1, zLimit, "L") = 1 Then
                                    '   Maximum liquid rate 
                                    zConstraint = "*STL "
                                    zImexValue = zGroupNames(5)
                                    value = CDbl(zImexValue)
                                    dumm1 = "STO" : zee = ""
                                    value = convertValue(dumm1, zee, zUnits_G, value)
                                    zImexValue = value.ToString
                                    ratio = zGroupNames(12)
                                    '
                                ElseIf InStr(1, zTargetType, "RE") > 0 Then
                                    ' reservoir fluid volume !!! !!!
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                    '
                                ElseIf InStr(1, zLimit, "P") > 0 Then
                                    '   voidage
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                    '
                                ElseIf InStr(1, zTargetType, "WG") > 0 Then
                                    '   wet gas rate 
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                    '
                                ElseIf InStr(1, zLimit, "C") > 0 Then
                                    '   Combined limits !!!  !!!
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                    '
                                ElseIf InStr(1, zLimit, "F") > 0 Then
                                    '   Fluid rate !!!  !!!
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                    '
                                Else
                                    '   Not recognised !!! !!!
                                    zConstraint = ""
                                    zImexValue = ""
                                    ratio = ""
                                End If

                                ' Example: an ORAT line for group G3 with an oil rate of 1000 and
                                ' default ratios records "*GCONP " plus setWellName(G3). It then
                                ' records "*GTARGET *STO  " plus the converted 1000 plus " *CONT".
                                If Not String.IsNullOrEmpty(zConstraint) Then
                                    '
                                    zLineOut = "*GCONP " & setWellName(zGroupName)
                                    Call recordItem(zLineOut, zImex, nUsed, nBig, qTodo)
                                    '
                                    If ratio = "" Or ratio = "*" Then
                                        zWellOrWellSet = "*GTARGET "
                                    Else
                                        zWellOrWellSet = "*MAX "
                                    End If
                                    '
                                    zBlank = " *CONT"
                                    ' zConstraint already ends in a space, so the extra " " leaves
                                    ' two spaces before the value.
                                    zLineOut = zWellOrWellSet & zConstraint & " " & zImexValue & zBlank
                                    Call recordItem(zLineOut, zImex, nUsed, nBig, qTodo)
                                    '
                                    ' update group constraints
                                    zRatioArg = ""
                                    ' Limit constraints are registered with an empty ratio
                                    ' argument, while guide rates below pass their phase item.
                                    Call UpdateGroupConstraints(zGroupName, zWellOrWellSet, zRatioArg)
                                End If

                                '
                                '   guide rate and its phase
                                zImexValue = zGroupNames(8)
                                '
                                If zImexValue <> "*" Then
                                    ' Val returns 0 for text that does not start with a number. A
                                    ' guide rate that is zero, negative or non-numeric is
                                    ' therefore skipped, and the CDbl calls below only see values
                                    ' that start with a positive number.
                                    If Val(zImexValue) > 0 Then
                                        '
                                        zLimit = Left(zGroupNames(9), 2).Trim
                                        ' Left, unlike Substring above, accepts strings shorter
                                        ' than the requested length. A one-letter phase therefore
                                        ' gives a one-letter key instead of an error. "OIL"
                                        ' matches OI, "WAT" matches WA, "GAS" starts with G and
                                        ' "LIQ" contains L.
                                        zTargetType = Left(zGroupNames(9), 3).Trim
                                        '
                                        If InStr(1, zTargetType, "OI") > 0 Then
                                            '   oil guide rate 
                                            zConstraint = "*STO "
                                            value = CDbl(zImexValue)
                                            dumm1 = "STO" : zee = ""
                                            value = convertValue(dumm1, zee, zUnits_G, value)
                                            zImexValue = value.ToString
                                            '
                                        ElseIf InStr(1, zTargetType, "WA") > 0 Then
                                            ' water guide rate 
                                            zConstraint = "*STW "
                                            value = CDbl(zImexValue)
                                            dumm1 = "STO" : zee = ""
                                            value = convertValue(dumm1, zee, zUnits_G, value)
                                            zImexValue = value.ToString
                                            '
                                        ElseIf InStr(1, zLimit, "G") = 1 Then
                                            ' gas guide rate 
                                            zConstraint = "*STG "
                                            value = CDbl(zImexValue)
                                            dumm1 = "GRAT" : zee = ""
                                            value = convertValue(dumm1, zee, zUnits_G, value)
                                            zImexValue = value.ToString
                                            '
                                        ElseIf InStr(1, zLimit, "L") > 0 Then
                                            ' liquid (oil + water) guide rate 
                                            zConstraint = "*STL "
                                            value = CDbl(zImexValue)
                                            dumm1 = "STO" : zee = ""
                                            value = convertValue(dumm1, zee, zUnits_G, value)
                                            zImexValue = value.ToString
                                            '
                                        ElseIf InStr(1, zLimit, "R") > 0 Then
                                            '   reservoir volume guide rate !!!!!! 
                                            zConstraint = ""
                                            '
                                        ElseIf InStr(1, zTargetType, "WG") > 0 Then
                                            ' wet gas guide rate  !!!! 
                                            zConstraint = ""
                                            '
                                        ElseIf InStr(1, zLimit, "C") > 0 Then
                                            '   combined  !!!
                                            zConstraint = ""
                                            '
                                        ElseIf InStr(1, zLimit, "I") > 0 Then
                                            '   injection voidage guide rate !!!!!!!!!!!
                                            zConstraint = ""
                                        ElseIf InStr(1, zLimit, "P") > 0 Then
                                            '   potential guide rate !!!!!!
                                            zConstraint = ""
                                        ElseIf InStr(1, zLimit, "F") > 0 Then
                                            '   formula guide rate !!!!
                                            zConstraint = ""
                                        Else
                                            '   Not recognised
                                            zConstraint = ""
                                        End If
                                        '
                                        If Not String.IsNullOrEmpty(zConstraint) Then
                                            ' Example: an oil guide rate of 200 for G3 records
                                            ' "*GUIDEP *STO  " plus the group name plus " " plus
                                            ' the converted 200. The constraint keeps its trailing
                                            ' space, so there are two spaces before the name.
                                            zLineOut = "*GUIDEP " & zConstraint & " " & setWellName(zGroupName) & " " & zImexValue
                                            Call recordItem(zLineOut, zImex, nUsed, nBig, qTodo)
                                            '
                                            ' update group constraints
                                            zWellOrWellSet = "*MAX"
                                            ' The raw phase item is passed on so the guide-rate
                                            ' constraint is registered under *MAX together with
                                            ' its phase.
                                            zRatioArg = zGroupNames(9)
                                            Call UpdateGroupConstraints(zGroupName, zWellOrWellSet, zRatioArg)
                                        End If
                                    End If
                                End If
                                '
                                If Not qRoot Then
                                    '   exit the group loop
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    '   flag line as translated
                    Call FlagLineAsTransLated(i, nTrans, qTodo)

                End If

            Next

        End If


        '   record the IMEX keyword in the keword sequende under "GCONPROD"

        If nUsed > 0 Then
            '   check to see if any groups have no constraints
            checkGroups(qTodo)
            ' checkGroups runs before the buffered lines are written, and only when at least one
            ' line was recorded. The lines from 1 to nUsed are then written in a single call.
            Call TransLateLines(zImex, 1, nUsed, 7, qTodo)
        End If

        ' Only reached when no error occurred, so a True qOK means every line of the keyword was
        ' handled.
        qOK = True

Finish:
        Exit Sub

errHandler:
        ' The error text is logged with the routine's name. The keyword is already flagged as
        ' translated, and any lines flagged before the error stay flagged.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyGCONPROD", qTodo)

        ' Resume Finish clears the error state and leaves without running the qOK = True step.
        Resume Finish

    End Sub

End Module
