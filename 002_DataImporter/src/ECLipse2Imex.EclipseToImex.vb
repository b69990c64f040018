' Converts Eclipse keywords into IMEX keyword text, which is added to the global output arrays
' kept for each IMEX section (IO, grid, model, rock-fluid, initial, numerical, run).
' checkDirectTransLateToImex looks a keyword up in the zECL2Imex_AG table, giving the matching row
' and how many further rows share its name. TransLateEclipseToImex takes that row and count,
' writes the IMEX keyword to the section named in the row, then writes either the translated
' arguments or the raw data lines. The separator and ENDFIN handlers work on their keywords
' directly: the first builds a *SEPARATOR block for the INITIAL section, and the second resets the
' global grid box. Every routine clears qOK at entry and sets it only after a full run, so a
' caller can tell when the error trap fired.
Partial Module ECLipse2Imex
    Public Sub TransLateEclipseKeyFIELDSEP(ByRef qComments As Boolean,
                                           ByRef iPos As Integer,
                                           ByRef nTrans As Integer,
                                           ByRef nTransKey As Integer,
                                           ByRef qOK As Boolean)

        ' qOK stays False unless execution reaches the end; any runtime error jumps to eTrap, is
        ' logged, and leaves through eExit with qOK still False.
        qOK = False
        On Error GoTo eTrap

        Dim i As Integer
        Dim nArgs As Integer
        Dim zLine As String = ""
        Dim zSep As String = ""
        Dim zGPtype As String = ""
        Dim zName As String = ""
        Dim zTemp As String = ""
        Dim zPres As String = ""
        Dim zLiqOut As String = ""
        Dim zGasOut As String = ""
        Dim zEOSmodel As String = ""
        Dim zNGL As String = ""
        Dim zNGLP As String = ""
        Dim zNGLtemp As String = ""
        Dim zNGLpress As String = ""
        ' All three arrays have slots 0 to 11. zArgs holds the fields parsed from one data line,
        ' zSep_Defs gives the default for each column, and upDateArguments merges the two into
        ' zDefaults.
        Dim zArgs(11) As String
        Dim zSep_Defs(11) As String
        Dim zDefaults(11) As String
        Dim nSep As Integer
        Dim nEOS As Integer
        Dim iPosK As Integer
        Dim iPosI As Integer
        Dim iSep As Integer
        Dim iStage As Integer
        Dim zSepDefLine As String = ""
        Dim zZone As String = ""
        Dim zGrid As String = ""
        Dim zTokens(,) As String
        Dim kKey As Integer
        Dim isEOL As Integer
        Dim nSpace As Integer
        Dim qStop As Boolean

        'Convert separator data to INITIAL section *SEPARATOR data

        'Configuration Data
        zSep_Defs(0) = " "
        ' Temperature and pressure defaults depend on the unit system: FIELD gives 60 and 14.6959,
        ' METRIC gives 15.56 and 1.01325, and any other units give 15.56 and 1.
        If zUnits_G = "FIELD" Then
            zSep_Defs(1) = "60"
        Else
            zSep_Defs(1) = "15.56"
        End If

        If zUnits_G = "FIELD" Then
            zSep_Defs(2) = "14.6959"
        Else
            If zUnits_G = "METRIC" Then
                zSep_Defs(2) = "1.01325"
            Else
                zSep_Defs(2) = "1"
            End If
        End If
        ' Columns 3 to 6 default to "0", which the loops below read as "not given". Column 7
        ' defaults to "1" and becomes the number written after *EOS.
        zSep_Defs(3) = "0"
        zSep_Defs(4) = "0"
        zSep_Defs(5) = "0"
        zSep_Defs(6) = "0"
        zSep_Defs(7) = "1"
        zSep_Defs(8) = "*"
        zSep_Defs(9) = "*"

        'Get Eclipse SEPARATORS data position
        Call getEclipseData.getEclipseKeywordLimits(iPos, iPosK, iPosI, nEOS, nSep, qStop)

        'Flag as processed
        FlagKeywordAsTransLated(iPos, iPosK, nTrans, nTransKey, qStop)

        ' kKey counts the stored data rows and is the current row count of zTokens; it stays 0
        ' when the keyword has no data.
        kKey = 0
        If nSep > 0 Then

            ' i is a 1-based line number and zEclipse_AG is 0-based, so the line is read at i - 1.
            For i = iPosI To nEOS
                zLine = zEclipse_AG(i - 1)
                ' Comment lines are copied to the run-section output and are not passed to
                ' FlagLineAsTransLated, unlike data lines.
                If checkIfCommentLine(zLine) Then
                    'Transfer comment line to IMEX array
                    TransLateCommentsToImex(qComments,
                                            i + 1,
                                            i,
                                            zImexRun_AG,
                                            nImexRun_G,
                                            mImexRun_G,
                                            nTrans,
                                            qStop)

                Else
                    'Process Eclipse Data Lines
                    Call processEclipseArgumentLine(zLine, zArgs, nArgs, qStop)

                    ' A line that yields no arguments stores no row but is still flagged as
                    ' translated below.
                    If nArgs > 0 Then

                        'Update argument array
                        Call upDateArguments(zArgs,
                                             nArgs,
                                             zSep_Defs,
                                             12,
                                             zDefaults,
                                             qStop)

                        'Separator Name
                        'Check for reserved work FIELD as SEPARATOR NAME
                        'If array is in colum format, need to change this check to column name
                        zSep = "FIELD"
                        ' Name and group are fixed to "FIELD" for every row, so the next-row name
                        ' comparison in the outlet loop always matches.
                        zGPtype = "FIELD"
                        ' Column 0 is read as the stage number; a stage of 1 later marks the start
                        ' of a separator chain.
                        zName = zDefaults(0)
                        zTemp = zDefaults(1)
                        ' The pressure is then passed through convertValue as a "PRES" value in
                        ' the current units; the temperature is stored as given.
                        zPres = zDefaults(2)

                        'SEPARATOR Pressure
                        zPres = convertValue("PRES", "", zUnits_G, zPres)

                        zLiqOut = zDefaults(3)
                        zGasOut = zDefaults(4)
                        zEOSmodel = zDefaults(5)
                        zNGL = zDefaults(6)
                        zNGLP = zDefaults(7)
                        zNGLtemp = zDefaults(8)
                        zNGLpress = zDefaults(9)

                        'Update Separator Data
                        kKey += 1
                        ' ReDim Preserve can only resize the last dimension, so rows grow along
                        ' the second index; the first index holds the 12 fields, addressed by the
                        ' IS_*_CG constants minus 1.
                        ReDim Preserve zTokens(11, kKey - 1)
                        zTokens(IS_SEPNAME_CG - 1, kKey - 1) = zSep
                        zTokens(IS_SEPGROUP_CG - 1, kKey - 1) = zGPtype
                        zTokens(IS_STAGE_CG - 1, kKey - 1) = zName
                        zTokens(IS_SEPTEMP_CG - 1, kKey - 1) = zTemp
                        zTokens(IS_SEPPRES_CG - 1, kKey - 1) = zPres
                        zTokens(IS_LIQOUT_CG - 1, kKey - 1) = zLiqOut
                        zTokens(IS_GASOUT_CG - 1, kKey - 1) = zGasOut
                        ' Data column 5 goes to the IS_KVAL_CG slot, and column 7 goes to the
                        ' IS_EOS_CG slot, which is the value written after *EOS.
                        zTokens(IS_KVAL_CG - 1, kKey - 1) = zEOSmodel
                        zTokens(IS_GASPLANT_CG - 1, kKey - 1) = zNGL
                        zTokens(IS_EOS_CG - 1, kKey - 1) = zNGLP
                        zTokens(IS_NGLTEMP_CG - 1, kKey - 1) = zNGLtemp
                        zTokens(IS_NGLPRES_CG - 1, kKey - 1) = zNGLpress

                    End If


                    'Flag as processed
                    FlagLineAsTransLated(i, nTrans, qStop)

                End If

            Next i

            'Check if seperator pair identified with missing liquid or vapor to
            'Set up as system or last then this is the oil/gas outle
            For iSep = 1 To kKey
                ' A liquid outlet of 0 is filled in automatically. For example, three rows with
                ' stages 1, 2 and 3 and no outlets become "2", "3" and 'OIL'.
                If Int(zTokens(IS_LIQOUT_CG - 1, iSep - 1)) = 0 Then
                    ' The last row has no following stage, so its liquid goes to 'OIL'; Exit For
                    ' only ends a loop that is already on its last pass.
                    If iSep = kKey Then
                        zTokens(IS_LIQOUT_CG - 1, iSep - 1) = "'OIL'"
                        Exit For
                    Else
                        ' With a 0-based row index of iSep - 1, index iSep is the next row; a
                        ' matching name sends liquid to this row's stage plus 1.
                        If zTokens(IS_SEPNAME_CG - 1, iSep - 1) = zTokens(IS_SEPNAME_CG - 1, iSep) Then
                            iStage = Int(zTokens(IS_STAGE_CG - 1, iSep - 1))
                            iStage = iStage + 1
                            zTokens(IS_LIQOUT_CG - 1, iSep - 1) = iStage.ToString
                        Else
                            zTokens(IS_LIQOUT_CG - 1, iSep - 1) = "'OIL'"
                        End If
                    End If

                End If
            Next iSep

            For iSep = 1 To kKey
                ' Gas outlets are not chained: every row with a 0 gas outlet sends its vapour to
                ' 'GAS'.
                If Int(zTokens(IS_GASOUT_CG - 1, iSep - 1)) = 0 Then

                    zTokens(IS_GASOUT_CG - 1, iSep - 1) = "'GAS'"

                End If
            Next iSep

        End If
        ' With kKey = 0 this loop does nothing and zSepDefLine stays empty, but it is still passed
        ' on below.
        For iSep = 1 To kKey
            zSep = zTokens(IS_SEPNAME_CG - 1, iSep - 1)
            zGPtype = zTokens(IS_SEPGROUP_CG - 1, iSep - 1)
            zName = zTokens(IS_STAGE_CG - 1, iSep - 1)
            zTemp = zTokens(IS_SEPTEMP_CG - 1, iSep - 1)
            zPres = zTokens(IS_SEPPRES_CG - 1, iSep - 1)
            zLiqOut = zTokens(IS_LIQOUT_CG - 1, iSep - 1)
            zGasOut = zTokens(IS_GASOUT_CG - 1, iSep - 1)
            zNGL = zTokens(IS_GASPLANT_CG - 1, iSep - 1)
            zNGLP = zTokens(IS_EOS_CG - 1, iSep - 1)

            ' Column 6 selects the form. At 0, a stage is written as *EOS with its number,
            ' pressure and temperature; otherwise it is written as *PLANT with that value. A stage
            ' of 1 starts the text afresh, replacing anything built before it, and later stages
            ' are appended on indented lines. For example, one FIELD row with defaults gives
            ' "*SEPARATOR *EOS 1 <converted pressure> 60 *LIQUID-TO 'OIL'" followed by "*VAPOR-TO
            ' 'GAS'".
            If Int(zNGL) = 0 Then

                'OIL/GAS outlet
                If Int(zName) = 1 Then
                    'Add the separator
                    zSepDefLine = "*SEPARATOR *EOS " + zNGLP + " " + zPres + " " + zTemp + " *LIQUID-TO " + zLiqOut + Environment.NewLine + "                                  *VAPOR-TO " + zGasOut
                Else
                    'Add the separator
                    zSepDefLine = zSepDefLine + Environment.NewLine + "           *EOS " + zNGLP + " " + zPres + " " + zTemp + " *LIQUID-TO " + zLiqOut + Environment.NewLine + "                                  *VAPOR-TO " + zGasOut
                End If
            Else
                'OIL/GAS outlet
                If Int(zName) = 1 Then
                    'Add the separator
                    zSepDefLine = "*SEPARATOR *PLANT " + zNGL + " *LIQUID-TO " + zLiqOut + Environment.NewLine + "                                  *VAPOR-TO " + zGasOut
                Else
                    'Add the separator
                    zSepDefLine = zSepDefLine + Environment.NewLine + "           *PLANT " + zNGL + " *LIQUID-TO " + zLiqOut + Environment.NewLine + "                                  *VAPOR-TO " + zGasOut
                End If
            End If
        Next iSep

        ' The whole block goes into the INITIAL-section arrays as one token. isEOL and nSpace are
        ' local and fill the counter slots, so the caller's nTrans and nTransKey are not changed
        ' by this call.
        Call TransLateTokenToImex(0,
                                  0,
                                  0,
                                  zSepDefLine,
                                  zZone,
                                  0,
                                  zGrid,
                                  zImexInitialKeys_AG,
                                  nImexInitialKeys_G,
                                  mImexInitialKeys_G,
                                  zImexInitial_AG,
                                  nImexInitial_G,
                                  mImexInitial_G,
                                  isEOL,
                                  nSpace,
                                  qStop)

        ' Reached only when no error occurred.
        qOK = True

