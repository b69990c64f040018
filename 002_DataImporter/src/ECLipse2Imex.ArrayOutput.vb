Partial Module ECLipse2Imex

    Public Sub TransLateEclipseKeyEDITNNC(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        'Translate EDITNNC keyword

        'Assume failure
        qOK = False

        ' Any runtime error jumps to the handler, which only logs it, so qOK stays False and the
        ' caller has to check it.
        On Error GoTo ErrorHandler

        Dim zKey As String = ""
        Dim zLine As String = ""
        Dim zLine2 As String = ""
        Dim zWarning As String
        Dim zArg(0) As String
        Dim i As Integer, j As Integer, k As Integer
        Dim nKeyStart As Integer, nKeyEnd As Integer
        Dim nKeyDataStart As Integer, nKeyDataEnd As Integer
        Dim nGridBlockData As Integer
        Dim nSCONNECTdata As Integer
        Dim qAxis As Boolean
        Dim iValue As Integer, DIVIZ As Integer
        Dim nArg As Integer
        Dim z() As String

        'Translate/compress array and return array name
        getEclipseData.getEclipseKeywordLimits(iPos, nKeyStart, nKeyDataStart, nKeyDataEnd, nKeyEnd, qAxis)    'Returns EclipseKeywordStart/End and EclipseKeyworddataStart/End

        FlagKeywordAsTransLated(iPos, nKeyStart, nTrans, nTransKey, qAxis)

        'Loop through data and assume it is in SCONNECT format. Compress to GRIDBLOCK format
        'Does not check for consistency
        nSCONNECTdata = 0
        ' z is sized from nKeyEnd, and at most one entry is written per data line. This holds as
        ' long as the data range lies inside the keyword's own lines.
        nGridBlockData = nKeyEnd

        If nGridBlockData > 0 Then
            ReDim z(nGridBlockData - 1)
        Else
            ReDim z(0)
        End If

        For i = nKeyDataStart To nKeyDataEnd

            ' i is 1-based and zEclipse_AG is 0-based.
            zKey = zEclipse_AG(i - 1)

            ' A line that is exactly "/" produces no entry, but it is still flagged as translated
            ' further down.
            If zKey <> "/" Then
                'Exclude end slash !!!! This could be adjusted to account for 2 slashes by counting slashes first

                'Detect and classify the keyword
                If checkIfCommentLine(zKey) Then
                    'Comment
                    'Move it to grid section
                    TransLateCommentsToImex(qComments, i + 1, i, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qAxis)

                Else
                    'Process arguments on keyword line
                    getEclipseData.processEclipseArgumentLine(zKey, zArg, nArg, qAxis)

                    ' Only zArg(0) to zArg(6) are read, so anything beyond the seventh argument is
                    ' dropped after the warning.
                    If nArg > 7 Then
                        zLine2 = "**EXACT MATCH IMPOSSIBLE - ARGUMENTS ABOVE 7th IGNORED"
                        zWarning = "WARNING: ECLIPSE KEYWORD - EDITNNC, arguments after number 7 would not be translated"
                        If Not qSilent_G Then
                            MsgBox(zWarning)
                        End If
                        DataImporterDebug("DEBUG", zWarning, qAxis)
                        TransLateToken(0, 0, 0, zLine2, "", 0, "", 2, j, k, qAxis)    'Use this to get fault
                    End If

                    zLine = ""
                    If QDPORO_G Then
                        ' CInt rounds half to even. NDIVIZ_G = 10 gives DIVIZ = 5, but NDIVIZ_G =
                        ' 5 gives 2 and NDIVIZ_G = 7 gives 4.
                        DIVIZ = CInt(NDIVIZ_G / 2)
                        ' Layers up to DIVIZ are tagged *M. Higher layers are shifted down by
                        ' DIVIZ and tagged *F, so with DIVIZ = 5, layer 7 becomes "7 - 5 = 2 *F".
                        ' A non-numeric value raises an error and leaves qOK False.
                        iValue = CInt(zArg(2))
                        If iValue <= DIVIZ Then
                            zLine = zArg(0) & " " & zArg(1) & " " & iValue.ToString & " *M"
                        Else
                            iValue = iValue - DIVIZ
                            zLine = zArg(0) & " " & zArg(1) & " " & iValue.ToString & " *F"
                        End If

                        ' The second cell uses the same split as the first.
                        iValue = CInt(zArg(5))
                        If iValue <= DIVIZ Then
                            zLine = zLine & " " & zArg(3) & " " & zArg(4) & " " & iValue.ToString & " *M"
                        Else
                            iValue = iValue - DIVIZ
                            zLine = zLine & " " & zArg(3) & " " & zArg(4) & " " & iValue.ToString & " *F"
                        End If


                    Else

                        zLine = zArg(0) & " " & zArg(1) & " " & zArg(2)
                        zLine = zLine & " " & zArg(3) & " " & zArg(4) & " " & zArg(5)
                    End If

                    'Add or multiply
                    If nArg > 6 Then
                        ' A seventh argument is written with a leading minus. Without one, the
                        ' factor 1.0 is written.
                        zLine = zLine & " -" & zArg(6)
                    Else
                        zLine = zLine & " 1.0"
                    End If

                    'Look for keywordheaders


                    If qSCONNECT_G = False Then
                        ' qSCONNECT_G is module-wide, so only the first entry across all calls
                        ' gets the header. After that it stays True until something outside this
                        ' routine clears it.
                        zLine2 = "*SCONNECT " & zLine
                        qSCONNECT_G = True
                    Else
                        ' Ten spaces match the width of "*SCONNECT ", so continuation entries line
                        ' up under the first.
                        zLine2 = "          " & zLine
                    End If

                    nSCONNECTdata = nSCONNECTdata + 1
                    z(nSCONNECTdata - 1) = zLine2
                End If
            End If

            ' Every line in the data range is flagged, including comments and the closing slash.
            FlagLineAsTransLated(i, nTrans, qAxis)

        Next i

        ' Nothing is inserted when the keyword held no connection lines.
        If nSCONNECTdata > 0 Then
            InsertLinesinIMEX(z, nSCONNECTdata, zSCONNECT_AG, nSCONNECT_G, mSCONNECT_G, qAxis)
        End If

        'Finish up
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TranslateEclipsekeyEDITNNC", qAxis)
        Resume ExitHere

    End Sub
    Public Function checkLGRGridKeywords(ByRef zKey As String) As Boolean
        'Returns true if the key is one of the standard LGR geometry keywords
        On Error GoTo ErrorHandler

        Dim qPass As Boolean = False
        Dim qAxis As Boolean

        ' Matching is exact and case-sensitive. Or does not short-circuit, so qZCORN_AG(0) and
        ' qCOORD_AG(0) are read for every key; if either array is empty, the handler runs and the
        ' function returns False.
        If zKey = "PERMX" Or zKey = "PERMY" Or zKey = "PERMZ" Or zKey = "PERMR" Or zKey = "PERMTHT" _
            Or zKey = "PORO" Or zKey = "EQUALS" Or zKey = "BOX" Or zKey = "ACTNUM" _
            Or zKey = "NTG" Or zKey = "INRAD" Or zKey = "COORDSYS" Or zKey = "DZ" _
            Or zKey = "DR" Or (zKey = "ZCORN" And qZCORN_AG(0)) Or (zKey = "COORD" And qCOORD_AG(0)) _
            Or zKey = "MINPV" Then

            qPass = True
        Else
            qPass = False
        End If

        'Return the flag
        checkLGRGridKeywords = qPass

ExitHere:
        Exit Function

ErrorHandler:
        Dim zLine As String = "DEBUG"
        Dim zLine2 As String = ErrorToString() & " in ECLipse2Imex - checkLGRGridKeywords"
        DataImporterDebug(zLine, zLine2, qAxis)
        Resume ExitHere
    End Function

    Public Sub TransLateDoubleArray(ByRef dArr() As Double, ByRef nArr As Integer, ByRef IMEXSect As Integer, ByRef qOK As Boolean)
        'Translate float array
        'Assume failure
        qOK = False

        On Error GoTo ErrorHandler

        Dim qAxis As Boolean
        Dim qDone As Boolean = True
        Dim qTooBig As Boolean = False
        ' IMEXSect 1 to 7 selects the output section. Any other value writes nothing, yet qOK is
        ' still set True. The callee's own success flag is received in the local qDone, and a
        ' section flagged as too big also makes qOK False.
        If IMEXSect = 1 Then
            'IO section
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexIO_AG, nImexIO_G, mImexIO_G, qDone, qTooBig)
        ElseIf IMEXSect = 2 Then
            'Grid section
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qDone, qTooBig)

        ElseIf IMEXSect = 3 Then
            'Model
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexModel_AG, nImexModel_G, mImexModel_G, qDone, qTooBig)
        ElseIf IMEXSect = 4 Then
            'Rock Fluid
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qDone, qTooBig)
        ElseIf IMEXSect = 5 Then
            'Initial
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qDone, qTooBig)
        ElseIf IMEXSect = 6 Then
            'Numerical
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qDone, qTooBig)
        ElseIf IMEXSect = 7 Then
            'Run
            TransLateDoubleArrayToIMEX(dArr, nArr, zImexRun_AG, nImexRun_G, mImexRun_G, qDone, qTooBig)
        End If

        'Finish up
        qOK = qDone And Not qTooBig

