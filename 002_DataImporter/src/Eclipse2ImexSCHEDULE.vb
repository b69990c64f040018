' Translates the schedule keywords DATES, TIME, NEXTSTEP, TSTEP and TUNING from Eclipse input
' lines into Imex tokens, with one public routine per keyword. Each routine takes the same path:
' getEclipseKeywordLimits finds the keyword's data lines in zEclipse_AG, and
' FlagKeywordAsTransLated marks the keyword. Comment-only lines go through
' TransLateCommentsToImex; every other line is split by processEclipseArgumentLine, its tokens are
' appended through TransLateTokenToImex to zImexRun_AG and its counters, and FlagLineAsTransLated
' marks it. DATES, NEXTSTEP and TSTEP all work on the running simulation time dCurrSimulTime_G, so
' the order in which keywords are translated decides the times written, while TIME writes its
' values without touching it. Each routine reports through qOK, which becomes True only when the
' routine reaches its end; a runtime error is logged through DataImporterDebug and leaves qOK
' False.
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Every parameter is ByRef. iPos locates the keyword for getEclipseKeywordLimits, nTrans and
    ''' nTransKey are handed on to the flagging and comment routines, qComments is passed to
    ''' TransLateCommentsToImex, and qOK carries the result back to the caller.
    ''' </summary>
    Public Sub TransLateEclipseKeyDATES(ByRef qComments As Boolean,
                                        ByRef iPos As Integer,
                                        ByRef nTrans As Integer,
                                        ByRef nTransKey As Integer,
                                        ByRef qOK As Boolean)

        '*** **********************************************************************
        '*** takes the data records of the DATES keyword (day, month, year and   *
        '*** an optional HH:MM:SS part) and expands them into Imex *DATE tokens. *
        '*** The time of day is added to the day as a fraction of a day.         *
        '*** **********************************************************************

        qOK = False

        ' From here on, any runtime error jumps to errHandler, for example CInt on a non-numeric
        ' day or hour. Lines after the failing one are then neither translated nor flagged, and
        ' qOK stays False.
        On Error GoTo errHandler

        'keyword limits
        Dim BeginComments, FirstLine, LastLine, nDataLines As Integer
        'eclipse data string counters
        Dim i, jy1, colon1, colon2, lenTimeString As Integer
        Dim MonthStringNum As Integer
        Dim EclipseKey As Integer
        ' These two are not set in this routine, so every TransLateTokenToImex call below receives
        ' them at their Integer default of 0.
        Dim maxImexColumns, maxEclipseColumns As Integer
        Dim skipFlag As Boolean
        ' Holds the day number plus the time of day expressed as a fraction of a day.
        Dim SecondString As Double

        Dim MyString As String = ""
        '***Imex data strings
        Dim ImexToken As String = ""
        ' Passed as the data argument of both TransLateTokenToImex calls, and not assigned
        ' anywhere in this routine.
        Dim ImexData As String = ""
        Dim BeginDateDelimiters As String = ""
        Dim DateString2 As String = ""
        Dim MonthString As String = ""
        Dim YearString As String = ""
        Dim TimeHours As String = ""
        Dim TimeMinutes As String = ""
        Dim TimeSeconds As String = ""
        Dim TimeString As String = ""
        Dim MsgText As String = ""
        Dim ts As String
        Dim EclipseDataArr() As String

        ' Starts with three slots for day, month and year. processEclipseArgumentLine supplies the
        ' values and reports how many it found in jy1, and a fourth entry, when present, is read
        ' as the time of day.
        ReDim EclipseDataArr(2)
        EclipseKey = 0

        ' The flag is set as soon as the keyword is entered, before any line is read, so it stays
        ' True even when the translation later fails.
        qDATE_G = True

        'each keyword is read as a whole string
        'and its limits define the lines to be translated for this keyword
        getEclipseData.getEclipseKeywordLimits(iPos,
                                               BeginComments,
                                               FirstLine,
                                               LastLine,
                                               nDataLines,
                                               skipFlag)
        ' The keyword is flagged using the BeginComments value returned by the limits call, so
        ' this call must come after getEclipseKeywordLimits.
        ECLipse2Imex.FlagKeywordAsTransLated(iPos,
                                             BeginComments,
                                             nTrans,
                                             nTransKey,
                                             skipFlag)

        OutputOperateList(skipFlag)

        ' A keyword with no data lines writes no tokens, yet it is still flagged above and returns
        ' qOK True.
        If nDataLines > 0 Then

            For i = FirstLine To LastLine

                ' zEclipse_AG is indexed from zero while FirstLine and LastLine count from one,
                ' which is why the index is i - 1.
                MyString = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                '*** **********************************************************************
                '*** checks if current data line contains purely comments.             *
                '*** Comments are passed on and the next line is read.                 *
                '*** **********************************************************************
                If ECLipse2Imex.checkIfCommentLine(MyString) = True Then

                    ' Comment-only lines are handed on and then skipped with Continue For, so the
                    ' FlagLineAsTransLated call at the bottom of this loop is not reached for
                    ' them.
                    ECLipse2Imex.TransLateCommentsToImex(qComments,
                                                         i + 1, i,
                                                         zImexRun_AG,
                                                         nImexRun_G,
                                                         mImexRun_G,
                                                         nTrans,
                                                         skipFlag)
                    Continue For

                End If

                ' Splits the line into its arguments and sets jy1 to their count. A line with no
                ' arguments writes nothing but is still flagged below.
                getEclipseData.processEclipseArgumentLine(MyString, EclipseDataArr, jy1, skipFlag)

                ' Day, month and year always come from the first three entries, so a record that
                ' gives any values is expected to give all three.
                If jy1 > 0 Then
                    'day, month and year
                    DateString2 = EclipseDataArr(0)
                    MonthString = EclipseDataArr(1)
                    YearString = EclipseDataArr(2)
                    ' zCOMPORDDATE keeps the day, month and year text exactly as written, without
                    ' the time of day.
                    zCOMPORDDATE = EclipseDataArr(0) + " " + EclipseDataArr(1) + " " + EclipseDataArr(2)

                    ' A fourth argument is read as the time of day, and any arguments after it are
                    ' ignored.
                    If jy1 > 3 Then
                        TimeString = EclipseDataArr(3)

                        'assumes form 10:9:22.871
                        'then check if hours ":" minutes ":" seconds separated correctly
                        lenTimeString = TimeString.Length
                        ' InStr counts from one, so colon1 and colon2 are the character positions
                        ' of the first two colons, or 0 when a colon is missing.
                        colon1 = InStr(1,
                                       TimeString,
                                       ":")
                        colon2 = InStr(colon1 + 1,
                                       TimeString,
                                       ":")

                        ' When fewer than two colons are found, the time is dropped without any
                        ' message and the plain day is used.
                        If colon1 > 0 And colon2 > 0 Then

                            ' For 10:9:22.871, colon1 is 3, colon2 is 5 and the length is 11. That
                            ' gives hours from Substring(0, 2) = "10", minutes from Substring(3,
                            ' 1) = "9" and seconds from Substring(5, 6) = "22.871".
                            TimeHours = TimeString.Substring(0, colon1 - 1)
                            TimeMinutes = TimeString.Substring(colon1, colon2 - colon1 - 1)
                            ' The seconds run to the end of the string and may carry decimals. In
                            ' the check below, OrElse tests for empty parts before any conversion
                            ' runs, while a non-numeric part makes CInt or CDbl throw and ends the
                            ' keyword through errHandler.
                            TimeSeconds = TimeString.Substring(colon2, lenTimeString - colon2)

                            'if no hours, no minutes or no seconds provided,
                            'or hours >= 24, minutes >= 60 or seconds >= 60, then reject time input
                            If TimeHours = "" OrElse TimeMinutes = "" OrElse TimeSeconds = "" OrElse
                                CInt(TimeHours) >= 24 OrElse CInt(TimeMinutes) >= 60 OrElse CDbl(TimeSeconds) >= 60 Then
                                ' A rejected time is reported but does not stop the translation:
                                ' DateString2 keeps the plain day, and the *DATE token is still
                                ' written.
                                MsgText = "HH:MM::SS part has a bad form. DATES cannot be translated correctly. "
                                ' The message box appears only when the run is not silent; the
                                ' debug log receives the same text in either case.
                                If ECLipse2Imex.qSilent_G = False Then
                                    MsgBox(MsgText)
                                End If

                                ts = "DEBUG"
                                ECLipse2Imex.DataImporterDebug(ts, MsgText, skipFlag)
                            Else

                                'convert the time of day to a fraction of a day
                                SecondString = CInt(DateString2) + ((CInt(TimeHours) * 60 + CInt(TimeMinutes)) * 60 + CDbl(TimeSeconds)) / (24 * 3600)

                                ' For 10:9:22.871 on day 1, the time is (10*60+9)*60+22.871 =
                                ' 36562.871 seconds, which divided by 86400 is about 0.4232.
                                ' DateString2 therefore becomes about 1.4232, written with the
                                ' current culture's decimal separator. The day itself must convert
                                ' with CInt.
                                DateString2 = SecondString.ToString

                            End If
                        End If

                    End If

                    ' UpdateSimulationDate receives the same day string, fraction included, that
                    ' goes into the *DATE token, together with zDate_AG and the running time
                    ' dCurrSimulTime_G.
                    UpdateSimulationDate(DateString2,
                                         MonthString,
                                         YearString,
                                         zDate_AG,
                                         dCurrSimulTime_G,
                                         skipFlag)

                    ImexToken = ""
                    ' A first call is made with an empty token before the *DATE token is built;
                    ' both calls use the same run buffers and counters.
                    ECLipse2Imex.TransLateTokenToImex(0,
                                                      0,
                                                      0,
                                                      ImexToken,
                                                      ImexData,
                                                      EclipseKey,
                                                      BeginDateDelimiters,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      maxImexColumns,
                                                      maxEclipseColumns,
                                                      skipFlag)

                    'Imex *DATE is year, month number and day
                    ImexToken = "*DATE " + YearString
                    ' The token orders year, month number and day, so fromLibs.MonthIndex turns
                    ' the month text of the record into its number. For day 1.4232 the token reads
                    ' *DATE, the year, the month number, then 1.4232.
                    MonthStringNum = fromLibs.MonthIndex(MonthString)
                    ImexToken = ImexToken + " " + MonthStringNum.ToString + " " + DateString2

                    ' zCurrentDate holds the same year, month number and day text as the token
                    ' just built.
                    zCurrentDate = YearString + " " +
                                   MonthStringNum.ToString + " " +
                                   DateString2

                    ECLipse2Imex.TransLateTokenToImex(0,
                                                      0,
                                                      0,
                                                      ImexToken,
                                                      ImexData,
                                                      EclipseKey,
                                                      BeginDateDelimiters,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      maxImexColumns,
                                                      maxEclipseColumns,
                                                      skipFlag)

                End If

                ' Every non-comment line is flagged here, including lines with no arguments and
                ' lines whose time part was rejected.
                ECLipse2Imex.FlagLineAsTransLated(i,
                                                  nTrans,
                                                  skipFlag)
            Next i
        End If

        ' Reached only when every line was processed without a runtime error.
        qOK = True
ExitHere:
        Exit Sub
' ErrorToString gives the text of the current error, tagged here with the routine name. Resume
' ExitHere clears the error state and leaves through the normal exit with qOK still False.
errHandler:
        ts = "DEBUG"
        ECLipse2Imex.DataImporterDebug(ts, ErrorToString() + " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyDATES", skipFlag)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Writes each TIME value as its own *TIME token. Unlike TSTEP and NEXTSTEP, this routine
    ''' neither reads nor changes dCurrSimulTime_G.
    ''' </summary>
    Public Sub TransLateEclipseKeyTIME(ByRef qComments As Boolean,
                                       ByRef iPos As Integer,
                                       ByRef nTrans As Integer,
                                       ByRef nTransKey As Integer,
                                       ByRef qOK As Boolean)

        '*** **********************************************************************
        '*** takes the data records of the TIME keyword and writes each value    *
        '*** as an Imex *TIME token. In LAB units the value is multiplied by 60. *
        '*** **********************************************************************

        qOK = False

        ' A non-numeric value in LAB units makes CDbl throw; tokens already written stay in place,
        ' and the remaining lines are left untranslated.
        On Error GoTo errHandler

        'keyword limits
        Dim BeginComments, FirstLine, LastLine, nDataLines As Integer
        'internal aux counters
        Dim i, jy, jy1 As Integer
        Dim EclipseKey As Integer
        Dim maxImexColumns, maxEclipseColumns As Integer
        Dim skipFlag As Boolean
        Dim SecondString As Double

        Dim MyString As String = ""
        '***Imex data strings
        Dim ImexToken As String = ""
        Dim DateString As String = ""
        Dim BeginDateDelimiters As String = ""
        Dim ts As String
        Dim EclipseDataArr() As String

        ' Starts with one slot; processEclipseArgumentLine supplies the values and their count in
        ' jy1.
        ReDim EclipseDataArr(0)
        EclipseKey = 0

        getEclipseData.getEclipseKeywordLimits(iPos, BeginComments, FirstLine, LastLine, nDataLines, skipFlag)
        ECLipse2Imex.FlagKeywordAsTransLated(iPos, BeginComments, nTrans, nTransKey, skipFlag)

        OutputOperateList(skipFlag)

        If nDataLines > 0 Then
            For i = FirstLine To LastLine

                ' Same one-based line number against the zero-based array as in the other
                ' routines.
                MyString = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                '*** **********************************************************************
                '*** checks if current data line contains purely comments.             *
                '*** Comments are passed on and the next line is read.                 *
                '*** **********************************************************************
                If ECLipse2Imex.checkIfCommentLine(MyString) = True Then

                    ECLipse2Imex.TransLateCommentsToImex(qComments,
                                                         i + 1, i,
                                                         zImexRun_AG,
                                                         nImexRun_G,
                                                         mImexRun_G,
                                                         nTrans,
                                                         skipFlag)
                    Continue For

                End If

                getEclipseData.processEclipseArgumentLine(MyString, EclipseDataArr, jy1, skipFlag)
                ' A line may carry several times, and each one becomes a separate token in the
                ' order given, so 10 20 30 produces three *TIME tokens.
                If jy1 > 0 Then

                    For jy = 1 To jy1

                        ' Only LAB values are rescaled. In any other unit system the text is
                        ' copied as written, keeping its original number formatting.
                        If zUnits_G = "LAB" Then

                            ' In LAB units a value of 1.5 becomes 90, so the token reads *TIME 90.
                            SecondString = 60.0 * CDbl(EclipseDataArr(jy - 1))
                            DateString = SecondString.ToString
                        Else

                            DateString = EclipseDataArr(jy - 1)
                        End If

                        ImexToken = "*TIME " + DateString
                        ' DateString is cleared once the token is built and is then passed as the
                        ' empty data argument.
                        DateString = ""
                        ECLipse2Imex.TransLateTokenToImex(0,
                                                          0,
                                                          0,
                                                          ImexToken,
                                                          DateString,
                                                          EclipseKey,
                                                          BeginDateDelimiters,
                                                          zImexRunKeys_AG,
                                                          nImexRunKeys_G,
                                                          mImexRunKeys_G,
                                                          zImexRun_AG,
                                                          nImexRun_G,
                                                          mImexRun_G,
                                                          maxImexColumns,
                                                          maxEclipseColumns,
                                                          skipFlag)

                    Next

                End If

                ' Flagged once per non-comment line, however many times that line carried.
                ECLipse2Imex.FlagLineAsTransLated(i,
                                                  nTrans,
                                                  skipFlag)

            Next i
        End If

        qOK = True
ExitHere:
        Exit Sub
errHandler:
        ts = "DEBUG"
        ECLipse2Imex.DataImporterDebug(ts, ErrorToString() + " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyTIME", skipFlag)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Only the first value of each non-comment line is used. It is written as *DTWELL and also
    ''' advances the running simulation time, which is then written as a *TIME token.
    ''' </summary>
    Public Sub TransLateEclipseKeyNEXTSTEP(ByRef qComments As Boolean,
                                           ByRef iPos As Integer,
                                           ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer,
                                           ByRef qOK As Boolean)

        '*** **********************************************************************
        '*** takes the NEXTSTEP keyword and writes it as an Imex *DTWELL token.  *
        '*** The value also advances the simulation time, which is written as   *
        '*** an Imex *TIME token.                                                *
        '*** **********************************************************************

        qOK = False

        On Error GoTo errHandler

        'keyword limits
        Dim BeginComments, FirstLine, LastLine, nDataLines As Integer
        'internal aux counters
        Dim i, jy1 As Integer
        Dim EclipseKey As Integer
        Dim maxImexColumns, maxEclipseColumns As Integer
        Dim skipFlag As Boolean
        Dim SecondString As Double

        Dim MyString As String = ""
        '***Imex data strings
        Dim ImexToken As String = ""
        Dim ImexData As String = ""
        Dim BeginDateDelimiters As String = ""
        Dim ts As String
        Dim EclipseDataArr() As String

        ReDim EclipseDataArr(0)
        EclipseKey = 0

        ' Same keyword setup as in the other routines: the limits come first, then the keyword is
        ' flagged.
        getEclipseData.getEclipseKeywordLimits(iPos, BeginComments, FirstLine, LastLine, nDataLines, skipFlag)
        ECLipse2Imex.FlagKeywordAsTransLated(iPos, BeginComments, nTrans, nTransKey, skipFlag)

        OutputOperateList(skipFlag)

        If nDataLines > 0 Then
            For i = FirstLine To LastLine

                MyString = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                '*** **********************************************************************
                '*** checks if current data line contains purely comments.             *
                '*** Comments are passed on and the next line is read.                 *
                '*** **********************************************************************
                If ECLipse2Imex.checkIfCommentLine(MyString) = True Then

                    ECLipse2Imex.TransLateCommentsToImex(qComments, i + 1, i,
                                                         zImexRun_AG,
                                                         nImexRun_G,
                                                         mImexRun_G,
                                                         nTrans,
                                                         skipFlag)
                    Continue For

                End If

                getEclipseData.processEclipseArgumentLine(MyString, EclipseDataArr, jy1, skipFlag)
                ' Values after the first on a line are ignored.
                If jy1 > 0 Then

                    ' The raw text goes into *DTWELL, so its formatting is kept unchanged.
                    ImexToken = "*DTWELL " + EclipseDataArr(0)
                    ImexData = ""
                    ECLipse2Imex.TransLateTokenToImex(0,
                                                      0,
                                                      0,
                                                      ImexToken,
                                                      ImexData,
                                                      EclipseKey,
                                                      BeginDateDelimiters,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      maxImexColumns,
                                                      maxEclipseColumns,
                                                      skipFlag)

                    ' CDbl runs only after *DTWELL has been written. A non-numeric value therefore
                    ' leaves *DTWELL in the output with no *TIME token after it, and errHandler
                    ' ends the keyword.
                    SecondString = CDbl(EclipseDataArr(0))
                    ' UpdateSimulationTime receives the step, zUnits_G and dCurrSimulTime_G, and
                    ' getImexSimulationTime then reads dCurrSimulTime_G. These two calls must stay
                    ' in this order, or the token would show the time from before the step.
                    UpdateSimulationTime(SecondString,
                                         zUnits_G,
                                         dCurrSimulTime_G,
                                         skipFlag)

                    ImexData = getImexSimulationTime(zUnits_G,
                                                     dCurrSimulTime_G)

                    ' The *TIME text comes from the running time, not from the step value itself.
                    ImexToken = "*TIME " + ImexData
                    ImexData = ""
                    ECLipse2Imex.TransLateTokenToImex(0,
                                                      0,
                                                      0,
                                                      ImexToken,
                                                      ImexData,
                                                      EclipseKey,
                                                      BeginDateDelimiters,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      maxImexColumns,
                                                      maxEclipseColumns,
                                                      skipFlag)

                End If

                ' Lines that carry no argument are flagged as well, but they advance no time.
                ECLipse2Imex.FlagLineAsTransLated(i,
                                                  nTrans,
                                                  skipFlag)

            Next i
        End If

        qOK = True
ExitHere:
        Exit Sub
errHandler:
        ts = "DEBUG"
        ECLipse2Imex.DataImporterDebug(ts, ErrorToString() +
            " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyNEXTSTEP", skipFlag)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Every step value on every non-comment line advances the running time in turn, and a *TIME
    ''' token is written after each step.
    ''' </summary>
    Public Sub TransLateEclipseKeyTSTEP(ByRef qComments As Boolean,
                                        ByRef iPos As Integer,
                                        ByRef nTrans As Integer,
                                        ByRef nTransKey As Integer,
                                        ByRef qOK As Boolean)

        '*** **********************************************************************
        '*** takes the time steps of the TSTEP keyword, advances the simulation  *
        '*** time by each step and writes the new time as an Imex *TIME token.   *
        '*** **********************************************************************

        qOK = False

        On Error GoTo errHandler

        'keyword limits
        Dim BeginComments, FirstLine, LastLine, nDataLines As Integer
        'internal aux counters
        Dim i, jy, jy1 As Integer
        Dim EclipseKey As Integer
        Dim maxImexColumns, maxEclipseColumns As Integer
        Dim skipFlag As Boolean
        Dim SecondString As Double

        Dim MyString As String = ""
        '***Imex data strings
        Dim ImexToken As String = ""
        Dim ImexData As String = ""
        Dim BeginDateDelimiters As String = ""
        Dim ts As String
        Dim EclipseDataArr() As String

        ReDim EclipseDataArr(0)
        EclipseKey = 0

        getEclipseData.getEclipseKeywordLimits(iPos, BeginComments, FirstLine, LastLine, nDataLines, skipFlag)
        ECLipse2Imex.FlagKeywordAsTransLated(iPos, BeginComments, nTrans, nTransKey, skipFlag)

        OutputOperateList(skipFlag)

        If nDataLines > 0 Then
            For i = FirstLine To LastLine

                MyString = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                '*** **********************************************************************
                '*** checks if current data line contains purely comments.             *
                '*** Comments are passed on and the next line is read.                 *
                '*** **********************************************************************
                If ECLipse2Imex.checkIfCommentLine(MyString) = True Then

                    ECLipse2Imex.TransLateCommentsToImex(qComments,
                                                         i + 1, i,
                                                         zImexRun_AG,
                                                         nImexRun_G,
                                                         mImexRun_G,
                                                         nTrans,
                                                         skipFlag)
                    Continue For

                End If

                getEclipseData.processEclipseArgumentLine(MyString, EclipseDataArr, jy1, skipFlag)
                If jy1 > 0 Then

                    ' Steps build on each other: with steps 10 and 20 on one line, the second
                    ' token is built from the running time after both steps, not from 20 alone.
                    For jy = 1 To jy1

                        ' CDbl throws on a non-numeric step. Tokens from the steps before it are
                        ' already written, and errHandler leaves qOK False.
                        SecondString = CDbl(EclipseDataArr(jy - 1))
                        UpdateSimulationTime(SecondString,
                                             zUnits_G,
                                             dCurrSimulTime_G,
                                             skipFlag)

                        'output the current simulation time
                        ImexData = getImexSimulationTime(zUnits_G,
                                                         dCurrSimulTime_G)

                        ' The running time was read after UpdateSimulationTime, so the token shows
                        ' the time at the end of this step.
                        ImexToken = "*TIME " + ImexData
                        ' ImexData is cleared so the token carries the time while the data
                        ' argument stays empty.
                        ImexData = ""
                        ECLipse2Imex.TransLateTokenToImex(0,
                                                          0,
                                                          0,
                                                          ImexToken,
                                                          ImexData,
                                                          EclipseKey,
                                                          BeginDateDelimiters,
                                                          zImexRunKeys_AG,
                                                          nImexRunKeys_G,
                                                          mImexRunKeys_G,
                                                          zImexRun_AG,
                                                          nImexRun_G,
                                                          mImexRun_G,
                                                          maxImexColumns,
                                                          maxEclipseColumns,
                                                          skipFlag)

                    Next

                End If

                ' Each non-comment line is flagged once, after all of its steps.
                ECLipse2Imex.FlagLineAsTransLated(i,
                                                  nTrans,
                                                  skipFlag)

            Next i
        End If

        qOK = True
ExitHere:
        Exit Sub
errHandler:
        ts = "DEBUG"
        ECLipse2Imex.DataImporterDebug(ts, ErrorToString() +
            " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyTSTEP", skipFlag)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' TUNING first collects its records over every line and writes its tokens only after the last
    ''' line, using the first record alone.
    ''' </summary>
    Public Sub TransLateEclipseKeyTUNING(ByRef qComments As Boolean,
                                         ByRef iPos As Integer,
                                         ByRef nTrans As Integer,
                                         ByRef nTransKey As Integer,
                                         ByRef qOK As Boolean)

        '*** ********************************************************
        '*** converts keyword tuning data to Imex *DTWELL, *DTMAX
        '*** and *DTMIN.
        '*** Up to three data records are read; arguments that are
        '*** not given take the defaults below, which depend on
        '*** whether the run is implicit.
        '*** ********************************************************

        qOK = False

        On Error GoTo errHandler

        'keyword limits
        Dim BeginComments, FirstLine, LastLine, nDataLines As Integer
        ' nRecord counts the non-comment lines that carry arguments, nArgs is the argument count
        ' of the current line, and k walks the argument slots.
        Dim i, nRecord, k, nArgs As Integer
        Dim EclipseKey As Integer
        Dim maxImexColumns, maxEclipseColumns As Integer
        Dim skipFlag As Boolean
        Dim TuningArr(,) As String
        Dim MySupportedKeysArr(,) As String

        Dim ImexToken As String = ""
        Dim ImexData As String = ""
        Dim BeginDateDelimiters As String = ""
        Dim MyString As String = ""
        Dim ts As String
        Dim EclipseDataArr() As String

        ' Thirteen argument slots by three records, indexed as (argument, record).
        ReDim TuningArr(12, 2)
        ReDim EclipseDataArr(12)
        ' Defaults are filled for argument slots 0 to 10 of each record; slots 11 and 12 stay
        ' unset.
        ReDim MySupportedKeysArr(12, 2)
        EclipseKey = 0

        'first data record
        MySupportedKeysArr(0, 0) = "1.0"
        MySupportedKeysArr(1, 0) = "365.0"
        MySupportedKeysArr(2, 0) = "0.1"
        MySupportedKeysArr(3, 0) = "0.15"
        MySupportedKeysArr(4, 0) = "3.0"
        MySupportedKeysArr(5, 0) = "0.3"
        MySupportedKeysArr(6, 0) = "0.1"
        MySupportedKeysArr(7, 0) = "1.25"

        ' qImplicit_G chooses between two default values for several slots; none of slots 0 to 2
        ' of the first record depend on it.
        If qImplicit_G = True Then
            MySupportedKeysArr(8, 0) = "1.0E+20"
        Else
            MySupportedKeysArr(8, 0) = "0.2"
        End If

        MySupportedKeysArr(9, 0) = "*"

        MySupportedKeysArr(10, 0) = "*"

        'second data record
        If qImplicit_G = True Then
            MySupportedKeysArr(0, 1) = "0.1"
        Else
            MySupportedKeysArr(0, 1) = "1.0"
        End If

        If qImplicit_G = True Then
            MySupportedKeysArr(1, 1) = "0.001"
        Else
            MySupportedKeysArr(1, 1) = "0.5"
        End If

        MySupportedKeysArr(2, 1) = "1.0E-07"

        If qImplicit_G = True Then
            MySupportedKeysArr(3, 1) = "0.0001"
        Else
            MySupportedKeysArr(3, 1) = "0.00001"
        End If

        MySupportedKeysArr(4, 1) = "10.0"

        If qImplicit_G = True Then
            MySupportedKeysArr(5, 1) = "0.01"
        Else
            MySupportedKeysArr(5, 1) = "0.75"
        End If

        MySupportedKeysArr(6, 1) = "1.0E-06"

        If qImplicit_G = True Then
            MySupportedKeysArr(7, 1) = "0.001"
        Else
            MySupportedKeysArr(7, 1) = "0.0001"
        End If

        MySupportedKeysArr(8, 1) = "0.001"

        MySupportedKeysArr(9, 1) = "0.025"

        MySupportedKeysArr(10, 1) = "*"

        'third data record
        If qImplicit_G = True Then
            MySupportedKeysArr(0, 2) = "12"
        Else
            MySupportedKeysArr(0, 2) = "4"
        End If

        MySupportedKeysArr(1, 2) = "1"

        MySupportedKeysArr(2, 2) = "25"

        MySupportedKeysArr(3, 2) = "1"

        MySupportedKeysArr(4, 2) = "8"

        MySupportedKeysArr(5, 2) = "8"

        MySupportedKeysArr(6, 2) = "1.0E+06"

        MySupportedKeysArr(7, 2) = "1.0E+06"

        If qImplicit_G = True Then
            MySupportedKeysArr(8, 2) = "1.0E+06"
        Else
            MySupportedKeysArr(8, 2) = "100.0"
        End If

        If qImplicit_G = True Then
            MySupportedKeysArr(9, 2) = "1.0E+06"
        Else
            MySupportedKeysArr(9, 2) = "200.0"
        End If

        MySupportedKeysArr(10, 2) = "*"

        ' No output is produced while the lines are read; the tokens follow after the loop.
        getEclipseData.getEclipseKeywordLimits(iPos, BeginComments, FirstLine, LastLine, nDataLines, skipFlag)
        ECLipse2Imex.FlagKeywordAsTransLated(iPos, BeginComments, nTrans, nTransKey, skipFlag)

        ' Records are numbered from one as argument lines are met.
        nRecord = 0

        If nDataLines > 0 Then

            For i = FirstLine To LastLine

                MyString = EclipseDictionaryGlobals.zEclipse_AG(i - 1)

                If ECLipse2Imex.checkIfCommentLine(MyString) = True Then

                    ECLipse2Imex.TransLateCommentsToImex(qComments, i + 1, i,
                                                         zImexRun_AG,
                                                         nImexRun_G,
                                                         mImexRun_G,
                                                         nTrans,
                                                         skipFlag)
                    Continue For

                End If

                getEclipseData.processEclipseArgumentLine(MyString, EclipseDataArr, nArgs, skipFlag)

                ' Lines without arguments do not advance nRecord, so they do not take up a record
                ' position.
                If nArgs > 0 Then
                    nRecord = nRecord + 1

                    'only the first three data records are used
                    If nRecord <= 3 Then

                        ' Thirteen slots are filled whether or not the line gave that many, and
                        ' arguments beyond the thirteenth are not read. With a first record of 0.5
                        ' 100, slot 0 becomes 0.5, slot 1 becomes 100, and slot 2 onward take the
                        ' defaults, so slot 2 becomes 0.1.
                        For k = 1 To 13

                            ' Given arguments are copied as written. An asterisk leaves the slot
                            ' as it was, which for a fresh record means unset rather than the
                            ' default, so the output checks below skip that slot.
                            If k <= nArgs Then
                                'take the given argument unless it is defaulted by an asterisk
                                If EclipseDataArr(k - 1) <> "*" Then
                                    TuningArr(k - 1, nRecord - 1) = EclipseDataArr(k - 1)
                                End If
                            Else
                                'arguments not given take the default value
                                TuningArr(k - 1, nRecord - 1) = MySupportedKeysArr(k - 1, nRecord - 1)
                            End If

                        Next

                    End If

                End If

                ' Every non-comment line is flagged, including records beyond the third.
                ECLipse2Imex.FlagLineAsTransLated(i, nTrans, skipFlag)

            Next i

            ' A slot that was never set is Nothing, which this comparison treats as an empty
            ' string, so it passes the asterisk test. The IsNullOrEmpty check is what keeps a bare
            ' *DTWELL from being written when no argument line was found.
            If TuningArr(0, 0) <> "*" Then
                If Not String.IsNullOrEmpty(TuningArr(0, 0)) Then

                    ' Trim removes surrounding spaces from the value before it is joined to the
                    ' keyword.
                    ImexToken = "*DTWELL " + TuningArr(0, 0).Trim

                    ECLipse2Imex.TransLateTokenToImex(0,
                                                      0,
                                                      0,
                                                      ImexToken,
                                                      ImexData,
                                                      EclipseKey,
                                                      BeginDateDelimiters,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      maxImexColumns,
                                                      maxEclipseColumns,
                                                      skipFlag)

                End If
            End If

            ' *DTMAX follows the same two checks as *DTWELL, using slot 1 of the first record.
            If TuningArr(1, 0) <> "*" Then
                If Not String.IsNullOrEmpty(TuningArr(1, 0)) Then

                    ImexToken = "*DTMAX " + TuningArr(1, 0).Trim

                    ECLipse2Imex.TransLateTokenToImex(0,
                                                      0,
                                                      0,
                                                      ImexToken,
                                                      ImexData,
                                                      EclipseKey,
                                                      BeginDateDelimiters,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      maxImexColumns,
                                                      maxEclipseColumns,
                                                      skipFlag)

                End If
            End If

            If TuningArr(2, 0) <> "*" Then
                If Not String.IsNullOrEmpty(TuningArr(2, 0)) Then
                    ' *DTMIN is written only for values below 0.001: a given 0.0001 is written,
                    ' while 0.01 or the default 0.1 writes nothing. A non-numeric value makes CDbl
                    ' throw after *DTWELL and *DTMAX are already out, and errHandler leaves qOK
                    ' False.
                    If CDbl(TuningArr(2, 0)) < 0.001 Then
                        ImexToken = "*DTMIN " + TuningArr(2, 0).Trim
                        ECLipse2Imex.TransLateTokenToImex(0,
                                                          0,
                                                          0,
                                                          ImexToken,
                                                          ImexData,
                                                          EclipseKey,
                                                          BeginDateDelimiters,
                                                          zImexRunKeys_AG,
                                                          nImexRunKeys_G,
                                                          mImexRunKeys_G,
                                                          zImexRun_AG,
                                                          nImexRun_G,
                                                          mImexRun_G,
                                                          maxImexColumns,
                                                          maxEclipseColumns,
                                                          skipFlag)
                    End If
                End If
            End If

        End If

        ' Reached only when all lines were read and the tokens written without a runtime error.
        qOK = True
ExitHere:
        Exit Sub
' Logs the error text tagged with the routine name, then leaves through ExitHere with qOK still
' False.
errHandler:
        ts = "DEBUG"
        ECLipse2Imex.DataImporterDebug(ts, ErrorToString() +
            " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyTUNING", skipFlag)
        Resume ExitHere

    End Sub

End Module