eExit:
        Exit Sub

eTrap:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() + " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyFIELDSEP",
                               qStop)
        ' Resume eExit clears the error state and returns with qOK False.
        Resume eExit
    End Sub

    ''' <summary>
    ''' Handles ENDFIN by marking the keyword as translated and returning the box settings to the
    ''' GLOBAL grid.
    ''' </summary>
    Public Sub TransLateEclipseKeyENDFIN(ByRef qComments As Boolean,
                                         ByRef iPos As Integer,
                                         ByRef nTrans As Integer,
                                         ByRef nTransKey As Integer,
                                         ByRef qOK As Boolean)

        qOK = False
        On Error GoTo eTrap

        Dim iPosK As Integer
        Dim qStop As Boolean

        ' Finds the keyword's line and gives iPosK, which is used below to set the box size.
        Call getEclipseKeywordPosition(iPos, iPosK, qStop)

        'Flag keyword as translated
        FlagKeywordAsTransLated(iPos, iPosK, nTrans, nTransKey, qStop)

        'Reset Grid dimensions
        zGrid_G = "GLOBAL"
        ' zGrid_G must be set to "GLOBAL" before this call, because the reset works on the grid
        ' name passed in; the current box size is then taken from iPosK.
        Call resetEclipseBoxLimits(zGrid_G, qStop)
        Call setCurrentBoxSize(iPosK, qStop)

        qOK = True