ExitHere:
        Exit Sub

ErrorHandler:
        Dim zLine As String = "DEBUG"
        Dim zLine2 As String = ErrorToString() & " in ECLipse2Imex - TransLateDoubleArray"
        DataImporterDebug(zLine, zLine2, qAxis)
        Resume ExitHere

    End Sub

    Public Sub TransLateArray(ByRef sarr() As Single, ByRef nSize As Integer, ByRef IMEXSect As Integer, ByRef qOK As Boolean)
        'Translate float array
        'Assume failure
        qOK = False

        On Error GoTo ErrorHandler

        ' nSize is copied so that the callee, which overwrites nArr by reference with its entry
        ' count, leaves the caller's value alone.
        Dim nArr As Integer = nSize
        Dim qAxis As Boolean
        Dim qDone As Boolean = True
        Dim qTooBig As Boolean = False
        If IMEXSect = 1 Then
            'IO section
            TransLateArrayToIMEX(sarr, nArr, zImexIO_AG, nImexIO_G, mImexIO_G, qDone, qTooBig)
        ElseIf IMEXSect = 2 Then
            'Grid section
            TransLateArrayToIMEX(sarr, nArr, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qDone, qTooBig)

        ElseIf IMEXSect = 3 Then
            'Model
            TransLateArrayToIMEX(sarr, nArr, zImexModel_AG, nImexModel_G, mImexModel_G, qDone, qTooBig)
        ElseIf IMEXSect = 4 Then
            'Rock Fluid
            TransLateArrayToIMEX(sarr, nArr, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qDone, qTooBig)
        ElseIf IMEXSect = 5 Then
            'Initial
            TransLateArrayToIMEX(sarr, nArr, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qDone, qTooBig)
        ElseIf IMEXSect = 6 Then
            'Numerical
            TransLateArrayToIMEX(sarr, nArr, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qDone, qTooBig)
        ElseIf IMEXSect = 7 Then
            'Run
            TransLateArrayToIMEX(sarr, nArr, zImexRun_AG, nImexRun_G, mImexRun_G, qDone, qTooBig)
        End If

        'Finish up
        qOK = qDone And Not qTooBig

