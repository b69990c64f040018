' Turns keyword blocks from the source deck (zEclipse_AG) into lines appended to seven target
' section buffers. Each buffer is a line array with count and capacity globals, plus a keyword
' table whose rows hold a keyword line and that line's 1-based position in the buffer.
' TransLateArgumentsToImex walks a keyword's data lines and looks up each argument's row in
' zECL2Imex_AG. It resolves a section number from 1 to 7 with whichImexSectionIndex and hands the
' token to TransLateTokenToImex, which either appends a new keyword line or rewrites the one
' already there. InsertLines, InsertWarning and InsertMessage pick a section's globals by the same
' number and append through InsertLinesinIMEX, InsertWarningInIMEX and InsertMessageinImex, which
' grow the buffer with fromLibs.checkLoadStringArray before raising the count and writing at count
' minus one. Each routine clears qOK on entry and sends run-time errors to DataImporterDebug
' before leaving through Exit_Section.
Partial Module ECLipse2Imex

    ''' <summary>
    ''' Translates every line of the source keyword found at iKey. Comment lines go to
    ''' TransLateComments. Data lines are split into tokens and matched against nArgs consecutive
    ''' rows of zECL2Imex_AG that start after row iTrans, and each token goes to the section buffer
    ''' its row names. iKeyIndex is overwritten for each argument, so on return it holds the value
    ''' for the last argument handled.
    ''' </summary>
    Public Sub TransLateArgumentsToImex(ByRef qComments As Boolean,
                                        ByRef iKey As Integer,
                                        ByRef iTrans As Integer,
                                        ByRef iKeyIndex As Integer,
                                        ByRef iEclSect As Integer,
                                        ByRef nArgs As Integer,
                                        ByRef nTrans As Integer,
                                        ByRef nTransKey As Integer,
                                        ByRef qOK As Boolean)


        qOK = False

        On Error GoTo Err_Section

        Dim i, j, k, kk, kq As Integer

        Dim iBeg As Integer
        Dim iEnd As Integer
        Dim jBeg As Integer
        Dim jEnd As Integer

        Dim nKeyWord As Integer
        Dim nKeyData As Integer

        Dim jLoc As Integer
        Dim kArg As Integer

        Dim iIMX As Integer
        Dim iIMXArg As Integer
        Dim nECLX As Integer                        'number of Eclipse keyword line tokens

        Dim qSTOP As Boolean

        Dim zArg As String = ""                     'Eclipse argument name
        Dim zECL As String                          'Eclipse keyword line
        Dim zECLX() As String                       'Eclipse keyword line token
        Dim zArgX As String = ""                    'Eclipse keyword
        Dim zArgIMX As String = ""                  'Eclipe keyword same as Imex keyword
        Dim zIMXKEY As String = ""                  'Imex keyword
        Dim zIMXSET As String = ""
        Dim zIMX As String = ""                      'IMEX various things
        Dim zIMXx As String
        Dim qData As Boolean

        zECL = ""
        zArgX = ""
        zArgIMX = ""
        zIMX = ""
        zIMXKEY = ""
        zIMXSET = ""

        ' The token array starts with one empty element so that it exists before it is passed
        ' ByRef to processEclipseArgumentLine on each data line.
        ReDim zECLX(0)

        ' jLoc is a local copy of iKey, so anything the limit call writes to its first argument
        ' does not reach the caller's iKey.
        jLoc = iKey
'
' get limits for the Eclipse keyword
'
        getEclipseData.getEclipseKeywordLimits(jLoc,
                                               nKeyWord,
                                               iBeg,
                                               iEnd,
                                               nKeyData,
                                               qSTOP)
'
' for each keyword line ...
'
        If nKeyData > 0 Then
            ' iBeg and iEnd are 1-based line numbers into zEclipse_AG, hence the i - 1 index. A
            ' keyword with nKeyData of 0 is skipped entirely and still returns qOK True.
            For i = iBeg To iEnd
                '
                ' -- get each line
                '
                zECL = EclipseDictionaryGlobals.zEclipse_AG(i - 1)
                '
                '-- chk if full line comment, if so, output comment
                '
                qData = checkIfCommentLine(zECL)
                ' A full comment line is handed over with the range i to i + 1 and with iIMX as it
                ' stands. That is the section resolved for the previous data line of this keyword,
                ' or 0 if no data line has been processed yet.
                If qData Then
                    TransLateComments(qComments, i, i + 1, iIMX, nTrans, qSTOP)
                    ' Jumping to Next_i skips FlagLineAsTransLated, so comment lines are not
                    ' flagged by this routine.
                    GoTo Next_i
                End If
                '
                ' -- Get argument line
                '
                Call getEclipseData.processEclipseArgumentLine(zECL,
                                                               zECLX,
                                                               nECLX,
                                                               qSTOP)
                ' Rows iTrans + 1 to iTrans + nArgs of zECL2Imex_AG describe this keyword's
                ' arguments, one row per argument, and the same rows are reread for every data
                ' line. Example: iTrans = 10 and nArgs = 3 give rows 11 to 13, read at 0-based
                ' indices 10 to 12.
                jBeg = iTrans + 1
                jEnd = iTrans + nArgs
                ' kk and kq are passed as the nTrans and nTransKey counters of
                ' TransLateTokenToImex. They restart at 0 on every line and are never copied back,
                ' so counts made there do not reach this routine's nTrans or nTransKey.
                kk = 0
                kq = 0
                '
                ' for each argument ...
                '
                If nECLX > 0 Then
                    ' With nECLX of 0 every argument is skipped, but the line is still flagged
                    ' after this block.
                    For j = jBeg To jEnd
                        '
                        ' get argument bounds for that key word
                        '
                        zIMXSET = Ecl2ImexGlobals.zECL2Imex_AG(7, j - 1)

                        ' Column 2 is the 1-based position of the source token on the line; Val
                        ' turns a non-numeric cell into 0.
                        kArg = Val(Ecl2ImexGlobals.zECL2Imex_AG(2, j - 1))

                        Call whichImexSectionIndex(zIMXSET,
                                                   iIMX,
                                                   qSTOP)
                        '
                        ' gather data for the current keyword token
                        '
                        zIMXKEY = Ecl2ImexGlobals.zECL2Imex_AG(4, j - 1)    'Eclipse keyword line
                        ' Column 5 becomes zImexArg in TransLateTokenToImex, the fallback argument
                        ' used when the chosen token and its column 1 default are both empty.
                        zIMXSET = Ecl2ImexGlobals.zECL2Imex_AG(5, j - 1)    'IMEX Keyword
                        ' Column 6 is the token position within the target keyword line where
                        ' InsertImexArgument places the argument.
                        iIMXArg = Val(Ecl2ImexGlobals.zECL2Imex_AG(6, j - 1)) 'Imex Arguement number
                        zArgIMX = Ecl2ImexGlobals.zECL2Imex_AG(1, j - 1)    'Eclipse Arguement name

                        '
                        ' chk if the Eclipse keyword has the argument ...
                        '
                        If kArg <= nECLX Then
                            ' A token present on the line wins. Example: kArg = 2 with tokens A B
                            ' takes B, while kArg = 3 falls back to the default. kArg must be at
                            ' least 1, because 0 would index -1 and raise into the error handler,
                            ' abandoning the rest of the keyword.
                            zArgX = zECLX(kArg - 1)
                            ' An empty or "*" token falls back to the column 1 default, just as a
                            ' line too short to reach position kArg does.
                            If zArgX = "" Or zArgX = "*" Then zArgX = zArgIMX
                        Else
                            zArgX = zArgIMX
                        End If
                        '
                        iKeyIndex = getImexKeyWordInstances(zIMXKEY, iIMX, qSTOP)
                        '
                        ' translate Eclipse keyword with that argument ...
                        '
                        If iIMX = 1 Then
                            ' Section numbers 1 to 7 select the I/O, GRID, MODEL, ROCKFLUID,
                            ' INITIAL, NUMERICAL and RUN buffers, in the same order as
                            ' InsertLines. An iIMX of 0, from a section name that matched nothing,
                            ' skips the argument with no output.
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexIOKeys_AG,
                                                      nImexIOKeys_G,
                                                      mImexIOKeys_G,
                                                      zImexIO_AG,
                                                      nImexIO_G,
                                                      mImexIO_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        ElseIf iIMX = 2 Then
                            ' Each branch passes the same token data and differs only in the
                            ' keyword table, buffer and their count and capacity globals.
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexGridKeys_AG,
                                                      nImexGridKeys_G,
                                                      mImexGridKeys_G,
                                                      zImexGrid_AG,
                                                      nImexGrid_G,
                                                      mImexGrid_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        ElseIf iIMX = 3 Then
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexModelKeys_AG,
                                                      nImexModelKeys_G,
                                                      mImexModelKeys_G,
                                                      zImexModel_AG,
                                                      nImexModel_G,
                                                      mImexModel_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        ElseIf iIMX = 4 Then
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexRockFLuidKeys_AG,
                                                      nImexRockFluidKeys_G,
                                                      mImexRockFluidKeys_G,
                                                      zImexRockFluid_AG,
                                                      nImexRockFluid_G,
                                                      mImexRockFluid_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        ElseIf iIMX = 5 Then
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexInitialKeys_AG,
                                                      nImexInitialKeys_G,
                                                      mImexInitialKeys_G,
                                                      zImexInitial_AG,
                                                      nImexInitial_G,
                                                      mImexInitial_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        ElseIf iIMX = 6 Then
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexNumericalKeys_AG,
                                                      nImexNumericalKeys_G,
                                                      mImexNumericalKeys_G,
                                                      zImexNumerical_AG,
                                                      nImexNumerical_G,
                                                      mImexNumerical_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        ElseIf iIMX = 7 Then
                            ' This is the last branch, so any iIMX outside 1 to 7 leaves this
                            ' argument untranslated while the line is still flagged.
                            Call TransLateTokenToImex(iKey,
                                                      i,
                                                      iKeyIndex,
                                                      zIMXKEY,
                                                      zIMXSET,
                                                      iIMXArg,
                                                      zArgX,
                                                      zImexRunKeys_AG,
                                                      nImexRunKeys_G,
                                                      mImexRunKeys_G,
                                                      zImexRun_AG,
                                                      nImexRun_G,
                                                      mImexRun_G,
                                                      kk,
                                                      kq,
                                                      qSTOP)
                        End If
                        '
                    Next j
                End If
                ' Every non-comment line is flagged, including lines with no tokens and lines
                ' whose arguments all mapped to no section.
                Call FlagLineAsTransLated(i, nTrans, qSTOP)
Next_i:
            Next i
        End If

        ' This is reached only after the loop completes. A run-time error jumps to Err_Section,
        ' and Resume Exit_Section returns with qOK still False.
        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        ' The message names the module and routine so the debug output shows which step raised.
        ' qSTOP receives the logger's result and is not checked.
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - TransLateArgumentsToImex",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Copies a keyword that has no translation into zSect as comment lines, with warning block 2
    ''' before it and warning block 3 after it. nLine is increased by the number of copied lines.
    ''' </summary>
    Public Sub TransLateUnknownToImex(ByRef iKey As Integer,
                                 ByRef iKeyPos As Integer,
                                 ByRef zSect() As String,
                                 ByRef nSect As Integer,
                                 ByRef mSect As Integer,
                                 ByRef nLine As Integer,
                                 ByRef qOK As Boolean
                                 )

        ' qOK is cleared on entry here, so after a run-time error it returns False.
        qOK = False

        On Error GoTo Err_Section

        Dim i, iBeg, iEnd, nArg As Integer
        Dim qSTOP As Boolean = False

        Dim zIMX As String = ""

        ' From this call only iEnd and nArg are used further on. iBeg is replaced right after by
        ' iKeyPos as it stands after the call, so the copy starts at iKeyPos.
        Call getEclipseData.getEclipseKeywordLimits(iKey, iKeyPos, iBeg, iEnd, nArg, qSTOP)
        iBeg = iKeyPos
        '  write comment out IMEX file to indicate the Translate Error
        Call InsertWarningInIMEX(2, zSect, nSect, mSect, qSTOP)
        '
        '  resize IMEX keyword array
        '
        Call fromLibs.checkLoadStringArray(zSect, nSect + nArg + 1, 100, mSect, qSTOP)
        '
        '  write comment out IMEX file
        '
        For i = iBeg To iEnd
            ' Capacity for nSect + nArg + 1 entries is requested after the leading warning is
            ' appended, so it covers nArg + 1 more lines. Each keyword line is turned into a
            ' comment by TransLateAsImexComment and written at nSect - 1 once the count has been
            ' raised.
            zIMX = TransLateAsImexComment(zEclipse_AG(i - 1))
            nSect += 1
            ' nLine is the caller's running total and grows by one per copied line; the warning
            ' lines are not counted in it.
            nLine += 1
            zSect(nSect - 1) = zIMX

        Next i
        '
        '  write comment out IMEX file to indicate the Translate Error
        '
        Call InsertWarningInIMEX(3, zSect, nSect, mSect, qSTOP)

        qOK = True
Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - TransLateUnknownToImex",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Appends warning block iWarnType to the section buffer chosen by IMEXSect, using the same 1
    ''' to 7 numbering as InsertLines.
    ''' </summary>
    Public Sub InsertWarning(ByRef iWarnType As Integer,
                             ByRef IMEXSect As Integer,
                             ByRef qOK As Boolean)

        qOK = False

        On Error GoTo Err_Section

        Dim qSTOP As Boolean

        ' An IMEXSect outside 1 to 7 writes nothing yet still returns qOK True. The callee's
        ' result lands in qSTOP and is not passed on.
        If IMEXSect = 1 Then
            '
            '  write warning to the I/O section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexIO_AG, nImexIO_G, mImexIO_G, qSTOP)

        ElseIf IMEXSect = 2 Then
            '
            '  write warning to the GRID section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qSTOP)

        ElseIf IMEXSect = 3 Then
            '
            '  write warning to the MODEL section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexModel_AG, nImexModel_G, mImexModel_G, qSTOP)

        ElseIf IMEXSect = 4 Then
            '
            '  write warning to the ROCKFLUID section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qSTOP)

        ElseIf IMEXSect = 5 Then
            '
            '  write warning to the INITIAL section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qSTOP)

        ElseIf IMEXSect = 6 Then
            '
            '  write warning to the NUMERICAL section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qSTOP)

        ElseIf IMEXSect = 7 Then
            '
            '  write warning to the RUN CONTROL section IMEX file
            '
            Call InsertWarningInIMEX(iWarnType, zImexRun_AG, nImexRun_G, mImexRun_G, qSTOP)

        End If

        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - InsertWarning",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Appends one line to zSect, made of the message prefixed with two asterisks and a space, and
    ''' advances nSect by one.
    ''' </summary>
    Public Sub InsertMessageinImex(ByRef zMessage As String,
                                   ByRef zSect() As String,
                                   ByRef nSect As Integer,
                                   ByRef mSect As Integer,
                                   ByRef qOK As Boolean)

        qOK = False

        On Error GoTo Err_Section

        Dim zIMX As String = ""
        Dim qSTOP As Boolean
        Dim no As Integer

        ' no is the number of lines about to be added. Capacity for nSect + 1 entries is requested
        ' before the count is raised, because the write goes to index nSect - 1 afterwards.
        no = 1
        '
        'resize zSect
        '
        Call fromLibs.checkLoadStringArray(zSect, nSect + no, 100, mSect, qSTOP)
        '
        ' translate to Imex file
        zIMX = "** " & zMessage
        ' Example: with nSect = 4 the count becomes 5 and the message lands at index 4, right
        ' after the existing lines.
        nSect = nSect + 1
        '
        zSect(nSect - 1) = zIMX

        qOK = True
Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - InsertMessageInImex",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Routes a single message line to one of the seven section buffers by IMEXSect. Other values
    ''' write nothing and still return qOK True, and the callee's result stays in qSTOP.
    ''' </summary>
    Public Sub InsertMessage(ByRef zMessage As String,
                             ByRef IMEXSect As Integer,
                             ByRef qOK As Boolean)

        qOK = False

        On Error GoTo Err_Section

        Dim qSTOP As Boolean

        If IMEXSect = 1 Then
            '
            '  write message to the I/O section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexIO_AG, nImexIO_G, mImexIO_G, qSTOP)

        ElseIf IMEXSect = 2 Then
            '
            '  write message to the GRID section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qSTOP)

        ElseIf IMEXSect = 3 Then
            '
            '  write message to the MODEL section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexModel_AG, nImexModel_G, mImexModel_G, qSTOP)

        ElseIf IMEXSect = 4 Then
            '
            '  write message to the ROCKFLUID section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qSTOP)

        ElseIf IMEXSect = 5 Then
            '
            '  write message to the INITIAL section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qSTOP)

        ElseIf IMEXSect = 6 Then
            '
            '  write message to the NUMERICAL section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qSTOP)

        ElseIf IMEXSect = 7 Then
            '
            '  write message to the RUN CONTROL section IMEX file
            '
            Call InsertMessageinImex(zMessage, zImexRun_AG, nImexRun_G, mImexRun_G, qSTOP)

        End If

        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - InsertMessage",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Copies the lines of warning type iWarnType from zWarnings_AG into zSect. getWarningLimits
    ''' supplies the 1-based range nBeg to nEnd and the count nWarn, and an nWarn of 0 leaves zSect
    ''' unchanged.
    ''' </summary>
    Public Sub InsertWarningInIMEX(ByRef iWarnType As Integer,
                                   ByRef zSect() As String,
                                   ByRef nSect As Integer,
                                   ByRef mSect As Integer,
                                   ByRef qOK As Boolean)

        qOK = False

        On Error GoTo Err_Section

        Dim i, nBeg, nEnd, nWarn As Integer

        Dim qSTOP As Boolean

        Dim zIMX As String = ""
        '
        ' get translation warning based on type of warning
        '
        Call getWarningLimits(iWarnType, nBeg, nEnd, nWarn, qSTOP)
        '
        ' get warning lines from dictionary
        '
        If nWarn > 0 Then
            '
            'resize zSect
            '
            Call fromLibs.checkLoadStringArray(zSect, nSect + nWarn, 100, mSect, qSTOP)
            '
            ' for each line
            '
            For i = nBeg To nEnd
                ' Example: nBeg = 3, nEnd = 5 and nSect = 10 append zWarnings_AG entries 2 to 4 at
                ' zSect indices 10 to 12, leaving nSect at 13.
                zIMX = zWarnings_AG(i - 1)      'get warning from module
                nSect = nSect + 1               'increment number of IMEX lines
                zSect(nSect - 1) = zIMX
            Next i

        End If

        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - InsertWarningInImex",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Maps a source section name to its target section name and number in two steps.
    ''' whichEclipseSectionIndex gives a 1-based index, which then selects the matching entries of
    ''' the parallel arrays zSectionsToImex_AG and iSectionsToImex_AG.
    ''' </summary>
    Public Sub whichImexSection(ByRef zEclSect As String,
                                ByRef zImexSect As String,
                                ByRef IMEXSect As Integer,
                                ByRef qOK As Boolean
                                )
        qOK = False

        On Error GoTo Err_Section

        ' If the lookup leaves iSect below 1, the first array read raises, and the routine returns
        ' through the error handler with qOK False and both outputs unchanged.
        Dim iSect As Integer
        Dim qSTOP As Boolean

        '
        ' get ECLipse section for that keyword
        '
        Call whichEclipseSectionIndex(zEclSect, iSect, qSTOP)
        '
        ' Get IMEX section for that keyword
        '
        zImexSect = zSectionsToImex_AG(iSect - 1)
        ' Both arrays are read at the same index, so their entries must stay aligned position by
        ' position.
        IMEXSect = iSectionsToImex_AG(iSect - 1)

        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - whichImexSection",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Handles the STOP keyword at iPos: it flags the keyword as translated, finds the target
    ''' section for source section zSect, and appends one "*STOP" line there through InsertLines.
    ''' </summary>
    Public Sub TransLateEclipseKeySTOP(ByRef qComments As Boolean,
                                       ByRef iPos As Integer,
                                       ByRef zSect As String,
                                       ByRef nTrans As Integer,
                                       ByRef nTransKey As Integer,
                                       ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err_Section

        Dim iBeg As Integer
        Dim iEnd As Integer
        Dim nKey As Integer
        Dim nData As Integer
        ' This is a one-element array because InsertLines takes an array and a line count.
        Dim zImex(0) As String

        Dim iIMXSect As Integer

        Dim qSTOP As Boolean

        Dim zIMXSect As String = ""

        '
        ' get keyword limits, length and data
        '
        Call getEclipseData.getEclipseKeywordLimits(iPos,
                                                    iBeg,
                                                    iEnd,
                                                    nKey,
                                                    nData,
                                                    qSTOP)

        ' Flagging happens before the section lookup, so the keyword is already flagged even if
        ' the lookup or the append later fails.
        Call FlagKeywordAsTransLated(iPos,
                                       iBeg,
                                       nTrans,
                                       nTransKey,
                                       qSTOP)     'flag keyword as translated
        '
        Call whichImexSection(zSect,
                              zIMXSect,
                              iIMXSect,
                              qSTOP)
        zImex(0) = "*STOP"
        Call InsertLines(zImex, 1, iIMXSect, qSTOP)

        ' qSTOP is overwritten by each call in turn, so qOK reports only the outcome of
        ' InsertLines, the last call.
        qOK = qSTOP

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeySTOP",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Linear search of the first seven entries of zImexSections_AG; the first exact match gives
    ''' the 1-based result.
    ''' </summary>
    Public Sub whichImexSectionIndex(ByRef zSect As String,
                                     ByRef iSect As Integer,
                                     ByRef qOK As Boolean
                                   )
        '
        '  given IMEX section name find which section
        '
        qOK = False

        On Error GoTo Err_Section

        Dim i As Integer

        Dim qSTOP As Boolean

        ' 0 is the not-found result, and callers that dispatch on 1 to 7 then do nothing with it.
        iSect = 0

        For i = 1 To 7
            If zSect = zImexSections_AG(i - 1) Then
                iSect = i
                Exit For
            End If
        Next i

        ' qOK is True whether or not a match was found, so callers must test iSect rather than
        ' qOK.
        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - whichImexSectionIndex",
                               qSTOP)
        Resume Exit_Section
    End Sub

    Private Sub checkEQUILArray(ByRef zData() As String,
                           ByRef nData As Integer,
                           ByRef qOK As Boolean
                           )
        '
        '  sort columms of EQUIL tables from the IMEX dictionary (iEQUILA(.))
        '  nPVTEQL = Number of entries, NTEQUL = Number supplied in EQUILA (last index of EQUILA used)
        '
        qOK = False

        On Error GoTo Err_Section

        Dim i, j As Integer
        Dim qSTOP As Boolean
        Dim zDataLine() As String
        Dim iDum As Integer

        ' Reordering happens only when the dictionary table has more columns than were supplied.
        ' Otherwise zData comes back unchanged.
        If NPVTEQL_G > NTEQUL_G Then
            '
            ' ALWAYS COME HERE FOR EQUIL table
            '
            zDataLine = New String(nData - 1) {}
            ' copy DATA to avoid overwriting it
            For i = 1 To nData
                ' The copy is needed because the ReDim below discards the contents of zData.
                zDataLine(i - 1) = zData(i - 1)
            Next i
            ' change size of ARRAY to new size (no of columns in IMEX table)
            ReDim zData(NPVTEQL_G - 1)
            ' Assign lines from zDataLine() to new sort
            For i = 1 To NPVTEQL_G
                ' iEquila_AG holds 1-based source column numbers. Example: NPVTEQL_G = 3 and
                ' iEquila_AG = {1, 2, 4} give old(0), old(1), old(3). A number above nData raises
                ' after zData has already been resized. nData is not updated, so the new length is
                ' NPVTEQL_G.
                iDum = iEquila_AG(i - 1)   'Column from dictionary
                zData(i - 1) = zDataLine(iDum - 1)       'Assign accordingly
            Next i
        End If
        '
        qOK = True
Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in checkEQUILArray",
                               qSTOP)
        Resume Exit_Section
    End Sub

    Public Sub InsertLines(ByRef zImex() As String,
                           ByRef nImex As Integer,
                           ByRef IMEXSect As Integer,
                           ByRef qOK As Boolean
                        )
        '
        '  add lines in array zSect to IMEX input file in the appropriate section (IMEXSect)
        '
        qOK = False

        On Error GoTo Err_Section

        Dim qSTOP As Boolean

        ' Numbers 1 to 7 match the numbering of whichImexSectionIndex. The callee's result goes to
        ' qSTOP, and any other IMEXSect leaves every buffer unchanged while qOK is still set True.
        If IMEXSect = 1 Then
            '
            '  write IMEX file to the I/O section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexIO_AG, nImexIO_G, mImexIO_G, qSTOP)

        ElseIf IMEXSect = 2 Then
            '
            '  write SYVOLIA input file to the GRID section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qSTOP)

        ElseIf IMEXSect = 3 Then
            '
            ' write out SYVOLIA input file to the MODEL section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexModel_AG, nImexModel_G, mImexModel_G, qSTOP)

        ElseIf IMEXSect = 4 Then
            '
            '  write SYVOLIA input file to the ROCKFLUID section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qSTOP)

        ElseIf IMEXSect = 5 Then
            '
            '  write SYVOLIA input file to the INITIAL section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qSTOP)

        ElseIf IMEXSect = 6 Then
            '
            '  write SYVOLIA input file to the NUMERICAL section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qSTOP)

        ElseIf IMEXSect = 7 Then
            '
            '  write SYVOLIA input file to the RUN CONTROL section
            '
            Call InsertLinesinIMEX(zImex, nImex, zImexRun_AG, nImexRun_G, mImexRun_G, qSTOP)

        End If
        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in InsertLines",
                               qSTOP)
        Resume Exit_Section
    End Sub

    Private Sub AddRockTabColumn(ByRef zRockTab As String(,),
                            ByRef qOK As Boolean)
        '
        ' Add row to RockTab data after data from dictionary loaded
        '
        qOK = False

        On Error GoTo Err_Section
        Dim qSTOP As Boolean

        Dim i, j As Integer
        ' j1 and i1 are the lengths of the second and first dimensions; UBound raises if zRockTab
        ' has not been allocated.
        Dim j1 As Integer = UBound(zRockTab, 2) + 1
        Dim i1 As Integer = UBound(zRockTab, 1) + 1
        ' The whole table is copied first because ReDim without Preserve empties the array, and
        ' Preserve can only change the last dimension, not the first one being grown here.
        Dim zRockTabX(i1 - 1, j1 - 1) As String
        For j = 1 To j1
            For i = 1 To i1
                zRockTabX(i - 1, j - 1) = zRockTab(i - 1, j - 1)
            Next i
        Next j
        ' The first dimension grows by one, so the added entry is a new row index while the
        ' second-dimension length stays j1.
        i1 = i1 + 1
        ReDim zRockTab(i1 - 1, j1 - 1)
        For j = 1 To j1
            For i = 1 To i1 - 1
                zRockTab(i - 1, j - 1) = zRockTabX(i - 1, j - 1)
            Next i
            ' After the inner loop, the new last row at index i1 - 1 gets a copy of the former
            ' last row at i1 - 2. Example: a 3 by 2 table becomes 4 by 2, with 0-based row 3 equal
            ' to row 2.
            zRockTab(i1 - 1, j - 1) = zRockTabX(i1 - 2, j - 1)
        Next j
        qOK = True
Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in AddRockTabColumn",
                               qSTOP)
        Resume Exit_Section
    End Sub

    Public Sub InsertLinesinIMEX(ByRef zImex() As String,
                            ByRef nImex As Integer,
                            ByRef zSect() As String,
                            ByRef nSect As Integer,
                            ByRef mSect As Integer,
                            ByRef qOK As Boolean)
        '
        '  write array zsect to Imex file
        '
        qOK = False

        On Error GoTo Err_Section

        Dim qSTOP As Boolean

        Dim i As Integer
        Dim no As Integer

        ' When nImex is 0 or less nothing is added. Otherwise capacity for nSect + nImex entries
        ' is requested before any write.
        no = nImex
        '
        'resize zSect
        '
        If no > 0 Then
            Call fromLibs.checkLoadStringArray(zSect, nSect + no, 100, mSect, qSTOP)
            '
            ' write to SYVOLIA input file
            '
            For i = 1 To nImex
                nSect += 1
                ' Elements 0 to nImex - 1 of zImex are appended in order, so zImex must hold at
                ' least nImex entries. Example: nSect = 7 and nImex = 2 write indices 7 and 8 and
                ' leave nSect at 9.
                zSect(nSect - 1) = zImex(i - 1)
            Next i

        End If

        qOK = True
Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in InsertLinesInIMEX",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' zImex is a ';'-separated token line. upDateTokenString receives the new value zArg and the
    ''' position iArg, and TransLateTokenToImex reads the updated line back from zImex after this
    ''' call.
    ''' </summary>
    Public Sub InsertImexArgument(ByRef zArg As String,
                             ByRef iArg As Integer,
                             ByRef zImex As String,
                             ByRef qOK As Boolean)

        qOK = False

        On Error GoTo Err_Section

        Dim qSTOP As Boolean

        Call fromLibs.upDateTokenString(zArg, iArg, ";", zImex, qSTOP)

        ' qOK mirrors the helper's result rather than being set True on normal exit.
        qOK = qSTOP

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - InsertImexArgument",
                               qSTOP)
        Resume Exit_Section
    End Sub

    ''' <summary>
    ''' Adds one argument to a target keyword line in a section buffer, creating the line first if
    ''' the keyword has no row yet. Each row of zKeySect holds the line text in column 0 and, in
    ''' column 1, the 1-based position of that line in zSect, which lets later arguments rewrite a
    ''' line appended earlier.
    ''' </summary>
    Public Sub TransLateTokenToImex(
                                     ByVal iKey As Integer,
                                     ByVal iKeyPos As Integer,
                                     ByVal iKeyIndex As Integer,             'Keyword in Nth position for key TVDPI,TVDP, etc.
                                     ByVal zImexKey As String,
                                     ByVal zImexArg As String,
                                     ByVal ImexArg As Integer,
                                     ByVal zArg As String,
                                     ByRef zKeySect(,) As String,
                                     ByRef nKeySect As Integer,
                                     ByRef mKeySect As Integer,
                                     ByRef zSect() As String,
                                     ByRef nSect As Integer,
                                     ByRef mSect As Integer,
                                     ByRef nTrans As Integer,
                                     ByRef nTransKey As Integer,
                                     ByRef qOK As Boolean
                                     )
        qOK = False

        On Error GoTo Err_Section
        Dim qSTOP As Boolean
        Dim iKeySect As Integer
        Dim qLineOK As Boolean
        Dim qNewLine As Boolean

        Dim zArgX As String = ""
        ' A "*" keyword means there is no target keyword, so the routine returns at once with qOK
        ' False and nothing flagged.
        If zImexKey = "*" Then Exit Sub  'No equivalent Imex keyword

        ' getImexKeyWordPosition is given the instance number iKeyIndex, and a result of 0 is
        ' treated below as meaning no existing row.
        iKeySect = getImexKeyWordPosition(zImexKey, iKeyIndex, zKeySect, nKeySect, qSTOP)

        ' A row found at position 1 is flagged at once. Other existing rows are flagged only if an
        ' argument is written below.
        If iKeySect = 1 Then
            Call FlagKeywordAsTransLated(iKey, iKeyPos, nTrans, nTransKey, qSTOP)
        End If

        If iKeySect = 0 Then
            qNewLine = True
        Else
            qNewLine = False
        End If
        '
        '  add new Imex keyword to Imex key array
        '  copy Eclipse keyword to the first array position of zKeySect(1,nkey)
        '  set calling index (iKey) of zECLipseKeywords into zKeySect(2,nKey)
        '
        If qNewLine Then
            ' The new keyword takes the next row, nKeySect, and the next buffer line, nSect. Both
            ' arrays are grown to those counts before upDateTransLatedKeywords fills them.
            nKeySect = nKeySect + 1
            iKeySect = nKeySect
            nSect = nSect + 1
            '
            ' resize zKeySect
            '
            Call fromLibs.checkLoad2DStringArray(zKeySect, nKeySect, 100, mKeySect, qSTOP)
            '
            '  resize zSect
            '
            Call fromLibs.checkLoadStringArray(zSect, nSect, 100, mSect, qSTOP)
            '
            Call upDateTransLatedKeywords(zImexKey, nKeySect, nSect, False,
                                          zKeySect, zSect, qSTOP)

            Call FlagKeywordAsTransLated(iKey, iKeyPos, nTrans, nTransKey, qSTOP)

        End If
        '
        '===================   ARGUMENT   =====================================
        '
        qLineOK = Not String.IsNullOrEmpty(zArg) Or Not String.IsNullOrEmpty(zImexArg)
        ' An argument is written when either the token or the fallback zImexArg is non-empty. With
        ' both empty, a new keyword line keeps what upDateTransLatedKeywords wrote.
        If qLineOK Then
            '
            '   try arguments for the IMEX Keyword if not argument for Eclipse keyword
            '
            If zArg = "" Then
                zArgX = zImexArg
            Else
                zArgX = zArg
            End If
            '--------------------------------------------------------------------
            ' SYVOLIA keyword arguments translation comes here
            '--------------------------------------------------------------------
            zImexKey = zKeySect(0, iKeySect - 1)
            ' The row's text is read, updated at token position ImexArg, stored back in the row,
            ' and then copied over the buffer line, which keeps the row and the buffer in step.
            InsertImexArgument(zArgX, ImexArg, zImexKey, qSTOP)
            zKeySect(0, iKeySect - 1) = zImexKey
            ' Column 1 gives the 1-based buffer position. Example: a cell holding "5" sends the
            ' updated line to zSect index 4.
            zSect(Val(zKeySect(1, iKeySect - 1)) - 1) = zImexKey

            ' Each written argument flags the keyword again. The counters updated are those the
            ' caller passed, which in TransLateArgumentsToImex are per-line locals.
            Call FlagKeywordAsTransLated(iKey, iKeyPos, nTrans, nTransKey, qSTOP)

        End If
        qOK = True

Exit_Section:
        Exit Sub

Err_Section:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() & " in ECLipse2Imex - TransLateTokenToImex",
                               qSTOP)
        Resume Exit_Section
    End Sub

End Module