eExit:
        Exit Sub

eTrap:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() + " in TransLateEclipseKeyENDFIN",
                               qStop)
        Resume eExit
    End Sub

    ''' <summary>
    ''' Finds the row in zECL2Imex_AG that translates zKey within section zSect. It returns the
    ''' 1-based row in iKey (0 if none) and the number of following rows with the same keyword in
    ''' nArgs.
    ''' </summary>
    Public Sub checkDirectTransLateToImex(ByRef zKey As String,
                                          ByRef zSect As String,
                                          ByRef iKey As Integer,
                                          ByRef nArgs As Integer,
                                          ByRef qOK As Boolean)


        Dim zKeyLetter As String
        Dim iKeyShow As Integer
        Dim iSect As Integer
        Dim K As Integer
        Dim J As Integer
        Dim iNext As Integer
        Dim qLBCW As Boolean
        Dim zEclKEY As String
        Dim qStop As Boolean
        qOK = False
        On Error GoTo eTrap

        Dim nKey As Integer
        zKeyLetter = ""
        zEclKEY = ""
        ' An empty key makes Substring(0, 1) fail; the error trap then leaves with qOK False and
        ' iKey and nArgs unchanged, because they are only reset further down.
        nKey = Len(zKey)
        zKeyLetter = zKey.Substring(0, 1)
        qLBCW = False

        ' For ENDFIN the global grid is reset to GLOBAL here as well, before the lookup.
        If zKey = "ENDFIN" Then
            zGrid_G = "GLOBAL"
            Call resetEclipseBoxLimits(zGrid_G, qStop)
        End If

        ' In the section held at zECLSections_AG(6), keys starting with LB, LC or LW are looked up
        ' without the leading L, and under their second letter. For example, "LBPR" is searched as
        ' "BPR" under B.
        If zSect = zECLSections_AG(6) Then
            If zKeyLetter = "L" Then
                If nKey > 1 Then
                    zKeyLetter = zKey.Substring(0, 2)
                    If zKeyLetter = "LB" Or zKeyLetter = "LC" Or zKeyLetter = "LW" Then
                        zKeyLetter = zKeyLetter.Substring(zKeyLetter.Length - 1, 1)
                        qLBCW = True
                        ' After the L is dropped, at most 7 characters are kept, matching the
                        ' 8-character limit of ordinary keys.
                        If nKey > 8 Then
                            zEclKEY = zKey.Substring(1, 7).Trim
                        Else
                            zEclKEY = zKey.Substring(1, nKey - 1).Trim
                        End If
                    Else
                        zKeyLetter = zKey.Substring(0, 1)
                    End If

                End If
            End If
        End If

        If qLBCW = False Then
            ' Other keys are cut to 8 characters and trimmed; keys of 8 characters or fewer are
            ' used as given, without trimming.
            If nKey > 8 Then
                zEclKEY = zKey.Substring(0, 8).Trim
            Else
                zEclKEY = zKey
            End If

        End If

        ' Subtracting 64 from the character code maps uppercase A to Z to 1 to 26, which is the
        ' row index into iTransAlpha_AG.
        iSect = Asc(zKeyLetter)
        iSect = iSect - 64

        'Identify section of direct translations to check
        J = iTransAlpha_AG(iSect - 1, 0)
        K = iTransAlpha_AG(iSect - 1, 1)
        ' Reset only after the key is parsed, so a lookup that finds nothing still returns iKey =
        ' 0 and nArgs = 0 with qOK True.
        iKey = 0
        nArgs = 0
        If J > 0 And K > 0 Then

            For iKeyShow = J To K
                ' A row matches only if both the keyword (column 0) and the Eclipse section
                ' (column 3) match; the first match in the range wins.
                If zEclKEY = zECL2Imex_AG(0, iKeyShow - 1) And zSect = zECL2Imex_AG(3, iKeyShow - 1) Then
                    iKey = iKeyShow
                    ' Following rows count as arguments while their column 0 holds the same
                    ' keyword, without checking the section again. For example, a match at row 40
                    ' with rows 41 and 42 holding the same keyword gives iKey 40 and nArgs 2.
                    For iNext = iKeyShow + 1 To K
                        If zEclKEY = zECL2Imex_AG(0, iNext - 1) Then
                            nArgs = nArgs + 1
                        Else
                            Exit For
                        End If
                    Next iNext
                    Exit For
                End If
            Next iKeyShow

        End If

        qOK = True

eExit:
        Exit Sub

eTrap:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() + " in ECLipse2Imex - checkDirectTransLateToImex",
                               qStop)
        Resume eExit
    End Sub

    ''' <summary>
    ''' Writes one Eclipse keyword into its IMEX section, using table row iTrans found by
    ''' checkDirectTransLateToImex. It writes the IMEX keyword first, then either the nArgs argument
    ''' rows or the keyword's raw data lines.
    ''' </summary>
    Public Sub TransLateEclipseToImex(ByRef qComments As Boolean,
                                      ByRef iKey As Integer,
                                      ByRef iTrans As Integer,
                                      ByRef iEclSect As Integer,
                                      ByRef nArgs As Integer,
                                      ByRef nTrans As Integer,
                                      ByRef nTransKey As Integer,
                                      ByRef qOK As Boolean)


        qOK = False
        On Error GoTo eTrap

        Dim nSection As Integer
        Dim zSect As String = ""
        Dim zCode As String = ""
        Dim zIMEX As String = ""
        Dim zUnits As String = ""
        Dim nText As Integer
        Dim iPos As Integer
        Dim iPosK As Integer
        Dim iPosEnd As Integer
        Dim nLines As Integer
        Dim qStop As Boolean
        Dim lSpecial As Boolean

        ' Leaves at once with qOK False when no table row was found.
        If iTrans <= 0 Then Exit Sub
        ' Column 7 names the target IMEX section; "*" means the keyword is dropped.
        zSect = zECL2Imex_AG(7, iTrans - 1)
        zCode = ""
        ' Row 1 of iKeyWords_AG holds the line position of keyword iKey.
        iPos = EclipseDictionaryGlobals.iKeyWords_AG(1, iKey - 1)
        ' A dropped keyword is only flagged as translated. nSection 0 matches no Case below, so
        ' neither a token nor any lines are written.
        If zSect = "*" Then
            nSection = 0
            FlagKeywordAsTransLated(iKey, iPos, nTrans, nTransKey, qStop)
        Else
            Call whichImexSectionIndex(zSect, nSection, qStop)
        End If
        If iTrans > 0 Then
            ' Columns 4, 5 and 6 give the IMEX keyword text, its units, and a count that Val reads
            ' as a number (0 if the text is not numeric).
            zIMEX = zECL2Imex_AG(4, iTrans - 1)
            zUnits = zECL2Imex_AG(5, iTrans - 1)
            nText = Val(zECL2Imex_AG(6, iTrans - 1))

        Else

            Exit Sub
        End If

        ' Before an IMEX *STOP is written, the pending operate list is output when qDATE_G is
        ' False and qSTART_G is True.
        If zIMEX = "*STOP" Then
            If qDATE_G = False And qSTART_G = True Then
                Call OutputOperateList(qStop)
            End If
        End If
        ' Sections 1 to 7 select the IO, grid, model, rock-fluid, initial, numerical and run
        ' arrays; each case differs only in which key and text arrays receive the token.
        Select Case nSection
            Case 1
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexIOKeys_AG,
                                          nImexIOKeys_G,
                                          mImexIOKeys_G,
                                          zImexIO_AG,
                                          nImexIO_G,
                                          mImexIO_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
            Case 2
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexGridKeys_AG,
                                          nImexGridKeys_G,
                                          mImexGridKeys_G,
                                          zImexGrid_AG,
                                          nImexGrid_G,
                                          mImexGrid_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
            Case 3
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexModelKeys_AG,
                                          nImexModelKeys_G,
                                          mImexModelKeys_G,
                                          zImexModel_AG,
                                          nImexModel_G,
                                          mImexModel_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
            Case 4
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexRockFLuidKeys_AG,
                                          nImexRockFluidKeys_G,
                                          mImexRockFluidKeys_G,
                                          zImexRockFluid_AG,
                                          nImexRockFluid_G,
                                          mImexRockFluid_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
            Case 5
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexInitialKeys_AG,
                                          nImexInitialKeys_G,
                                          mImexInitialKeys_G,
                                          zImexInitial_AG,
                                          nImexInitial_G,
                                          mImexInitial_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
            Case 6
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexNumericalKeys_AG,
                                          nImexNumericalKeys_G,
                                          mImexNumericalKeys_G,
                                          zImexNumerical_AG,
                                          nImexNumerical_G,
                                          mImexNumerical_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
            Case 7
                Call TransLateTokenToImex(iKey,
                                          iPos,
                                          1,
                                          zIMEX,
                                          zUnits,
                                          nText,
                                          zCode,
                                          zImexRunKeys_AG,
                                          nImexRunKeys_G,
                                          mImexRunKeys_G,
                                          zImexRun_AG,
                                          nImexRun_G,
                                          mImexRun_G,
                                          nTrans,
                                          nTransKey,
                                          qStop)
        End Select

        lSpecial = False
        ' When the keyword line, its first data line and its last line are at the same position,
        ' the keyword has no data body, so lSpecial is set and no lines are copied.
        Call getEclipseData.getEclipseKeywordLimits(iKey, iPos, iPosK, iPosEnd, nLines, qStop)
        If iPos = iPosK Then
            If iPosK = iPosEnd Then
                lSpecial = True
            End If
        End If
        ' Argument rows counted by checkDirectTransLateToImex are translated one by one; otherwise
        ' the data lines are copied into the same section that received the keyword.
        If nArgs > 0 Then

            Call TransLateArgumentsToImex(qComments,
                                          iKey,
                                          iTrans,
                                          1,
                                          iEclSect,
                                          nArgs,
                                          nTrans,
                                          nTransKey,
                                          qStop)
        Else

            ' Skipped for keywords without a body; nSection 0 also copies nothing here.
            If lSpecial = False Then
                Select Case nSection
                    Case 1
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexIO_AG,
                                                         nImexIO_G,
                                                         mImexIO_G,
                                                         nTrans,
                                                         qStop)
                    Case 2
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexGrid_AG,
                                                         nImexGrid_G,
                                                         mImexGrid_G,
                                                         nTrans,
                                                         qStop)
                    Case 3
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexModel_AG,
                                                         nImexModel_G,
                                                         mImexModel_G,
                                                         nTrans,
                                                         qStop)
                    Case 4
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexRockFluid_AG,
                                                         nImexRockFluid_G,
                                                         mImexRockFluid_G,
                                                         nTrans,
                                                         qStop)
                    Case 5
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexInitial_AG,
                                                         nImexInitial_G,
                                                         mImexInitial_G,
                                                         nTrans,
                                                         qStop)
                    Case 6
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexNumerical_AG,
                                                         nImexNumerical_G,
                                                         mImexNumerical_G,
                                                         nTrans,
                                                         qStop)
                    Case 7
                        Call TransLateEclipseLinesToImex(qComments,
                                                         iKey,
                                                         zImexRun_AG,
                                                         nImexRun_G,
                                                         mImexRun_G,
                                                         nTrans,
                                                         qStop)

                End Select
            End If
        End If

        ' Set only when every step above ran without an error.
        qOK = True

eExit:
        Exit Sub

eTrap:
        Call DataImporterDebug("DEBUG",
                               ErrorToString() + " in ECLipse2Imex - TransLateEclipseToImex",
                               qStop)
        Resume eExit
    End Sub


End Module
