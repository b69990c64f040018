' Translates one Eclipse ACTIONW or ACTIONG block, read from the shared zEclipse_AG line array,
' into IMEX trigger text. Each output line goes through TransLateTokenToImex into the shared run
' arrays zImexRunKeys_AG and zImexRun_AG. Starting at the stage returned by
' getEclipseKeywordLimits, the first non-comment line is read as the trigger record: its quantity
' mnemonic is mapped to an IMEX token and its threshold is passed through convertValue. Later
' lines, up to ENDACTIO or the next ACTIONW/ACTIONG, are written out as "**" comment lines and
' flagged as translated, because the actions themselves are not converted. A runtime error is
' logged through DataImporterDebug and leaves qOK False.
Option Strict Off
Option Explicit On

Partial Module ECLipse2Imex
	
    ''' <summary>
    ''' zKey must be "ACTIONW" or "ACTIONG" because it decides how the record fields are read; any
    ''' other value still parses the record but emits nothing for it. iPos is advanced once for each
    ''' keyword line consumed, and nTrans and nTransKey are updated through the Flag routines. qOK
    ''' comes back True only when the loop ends without a runtime error.
    ''' </summary>
    Sub TransLateEclipseKeysACTION(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qTrans As Boolean, ByRef qOK As Boolean)
        'DBDICT:==========================================================
        ' TransLateEclipseKeysACTION translates the ACTIONW,ACTIONG Eclipse keywords
        ' to IMEX *TRIGGER keywords
        '
        ' Sample input is:
        '
        ' ACTIONG      
        'NON   GRUP11   GOPR   >   5000.0 /
        '/
        ' Output would be
        '
        ' *TRIGGER 'NON' *ON_GROUP 'GRUP11' STO_RP > 5000.0
        '
        ' datagroup:Triggers
        ' subgroup:

        Dim zName As String

        Dim delim As String
        Dim zUnits As String

        Dim chkWord As String
        Dim zToken As String
        Dim q As Double

        Dim iRes As Integer
        Dim nSkip As Integer
        Dim nRecord As Integer
        Dim qDefault As Boolean
        Dim nSize As Integer

        Dim iTime As Integer
        Dim iIteration As Integer

        Dim iStage As Integer
        Dim iKeyStage As Integer
        Dim k As Integer
        ' qOK is cleared first because ErrorHandler never sets it, so any jump there leaves the
        ' caller seeing failure.
        qOK = False


        ' From here on, any runtime error jumps to ErrorHandler and the rest of the block is left
        ' unprocessed, for example CDbl on a blank or non-numeric field.
        On Error GoTo ErrorHandler

        Dim zDataType As String
        Dim zGrp As String
        Dim zWell As String
        Dim zMIS As String
        Dim zFunct As String
        Dim zNum As String
        Dim zINC As String

        Dim qSkip As Boolean

        Dim iErr As Integer

        Dim iToken As Integer


        Dim zToken1 As String

        Dim jCounter As Integer

        Dim zKeyTmp As String
        Dim zComments As String
        Dim zFileName As String
        Dim zMessage As String

        Dim zQ As String

        ' ret starts as a one-element array and is filled by upDateArguments with the seven record
        ' fields in record order.
        Dim ret() As String

        Dim zID As String

        ' qACTION turns True when the quantity mnemonic has no IMEX trigger token, which switches
        ' the output from a *TRIGGER line to a commented copy of the record. It is set once per
        ' call and never cleared, which is enough because only one record line per call reaches
        ' the Select Case.
        Dim qACTION As Boolean

        zComments = ""
        zKeyTmp = ""
        zName = ""
        zWell = ""
        zFileName = ""
        ret = New String(0) {}
        ' z receives the raw tokens of the record line. def holds the fallback for each of the
        ' seven fields: blanks for name, target, quantity, operator and value, "1" for the times
        ' field and "0.0" for the increment. These last two are exactly the values that suppress
        ' *APPLY_TIMES and *INCREMENT further down.
        Dim z(6) As String
        Dim def(6) As String
        delim = "	"
        def(0) = " "
        def(1) = " "
        def(2) = " "
        def(3) = " "
        def(4) = " "
        def(5) = "1"
        def(6) = "0.0"


        ' Only iStage and qDefault from this call are used. iStage is the one-based position of
        ' the first line read, and the nSkip it returns is overwritten on the next statement.
        Call getEclipseKeywordLimits(iPos, iRes, iStage, nSkip, nRecord, qDefault)
        qACTION = False
        ' qSkip stays True until the first non-comment line has been handled, which marks that
        ' line as the trigger record; every later line is treated as part of the action body.
        qSkip = True

        ' The scan bound is the end of zEclipse_AG, but the loop normally stops earlier, at
        ' ENDACTIO or at the next ACTIONW/ACTIONG.
        nSkip = UBound(zEclipse_AG) + 1
        ' Begin processing the SCHEDULE Section Keywords
        k = iStage - 1
        ' k tracks jCounter and is one-based, so zEclipse_AG(k - 1) is the current line. For
        ' example, with iStage = 5 the first line read is index 4, and with the bound UBound + 1
        ' the last line read is index UBound.
        For jCounter = iStage To nSkip
            k = k + 1
            zKeyTmp = zEclipse_AG(k - 1)

            ' ENDACTIO closes the block: *END_TRIGGER is emitted, the terminator is counted as a
            ' consumed keyword and flagged with its line number k, and the loop stops.
            If zKeyTmp = "ENDACTIO" Then

                zKeyTmp = "*END_TRIGGER"
                Call TransLateTokenToImex(0, 0, 0, zKeyTmp, zComments, iToken, zFileName, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iTime, iIteration, qDefault)
                ' iPos counts consumed keywords, so it is advanced before FlagKeywordAsTransLated
                ' receives it together with k.
                iPos += 1
                Call FlagKeywordAsTransLated(iPos, k, nTrans, nTransKey, qDefault)
                nSkip = k - 1

                Exit For
            ElseIf zKeyTmp = "ACTIONW" Or zKeyTmp = "ACTIONG" Then
                nSkip = k - 1
                Exit For
            ElseIf checkIfCommentLine(zKeyTmp) Then

                ' Comment lines can appear before the record without using up qSkip. They go to
                ' the run output arrays, like the trigger lines.
                Call TransLateCommentsToImex(qComments, k + 1, k, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDefault)
            Else
                If qSkip Then

                    ' processEclipseArgumentLine splits the record into z and reports the token
                    ' count in nSize. A line that yields no tokens produces no trigger at all, yet
                    ' it still clears qSkip below, so it counts as the record.
                    Call processEclipseArgumentLine(zKeyTmp, z, nSize, qDefault)

                    If (nSize > 0) Then
                        ' upDateArguments merges the parsed tokens with def, seven fields in all,
                        ' into ret.
                        Call upDateArguments(z, nSize, def, 7, ret, qDefault)
                        ' For ACTIONW the fields are the trigger name, the well (zMIS), the
                        ' quantity mnemonic (zFunct), the comparison operator (zID), the
                        ' threshold, the times and the increment. CDbl on the threshold raises on
                        ' a blank or non-numeric field, which sends control to ErrorHandler.
                        If zKey = "ACTIONW" Then
                            zName = ret(0)
                            zMIS = ret(1)
                            zFunct = ret(2)
                            zID = ret(3)
                            q = CDbl(ret(4))
                            zNum = ret(5)
                            zINC = ret(6)
                            ' Each supported well quantity selects an IMEX token and a unit
                            ' category, and the threshold is passed through convertValue with that
                            ' category and zUnits_G. For example, WOPR and WCPR use STO, WGPR uses
                            ' GRAT, WLPR uses LRAT and WBHP uses PRES. Mnemonics listed without a
                            ' token, and any unlisted one, set qACTION instead.
                            Select Case zFunct
                                Case "WOPR"
                                    ' Here chkWord and zUnits swap roles compared with the other
                                    ' cases, and the argument order in the call is swapped too.
                                    ' convertValue therefore gets the same arguments as elsewhere:
                                    ' "STO" followed by an empty string.
                                    zToken = "STO_RP"
                                    chkWord = "STO"
                                    zUnits = ""
                                    q = convertValue(chkWord, zUnits, zUnits_G, q)
                                    ' Double.ToString formats with the current culture, which
                                    ' InitGlobals sets so that the decimal separator is a period.
                                    zQ = q.ToString
                                Case "WOPT"
                                    zToken = "STO_CP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WOIR"
                                    zToken = "STO_RI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WOIT"
                                    zToken = "STO_CI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WWPR"
                                    zToken = "STW_RP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WWPT"
                                    zToken = "STW_CP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WWIR"
                                    zToken = "STW_RI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WWIT"
                                    zToken = "STW_CI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WGPR"
                                    zToken = "STG_RP"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WGPT"
                                    zToken = "STG_CP"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WGIR"
                                    zToken = "STG_RI"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WGIT"
                                    zToken = "STG_CI"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WLPR"
                                    zToken = "STL_RP"
                                    zUnits = "LRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WLPT"
                                    zToken = "STL_CP"
                                    zUnits = "LRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WVPR"
                                    qACTION = True
                                Case "WVPT"
                                    qACTION = True
                                Case "WVIR"
                                    qACTION = True
                                Case "WVIT"
                                    qACTION = True
                                Case "WWGPR"
                                    qACTION = True
                                Case "WWGPT"
                                    qACTION = True
                                Case "WWGIR"
                                    qACTION = True
                                Case "WWGIT"
                                    qACTION = True
                                ' The ratio quantities use one name as both IMEX token and unit
                                ' category: WGOR gives GOR, WWCT gives WCUT, WWGR gives WGR and
                                ' WGLR gives GLR.
                                Case "WGOR"
                                    zToken = "GOR"
                                    zUnits = "GOR"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WWCT"
                                    zToken = "WCUT"
                                    zUnits = "WCUT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WWGR"
                                    zToken = "WGR"
                                    zUnits = "WGR"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WGLR"
                                    zToken = "GLR"
                                    zUnits = "GLR"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WBHP"
                                    zToken = "BHP"
                                    zUnits = "PRES"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WBGLR"
                                    qACTION = True
                                ' These three labels are matched literally, including the "_nn"
                                ' text. A mnemonic such as WXMF_01 therefore falls through to Case
                                ' Else, which gives the same unsupported result.
                                Case "WXMF_nn"
                                    qACTION = True
                                Case "WYMF_nn"
                                    qACTION = True
                                Case "WZMF_nn"
                                    qACTION = True
                                Case "WCPR"
                                    zToken = "PLY-RP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "WCPC"
                                    qACTION = True
                                Case "WSPR"
                                    qACTION = True
                                Case "WSPC"
                                    qACTION = True
                                Case "WTPR"
                                    qACTION = True
                                Case "WRPC"
                                    qACTION = True
                                Case "WNLPR"
                                    qACTION = True
                                Case "WCNMR"
                                    qACTION = True
                                ' Case Else treats any mnemonic not listed above exactly like the
                                ' listed unsupported ones.
                                Case Else
                                    qACTION = True
                            End Select

                            ' A supported quantity produces a *TRIGGER ... *ON_WELL line. The
                            ' warning after it is raised in every such case, because only the
                            ' trigger condition is converted and the actions inside the block are
                            ' not.
                            If qACTION = False Then
                                ' The line break comes after the optional clauses, so
                                ' *APPLY_TIMES and *INCREMENT stay on the trigger line. For
                                ' example, name NON, well P1, WOPR, ">" and a converted value
                                ' reading 5000 with 2 times give "*TRIGGER 'NON' *ON_WELL 'P1'
                                ' STO_RP > 5000 *APPLY_TIMES 2".
                                zKeyTmp = "*TRIGGER '" & zName & "' *ON_WELL '" & zMIS & "' " & zToken & " " & zID & " " & zQ
                                ' zNum and zINC are compared as numbers, so a times field of "1.0"
                                ' or an increment of "0" still leaves the clause out. A
                                ' non-numeric field raises and goes to ErrorHandler.
                                If CDbl(zNum) <> 1.0 Then
                                    zKeyTmp = zKeyTmp & " *APPLY_TIMES " & zNum
                                End If
                                If CDbl(zINC) <> 0.0 Then
                                    zKeyTmp = zKeyTmp & " *INCREMENT " & zINC
                                End If
                                ' Environment.NewLine ends the trigger line inside the string
                                ' handed to TransLateTokenToImex.
                                zKeyTmp = zKeyTmp & Environment.NewLine
                                Call TransLateTokenToImex(0, 0, 0, zKeyTmp, zComments, iToken, zFileName, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iTime, iIteration, qDefault)
                                ' The message is shown in a MsgBox only when qSilent_G is False,
                                ' but it is logged through DataImporterDebug either way.
                                zMessage = "WARNING: the ACTION keywords would not get translated in the Eclipse keyword ACTIONW"
                                If qSilent_G = False Then
                                    Call MsgBox(zMessage)
                                End If
                                ' zID is reused as the log category once the operator it held has
                                ' already been written into the trigger line.
                                zID = "DEBUG"
                                Call DataImporterDebug(zID, zMessage, qDefault)
                            Else
                                ' Unsupported conditions are kept in the output as comments: the
                                ' keyword name and then the record line as held in zKeyTmp, each
                                ' prefixed with "** ". The message names the offending mnemonic so
                                ' the log shows which condition was dropped.
                                zMessage = "The trigger condition " & zFunct & " in the ACTIONW keyword is not supported in IMEX"

                                If qSilent_G = False Then
                                    Call MsgBox(zMessage)
                                End If
                                zID = "DEBUG"
                                Call DataImporterDebug(zID, zMessage, qDefault)
                                zKeyTmp = "** " & zKey & Environment.NewLine & "** " & zKeyTmp
                                Call TransLateTokenToImex(0, 0, 0, zKeyTmp, zComments, iToken, zFileName, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iTime, iIteration, qDefault)
                            End If
                        ElseIf zKey = "ACTIONG" Then
                            ' For ACTIONG the second field is the group name, the third field,
                            ' held in zWell, is the group quantity mnemonic, and the fourth, held
                            ' in zDataType, is the comparison operator.
                            zName = ret(0)
                            zGrp = ret(1)
                            zWell = ret(2)
                            zDataType = ret(3)
                            q = CDbl(ret(4))
                            zNum = ret(5)
                            zINC = ret(6)
                            ' Group mnemonics map to the same IMEX tokens and unit categories as
                            ' their well counterparts, for example GOPR like WOPR and GCPR like
                            ' WCPR. Unlisted ones set qACTION.
                            Select Case zWell
                                Case "GOPR"
                                    zToken1 = "STO_RP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GOPT"
                                    zToken1 = "STO_CP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GOIR"
                                    zToken1 = "STO_RI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GOIT"
                                    zToken1 = "STO_CI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GWPR"
                                    zToken1 = "STW_RP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GWPT"
                                    zToken1 = "STW_CP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GWIR"
                                    zToken1 = "STW_RI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GWIT"
                                    zToken1 = "STW_CI"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GGPR"
                                    zToken1 = "STG_RP"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GGPT"
                                    zToken1 = "STG_CP"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GGIR"
                                    zToken1 = "STG_RI"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GGIT"
                                    zToken1 = "STG_CI"
                                    zUnits = "GRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GLPR"
                                    zToken1 = "STL_RP"
                                    zUnits = "LRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GLPT"
                                    zToken1 = "STL_CP"
                                    zUnits = "LRAT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GVPR"
                                    qACTION = True
                                Case "GVPT"
                                    qACTION = True
                                Case "GVIR"
                                    qACTION = True
                                Case "GVIT"
                                    qACTION = True
                                Case "GWGPR"
                                    qACTION = True
                                Case "GWGPT"
                                    qACTION = True
                                Case "GWGIR"
                                    qACTION = True
                                Case "GWGIT"
                                    qACTION = True
                                Case "GGOR"
                                    zToken1 = "GOR"
                                    zUnits = "GOR"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GWCT"
                                    zToken1 = "WCUT"
                                    zUnits = "WCUT"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GWGR"
                                    zToken1 = "WGR"
                                    zUnits = "WGR"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GGLR"
                                    zToken1 = "GLR"
                                    zUnits = "GLR"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GCPR"
                                    zToken1 = "PLY-RP"
                                    zUnits = "STO"
                                    chkWord = ""
                                    q = convertValue(zUnits, chkWord, zUnits_G, q)
                                    zQ = q.ToString
                                Case "GCPC"
                                    qACTION = True
                                Case "GSPR"
                                    qACTION = True
                                Case "GSPC"
                                    qACTION = True
                                Case "GTPR"
                                    qACTION = True
                                Case "GTPC"
                                    qACTION = True
                                Case "GEXGR"
                                    qACTION = True
                                Case "GNLPR"
                                    qACTION = True
                                Case "GCNMR"
                                    qACTION = True
                                Case Else
                                    qACTION = True
                            End Select

                            If qACTION = False Then
                                ' Worked example: fields NON, GRUP11, GOPR, >, 5000.0, 1 and 0.0
                                ' give the token STO_RP. If convertValue returns 5000,
                                ' Double.ToString writes "5000", so the line is "*TRIGGER 'NON'
                                ' *ON_GROUP 'GRUP11' STO_RP > 5000" with neither optional clause.
                                zKeyTmp = "*TRIGGER '" & zName & "' *ON_GROUP '" & zGrp & "' " & zToken1 & " " & zDataType & " " & zQ
                                If CDbl(zNum) <> 1.0 Then
                                    zKeyTmp = zKeyTmp & " *APPLY_TIMES " & zNum
                                End If
                                If CDbl(zINC) <> 0.0 Then
                                    zKeyTmp = zKeyTmp & " *INCREMENT " & zINC
                                End If
                                zKeyTmp = zKeyTmp & Environment.NewLine
                                Call TransLateTokenToImex(0, 0, 0, zKeyTmp, zComments, iToken, zFileName, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iTime, iIteration, qDefault)
                                ' As in the ACTIONW branch, the warning fires on every successful
                                ' group trigger, because the action lines that follow are only
                                ' copied as comments.
                                zMessage = "WARNING: the ACTION keywords would not get translated in the Eclipse keyword ACTIONG"
                                If qSilent_G = False Then
                                    Call MsgBox(zMessage)
                                End If
                                zID = "DEBUG"
                                Call DataImporterDebug(zID, zMessage, qDefault)
                            Else
                                zMessage = "The trigger condition " & zWell & " in the ACTIONG keyword is not supported in IMEX"

                                If qSilent_G = False Then
                                    Call MsgBox(zMessage)
                                End If
                                zID = "DEBUG"
                                Call DataImporterDebug(zID, zMessage, qDefault)
                                ' The group branch comments out unsupported conditions the same
                                ' way, so the keyword name and the record both stay visible in the
                                ' IMEX run output.
                                zKeyTmp = "** " & zKey & Environment.NewLine & "** " & zKeyTmp
                                Call TransLateTokenToImex(0, 0, 0, zKeyTmp, zComments, iToken, zFileName, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iTime, iIteration, qDefault)
                            End If

                        End If
                    End If
                End If
                ' The record line only clears qSkip here: it was translated above and is not
                ' passed to either Flag routine. Every later line takes the Else branch, whether
                ' it is an action body line or a "/" terminator.
                If qSkip Then
                    qSkip = False
                Else

                    ' checkIfKeyWord classifies the line. A positive iErr is handled as a keyword
                    ' line, advancing iPos and flagging it by keyword; otherwise only the single
                    ' line k is flagged.
                    Call checkIfKeyWord(zKeyTmp, iErr, iTime, iKeyStage, IsSect_G, qDefault)
                    If iErr > 0 Then
                        iPos += 1
                        Call FlagKeywordAsTransLated(iPos, k, nTrans, nTransKey, qDefault)
                    Else
                        Call FlagLineAsTransLated(k, nTrans, qDefault)
                    End If


                    ' Every body line, keyword or not, is written to the run output as an IMEX
                    ' comment, so the untranslated actions remain visible in the result.
                    zKeyTmp = "** " & zKeyTmp

                    Call TransLateTokenToImex(0, 0, 0, zKeyTmp, zComments, iToken, zFileName, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iTime, iIteration, qDefault)
                End If
            End If
        Next

        ' Reached after ENDACTIO, after the next ACTIONW/ACTIONG, or at the end of zEclipse_AG.
        qOK = True
ExitHere:
        Exit Sub

' Logs the runtime error text with this routine's name under the DEBUG category, reusing zNum for
' the message, then leaves with qOK still False. Lines already sent to the run arrays and flags
' already set are not undone.
ErrorHandler:
        zID = "DEBUG"
        zNum = ErrorToString() & " in " & "ECLipse2Imex - TransLateEclipseKeysACTION"
        Call DataImporterDebug(zID, zNum, qDefault)
        Resume ExitHere
    End Sub


End Module