ExitHere:
        Exit Sub

ErrorHandler:
        Dim zLine As String = "DEBUG"
        Dim zLine2 As String = ErrorToString() & " in ECLipse2Imex - TransLateArray"
        DataImporterDebug(zLine, zLine2, qAxis)
        Resume ExitHere

    End Sub

    Public Sub TransLateLines(ByRef zArr() As String, ByRef iStart As Integer, ByRef iEnd As Integer, ByRef IMEXSect As Integer, ByRef qOK As Boolean)

        'Assume failure
        qOK = False

        On Error GoTo ErrorHandler

        Dim qAxis As Boolean
        Dim qDone As Boolean = True
        If IMEXSect = 1 Then
            'IO section
            TransLateLinesToImex(zArr, iStart, iEnd, zImexIO_AG, nImexIO_G, mImexIO_G, qDone)
        ElseIf IMEXSect = 2 Then
            'Grid section
            TransLateLinesToImex(zArr, iStart, iEnd, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qDone)
        ElseIf IMEXSect = 3 Then
            'Model
            TransLateLinesToImex(zArr, iStart, iEnd, zImexModel_AG, nImexModel_G, mImexModel_G, qDone)
        ElseIf IMEXSect = 4 Then
            'Rock Fluid
            TransLateLinesToImex(zArr, iStart, iEnd, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qDone)
        ElseIf IMEXSect = 5 Then
            'Initial
            TransLateLinesToImex(zArr, iStart, iEnd, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qDone)
        ElseIf IMEXSect = 6 Then
            'Numerical
            TransLateLinesToImex(zArr, iStart, iEnd, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qDone)
        ElseIf IMEXSect = 7 Then
            'Run
            TransLateLinesToImex(zArr, iStart, iEnd, zImexRun_AG, nImexRun_G, mImexRun_G, qDone)
        End If

        'Finish up
        qOK = qDone

ExitHere:
        Exit Sub

ErrorHandler:
        Dim zLine As String = "DEBUG"
        Dim zLine2 As String = ErrorToString() & " in ECLipse2Imex - TransLateLines"
        DataImporterDebug(zLine, zLine2, qAxis)
        Resume ExitHere

    End Sub

    Public Sub TransLateArrayToIMEX(ByRef sarr() As Single, ByRef nArr As Integer, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef qOK As Boolean, Optional ByRef qTooBig As Boolean = False)
        'Translate Eclipse single dimensional array to literal
        'Assume failure
        qOK = False

        On Error GoTo ErrorHandler

        Dim i As Integer, j As Integer, i1 As Integer, i2 As Integer, i3 As Integer, maxColVal As Integer, nCol As Integer, nLine As Integer
        Dim n As Integer
        Dim qAxis As Boolean
        Dim ArrFromC() As String
        Dim sVal As String = ""
        Dim sRep As String = ""
        Dim zTemp As String = ""
        Dim zLine As String = ""
        Dim sRec As String = ""
        Dim nMax As Integer
        Dim m As Integer
        Dim qUseC As Boolean
        Dim nSect0 As Integer = nSect

        nMax = 13 'Maximumm number of columns - fix to general
        maxColVal = 2 * nMax    'Maximum value when columns may be doubled due to too many items on one line

        'Decompress once to check for blocks with same values
        'Proceed on the assumption there is only one decompress required
        getEclipseData.compressEclipseArray(sarr, ArrFromC, qAxis)

        'Check bounds
        On Error Resume Next
        ' With Resume Next, a UBound failure on an unset ArrFromC leaves nArr at 0 and selects the
        ' raw-value path.
        nArr = 0
        nArr = UBound(ArrFromC) + 1
        qUseC = False

        'If no data is in ArrFromC use arraysize from sarr bounds
        If nArr = 0 Then
            nArr = UBound(sarr) + 1
            qUseC = True
        End If

        On Error GoTo ErrorHandler
        'Allocate as many columns as possible
        i3 = (nArr) \ 6 'Integer division - for cols with repeat and data value
        i3 = i3 + 1
        fromLibs.checkLoadStringArray(zSect, nSect + i3, 100, mSect, qAxis)

        'Loop through data and add to lines in IMEX
        '8 values are allowed per line, allocate starting column for each one up to max value at which it must be doubled
        'Do not let number of lines exceed 80 value
        If nArr > 0 Then
            'Add data
            'Initialize
            i1 = 1
            ' zLine starts as 80 spaces. Insert pushes those spaces right instead of overwriting
            ' them, so the width is tracked by i1, not by the string length.
            zLine = New String(" "c, 80)
            nCol = 0
            i2 = 0

            For i = 1 To nArr

                'Start new line
                If qUseC Then
                    sVal = Format(sarr(i - 1), "")       'Check implications of this on precision for EDITNNC
                Else
                    'Uncompress again
                    sVal = ArrFromC(i - 1)
                End If

                If String.IsNullOrEmpty(sVal) Then
                    nLine = 0
                Else
                    nLine = sVal.Length
                End If

                nCol = nCol + 1
                'Get repeated value
                If InStr(1, sVal, "*") > 0 Then
                    'Look for repeat in a*B format
                    fromLibs.SplitLeftRight(sVal, sRep, sRec, "*")
                    ' In "n*value" form, n is the repeat count. Val returns 0 for a non-numeric
                    ' left side.
                    n = CInt(Val(sRep))
                Else
                    n = 1
                End If
                'Compressed data
                i2 = i2 + n

                ' A line is flushed when the next entry would pass column 79 or six entries are
                ' already on it. Since i2 is zeroed after every insert, the 300000000 test only
                ' sees this entry's repeat count.
                If i1 + nLine > 79 Or nCol > 6 Or i2 > 300000000 Then
                    'Exceeds line width or not enough space to add word
                    i1 = 1
                    nCol = 1
                    i2 = n
                    nSect = nSect + 1
                    If nSect > mSect Then
                        fromLibs.checkLoadStringArray(zSect, nSect, 100, mSect, qAxis)
                    End If
                    zSect(nSect - 1) = zLine

                    ' The padding is trimmed away, so the stored line carries no leading or
                    ' trailing spaces.
                    zSect(nSect - 1) = zSect(nSect - 1).Trim

                    zLine = New String(" "c, 80)
                End If

                ' Entries of up to 12 characters take a fixed slot of nMax = 13. This puts six
                ' entries at indexes 1, 14, 27, 40, 53 and 66, and the sixth ends at 78, inside
                ' the 79 limit.
                If nLine <= 12 Then
                    'If not exceeding width 
                    'Enough space to add word
                    'Build part of line and add to IMEX
                    zTemp = sVal

                    zLine = zLine.Insert(i1, zTemp)
                    nLine = nMax

                    i2 = 0
                Else
                    'If string length is greater than 12
                    'Insert word anyhow, will be picked up by re2imex
                    zLine = zLine.Insert(i1, sVal)
                    ' A longer entry takes its length plus one, rounded up to 26 or to the next
                    ' multiple of 26 up to 182. For example, length 30 gives 31, which rounds to
                    ' 52. Above 181 the width stays at length plus one.
                    nLine = nLine + 1
                    i2 = 0
                    If nLine > maxColVal Then
                        'Data is printed in a width double the normal - 13 in normal
                        j = maxColVal
                        For m = 1 To 6
                            j = j + maxColVal
                            If nLine <= j Then
                                nLine = j
                                Exit For
                            End If
                        Next m
                    Else
                        nLine = maxColVal
                    End If
                End If
                i1 = i1 + nLine
            Next i

            ' zLine always holds at least the last inserted entry here, so the final line is
            ' always appended.
            If Not String.IsNullOrEmpty(zLine) Then
                'Get last line
                nSect = nSect + 1
                If nSect > mSect Then
                    fromLibs.checkLoadStringArray(zSect, nSect, 100, mSect, qAxis)
                End If
                zSect(nSect - 1) = zLine

                zSect(nSect - 1) = zSect(nSect - 1).Trim

            End If
        End If

        'Finish up
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        ' Error 14 is out of string space and 7 is out of memory. In that case nSect is put back
        ' to its starting count and qOK is still True, so callers must check qTooBig to tell this
        ' apart from success.
        If Err.Number = 14 Or Err.Number = 7 Then
            'String space too long or out of memory
            'Add nothing to the section, flagged as benig too large
            nSect = nSect0
            qTooBig = True
            qOK = True
        Else
            Dim zLine2 As String = "DEBUG"
            Dim zLine3 As String = ErrorToString() & " in ECLipse2IMEX - TransLateArrayToIMEX"
            DataImporterDebug(zLine2, zLine3, qAxis)
            Resume ExitHere
        End If

    End Sub

    Public Sub TransLateDoubleArrayToIMEX(ByRef dArr() As Double, ByRef nArr As Integer, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef qOK As Boolean, Optional ByRef qTooBig As Boolean = False)
        'Translate Eclipse single dimensional array to literal


        'Assume failure
        qOK = False

        On Error GoTo ErrorHandler

        Dim i As Integer, j As Integer, i1 As Integer, i2 As Integer, i3 As Integer, maxColVal As Integer, nCol As Integer, nLine As Integer
        Dim n As Integer
        Dim qAxis As Boolean
        Dim ArrFromC() As String
        Dim sVal As String = ""
        Dim sRep As String = ""
        Dim zTemp As String = ""
        Dim zLine As String = ""
        Dim sRec As String = ""
        Dim nMax As Integer
        Dim m As Integer
        Dim qUseC As Boolean
        Dim nSect0 As Integer = nSect


        ' This routine mirrors TransLateArrayToIMEX line for line, so any change to column widths
        ' or line breaking must be made in both.
        nMax = 13 'Maximumm number of columns - fix to general
        maxColVal = 2 * nMax    'Maximum value when columns may be doubled due to too many items on one line

        'Decompress once to check for blocks with same values
        'Proceed on the assumption there is only one decompress required
        getEclipseData.compressDoubleEclipseArray(dArr, ArrFromC, qAxis)

        'Check bounds
        On Error Resume Next
        ' Under Resume Next, a failed UBound leaves nArr at 0 and the raw doubles are formatted
        ' directly.
        nArr = 0
        nArr = UBound(ArrFromC) + 1
        qUseC = False

        'If no data is in ArrFromC use arraysize from dArr bounds
        If nArr = 0 Then
            nArr = UBound(dArr) + 1
            qUseC = True
        End If

        On Error GoTo ErrorHandler
        'Allocate as many columns as possible

        i3 = (nArr) \ 6 'Integer division - for cols with repeat and data value
        i3 = i3 + 1
        fromLibs.checkLoadStringArray(zSect, nSect + i3, 100, mSect, qAxis)

        'Loop through data and add to lines in IMEX
        '8 values are allowed per line, allocate starting column for each one up to max value at which it must be doubled
        'Do not let number of lines exceed 80 value
        If nArr > 0 Then
            'Add data
            'Initialize
            i1 = 1
            zLine = New String(" "c, 80)
            nCol = 0
            i2 = 0

            For i = 1 To nArr

                'Start new line
                If qUseC Then
                    sVal = Format(dArr(i - 1), "")       'Check implications of this on precision for EDITNNC
                Else
                    'Uncompress again
                    sVal = ArrFromC(i - 1)
                End If

                If String.IsNullOrEmpty(sVal) Then
                    nLine = 0
                Else
                    nLine = sVal.Length
                End If

                nCol = nCol + 1
                'Get repeated value
                If InStr(1, sVal, "*") > 0 Then
                    'Look for repeat in a*B format
                    fromLibs.SplitLeftRight(sVal, sRep, sRec, "*")
                    n = CInt(Val(sRep))
                Else
                    n = 1
                End If
                'Compressed data
                i2 = i2 + n

                ' The flush rules are the same as in the single-precision routine: column 79, six
                ' entries, or a single repeat count above 300000000.
                If i1 + nLine > 79 Or nCol > 6 Or i2 > 300000000 Then
                    'Exceeds line width or not enough space to add word
                    i1 = 1
                    nCol = 1
                    i2 = n
                    nSect = nSect + 1
                    If nSect > mSect Then
                        fromLibs.checkLoadStringArray(zSect, nSect, 100, mSect, qAxis)
                    End If
                    zSect(nSect - 1) = zLine

                    zSect(nSect - 1) = zSect(nSect - 1).Trim

                    zLine = New String(" "c, 80)
                End If

                If nLine <= 12 Then
                    'If not exceeding width 
                    'Enough space to add word
                    'Build part of line and add to IMEX
                    zTemp = sVal

                    zLine = zLine.Insert(i1, zTemp)
                    nLine = nMax

                    i2 = 0
                Else
                    'If string length is greater than 12
                    'Insert word anyhow, will be picked up by re2imex
                    zLine = zLine.Insert(i1, sVal)
                    nLine = nLine + 1
                    i2 = 0
                    If nLine > maxColVal Then
                        'Data is printed in a width double the normal - 13 in normal
                        j = maxColVal
                        For m = 1 To 6
                            j = j + maxColVal
                            If nLine <= j Then
                                nLine = j
                                Exit For
                            End If
                        Next m
                    Else
                        nLine = maxColVal
                    End If
                End If
                i1 = i1 + nLine
            Next i

            If Not String.IsNullOrEmpty(zLine) Then
                'Get last line
                nSect = nSect + 1
                If nSect > mSect Then
                    fromLibs.checkLoadStringArray(zSect, nSect, 100, mSect, qAxis)
                End If
                zSect(nSect - 1) = zLine

                zSect(nSect - 1) = zSect(nSect - 1).Trim

            End If
        End If

        'Finish up
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        ' Out of string space (14) or memory (7) puts nSect back to its starting count with qTooBig
        ' set and qOK True.
        If Err.Number = 14 Or Err.Number = 7 Then
            'String space too long or out of memory
            'Add nothing to the section, flagged as benig too large
            nSect = nSect0
            qTooBig = True
            qOK = True
        Else
            Dim zLine2 As String = "DEBUG"
            Dim zLine3 As String = ErrorToString() & " in ECLipse2IMEX - TransLateDoubleArrayToIMEX"
            DataImporterDebug(zLine2, zLine3, qAxis)
            Resume ExitHere
        End If

    End Sub

    Public Sub TransLateLinesToImex(ByRef zArr() As String, ByRef iStart As Integer, ByRef iEnd As Integer, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef qOK As Boolean)
        'Assume failure
        qOK = False

        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim nCopy As Integer
        Dim qAxis As Boolean
        ' iStart and iEnd are 1-based and inclusive. An empty or reversed range copies nothing and
        ' still returns qOK True.
        nCopy = iEnd - iStart + 1
        If nCopy > 0 Then
            fromLibs.checkLoadStringArray(zSect, nSect + nCopy, 100, mSect, qAxis)
            For i = iStart To iEnd
                'Comment, just transfer it to line in WSect
                nSect = nSect + 1
                ' The 1-based i is mapped onto the 0-based zArr, and lines are copied unchanged.
                zSect(nSect - 1) = zArr(i - 1)
            Next i
        End If

        'Finish up
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Dim zLine As String = "DEBUG"
        Dim zLine2 As String = ErrorToString() & " in ECLipse2Imex - TransLateLinesToImex"
        DataImporterDebug(zLine, zLine2, qAxis)
        Resume ExitHere
    End Sub

End Module
