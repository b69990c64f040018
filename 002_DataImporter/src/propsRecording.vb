''' <summary>
''' Records which property-section keywords of the input deck occur and where. Each keyword name is
''' handed to a shared table-count routine, together with the global flag, key-position variable and
''' index array kept for that keyword. The two Init routines must run first: they set the presence
''' flags to False, reset key positions and ReDim each table index array to 7 by 1. That discards
''' anything recorded before. The record routines are then called once per keyword with its position
''' iPos; most only register table counts, while the E300 routine reads the argument lines and emits
''' model text through TransLateToken, and the special-array routine rewrites stored values in
''' place. Every routine clears qOK on entry and sets it True only on the success path, so an error
''' leaves it False.
''' </summary>
Module propsRecording

    Public Sub recordEclipseKeysPVT(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)

        Dim nTables As Integer, nRowTable As Integer, nColTable As Integer, nColTable3 As Integer
        Dim qDebugPrint As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        ' TLMIXPAR tables are counted against NTMISC_G and every other key here against NTPVT_G,
        ' so both counts must already hold the deck's values when this is called.
        If zKey = "TLMIXPAR" Then
            nTables = NTMISC_G
        Else
            nTables = NTPVT_G
        End If

        ' The third argument handed to UpdateTableCount is 1 for most keys, 2 for PVTG and PVTO,
        ' and 3 for PVTWSALT, PVZG, STOG and STOW.
        nRowTable = 1
        nColTable = 2
        nColTable3 = 3
        ' An empty key matches no branch and, like an unrecognised key, falls through with qOK set
        ' True.
        If zKey = "" Then
        ElseIf zKey = "DENSITY" Then
            ' Each branch passes the same position and count together with this key's own flag,
            ' key-index variable and index array, so adding a key means declaring those three
            ' globals, resetting them in InitEclipsePROPSKeywords and adding a branch here.
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qDENSITY_G, iDENSITYKey_G, iDENSITY_AG, qDebugPrint)
        ElseIf zKey = "DIFFC" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qDIFFC_G, iDIFFCKey_G, iDIFFC_AG, qDebugPrint)
        ElseIf zKey = "GRAVITY" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qGRAVITY_G, iGRAVITYKey_G, iGRAVITY_AG, qDebugPrint)
        ElseIf zKey = "PVCDO" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPVCDO_G, iPVCDOKey_G, iPVCDO_AG, qDebugPrint)
        ElseIf zKey = "PVCO" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPVCO_G, iPVCOKey_G, iPVCO_AG, qDebugPrint)
        ElseIf zKey = "PVDG" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPVDG_G, iPVDGKey_G, iPVDG_AG, qDebugPrint)
        ElseIf zKey = "PVDO" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPVDO_G, iPVDOKey_G, iPVDO_AG, qDebugPrint)
        ElseIf zKey = "PVTG" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nColTable, qPVTG_G, iPVTGKey_G, iPVTG_AG, qDebugPrint)
        ElseIf zKey = "PVTO" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nColTable, qPVTO_G, iPVTOKey_G, iPVTO_AG, qDebugPrint)
        ElseIf zKey = "PVTW" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPVTW_G, iPVTWKey_G, iPVTW_AG, qDebugPrint)
        ElseIf zKey = "PVTWSALT" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nColTable3, qPVTWSALT_G, iPVTWSALTKey_G, iPVTWSALT_AG, qDebugPrint)
        ElseIf zKey = "PVZG" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nColTable3, qPVZG_G, iPVZGKey_G, iPVZG_AG, qDebugPrint)
        ElseIf zKey = "RSCONST" Or zKey = "RSCONSTT" Then
            If zKey = "RSCONST" Then
                nTables = 1
                qRSCONST_G = True
            End If
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qRSCONSTT_G, iRSCONSTTKey_G, iRSCONSTT_AG, qDebugPrint)
        ElseIf zKey = "RVCONST" Or zKey = "RVCONSTT" Then
            If zKey = "RVCONST" Then
                nTables = 1
                qRVCONST_G = True
            End If
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qRVCONSTT_G, iRVCONSTTKey_G, iRVCONSTT_AG, qDebugPrint)
        ElseIf zKey = "STOG" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nColTable3, qSTOG_G, iSTOGKey_G, iSTOG_AG, qDebugPrint)
        ElseIf zKey = "STOW" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nColTable3, qSTOW_G, iSTOWKey_G, iSTOW_AG, qDebugPrint)
        ElseIf zKey = "STVP" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSTVP_G, iSTVPKey_G, iSTVP_AG, qDebugPrint)
        ElseIf zKey = "TLMIXPAR" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qTLMIXPAR_G, iTLMIXPARKey_G, iTLMIXPAR_AG, qDebugPrint)
        End If

        ' Reached only without an error; the handler resumes at ExitHere, past this line, so a
        ' failure leaves qOK False.
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Dim szMsgType As String = "DEBUG"
        ' ErrorToString gives the current error's message, tagged with this routine's name for the
        ' debug log.
        Dim szMsgTxt As String = ErrorToString() & " in recordEclipseKeysPVT"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebugPrint)
        Resume ExitHere
    End Sub

    Public Sub recordEclipseKeysPropsComposition(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)

        Dim nTables As Integer, nRowTable As Integer, nColTable As Integer, nColTable3 As Integer
        Dim qDebugPrint As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        ' Every component-property key is counted against NTEOS_G and passes 1 as the third
        ' argument.
        nTables = NTEOS_G
        nRowTable = 1
        nColTable = 2
        nColTable3 = 3
        If zKey = "" Then
        ElseIf zKey = "ACF" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qACF_G, iACFKey_G, iACF_AG, qDebugPrint)
        ElseIf zKey = "BIC" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qBIC_G, iBICKey_G, iBIC_AG, qDebugPrint)
        ElseIf zKey = "MW" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qMW_G, iMWKey_G, iMW_AG, qDebugPrint)
        ElseIf zKey = "TCRIT" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qTCRIT_G, iTCRITKey_G, iTCRIT_AG, qDebugPrint)
        ElseIf zKey = "PCRIT" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPCRIT_G, iPCRITKey_G, iPCRIT_AG, qDebugPrint)
        ElseIf zKey = "VCRIT" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qVCRIT_G, iVCRITKey_G, iVCRIT_AG, qDebugPrint)
        ElseIf zKey = "ZCRIT" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qZCRIT_G, iZCRITKey_G, iZCRIT_AG, qDebugPrint)
        ElseIf zKey = "OMEGAA" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qOMEGAA_G, iOMEGAAKey_G, iOMEGAA_AG, qDebugPrint)
        ElseIf zKey = "OMEGAB" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qOMEGAB_G, iOMEGABKey_G, iOMEGAB_AG, qDebugPrint)
        ElseIf zKey = "SSHIFT" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSSHIFT_G, iSSHIFTKey_G, iSSHIFT_AG, qDebugPrint)
        ElseIf zKey = "TBOIL" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qTBOIL_G, iTBOILKey_G, iTBOIL_AG, qDebugPrint)
        ElseIf zKey = "PARACHOR" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPARACHOR_G, iPARACHORKey_G, iPARACHOR_AG, qDebugPrint)
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Dim szMsgType As String = "DEBUG"
        Dim szMsgTxt As String = ErrorToString() & " in recordEclipseKeysPropsComposition"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebugPrint)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Unlike the table recorders, this reads the keyword's argument lines itself and writes the
    ''' matching model lines as it goes.
    ''' </summary>
    Public Sub recordEclipseKeysE300Props(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        'Transfers EOS keywords

        Dim i As Integer, nArgs As Integer
        Dim nPos1 As Integer, nPos2 As Integer
        Dim kStart As Integer, kEnd As Integer, k As Integer
        Dim zLine As String = ""
        Dim toks1(0) As String
        Dim zEOS() As String
        Dim zKeyImex As String = "", zOperator As String = "", zMessage As String = ""
        Dim nPosImex As Integer = 0, nPosEcl As Integer, qProp As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        ' PEDERSEN emits a single viscosity-correlation line before any argument lines are read;
        ' any lines it has then pass through the loop without matching a key branch.
        If zKey = "PEDERSEN" Then
            zKeyImex = "*VISCOR *PEDERSEN"
            Call TransLateToken(0, 0, 0, zKeyImex, "", 0, "", 3, nPosImex, nPosEcl, qProp)
        End If

        ' getEclipseKeywordLimits returns the range of deck lines belonging to this keyword. When
        ' kEnd is not positive no lines are read, but the keyword is still flagged as translated
        ' below.
        Call getEclipseData.getEclipseKeywordLimits(iPos, nPos1, kStart, nPos2, kEnd, qProp)
        If kEnd > 0 Then
            For k = kStart To nPos2
                'note nPos2>=nPos1 this is when there are multiple lines
                zLine = zEclipse_AG(k - 1)
                If zLine = "/" Then GoTo nextK
                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, k + 1, k, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, qProp)
                Else
                    ' processEclipseArgumentLine splits the line into toks1 and reports the token
                    ' count in nArgs; the branches below read only the first nArgs tokens.
                    Call processEclipseArgumentLine(zLine, toks1, nArgs, qProp)
                    If zKey = "EOS" Then
                        QEOS_G = True
                        If nArgs > 0 Then
                            i = 0
                            Do While i < nArgs
                                i = i + 1
                                ' zEOS grows by one slot per token while keeping earlier entries,
                                ' so each region's model can be compared with those of the regions
                                ' before it.
                                ReDim Preserve zEOS(i - 1)
                                ' PR is tested before SRK and InStr matches anywhere in the token,
                                ' so a token containing both substrings is taken as PR.
                                If InStr(1, toks1(i - 1), "PR") > 0 Then
                                    zKeyImex = "*MODEL *PR"
                                    zEOS(i - 1) = "PR"
                                ElseIf InStr(1, toks1(i - 1), "SRK") > 0 Then
                                    zKeyImex = "*MODEL *SRK"
                                    zEOS(i - 1) = "SRK"
                                Else
                                    ' An unrecognised model keeps its raw text in zEOS so the
                                    ' region comparison still works. It is reported by message box
                                    ' unless qSilent_G is set, and is always logged.
                                    zEOS(i - 1) = toks1(i - 1)
                                    zMessage = "WARNING: " & toks1(i - 1) & " model is not supported in GEM."
                                    If Not qSilent_G Then MsgBox(zMessage)
                                    zOperator = "DEBUG"
                                    Call DataImporterDebug(zOperator, zMessage, qProp)
                                End If
                                'check the eos model of each region
                                Dim k1 As Integer
                                ' Compares the current region's model with every earlier one, so a
                                ' warning is raised once per differing earlier region: tokens PR,
                                ' SRK, SRK give one warning at the second token and one at the
                                ' third.
                                For k1 = 1 To i - 1
                                    If zEOS(k1 - 1) <> zEOS(i - 1) Then
                                        zMessage = "WARNING: GEM does not support different EOS models in multiple EOS regions."
                                        If Not qSilent_G Then MsgBox(zMessage)
                                        zOperator = "DEBUG"
                                        Call DataImporterDebug(zOperator, zMessage, qProp)
                                    End If
                                Next k1
                                ' The model list is reset to one entry on every token, so after
                                ' the loop only the last token's model line remains in slot 0.
                                nImexModel_G = 1
                                zImexModel_AG(nImexModel_G - 1) = zKeyImex
                                ' The component-count line repeats NCOMPONENT_G twice. When RTEMP
                                ' was already read, the temperature line is appended; qRTEMP_G is
                                ' the same variable as QRTEMP_G because Visual Basic names ignore
                                ' case. This text is emitted once per EOS token, not once per
                                ' keyword.
                                zKeyImex = "*NC " & NCOMPONENT_G & " " & NCOMPONENT_G
                                If qRTEMP_G Then zKeyImex = zKeyImex & Environment.NewLine & "*TRES " & Rtemp
                                Call TransLateToken(0, 0, 0, zKeyImex, "", 0, "", 3, nPosImex, nPosEcl, qProp)
                            Loop
                        End If
                    ElseIf zKey = "PRCORR" Then
                        ' PRCORR only raises its flag; no text is emitted here.
                        QPRCORR_G = True
                    ElseIf zKey = "CNAMES" Then
                        QCNAMES_G = True
                        ' The *COMPNAME header goes out for each argument line, followed by that
                        ' line's names as one line.
                        zKeyImex = "*COMPNAME"
                        Call TransLateToken(0, 0, 0, zKeyImex, "", 0, "", 3, nPosImex, nPosEcl, qProp)
                        zKeyImex = ""
                        If nArgs > 0 Then
                            i = 0
                            Do While i < nArgs
                                i = i + 1
                                ' '*' tokens are dropped and every other name is quoted and
                                ' followed by a space, so tokens C1, *, C2 give 'C1' 'C2' with a
                                ' trailing space.
                                If toks1(i - 1) <> "*" Then
                                    zKeyImex = zKeyImex & "'" & toks1(i - 1) & "' "
                                End If
                            Loop
                        End If
                        Call TransLateToken(0, 0, 0, zKeyImex, "", 0, "", 3, nPosImex, nPosEcl, qProp)
                    ElseIf zKey = "RTEMP" Then
                        QRTEMP_G = True
                        If nArgs > 0 Then
                            i = 0
                            Do While i < nArgs
                                i = i + 1
                                ' Rtemp ends up holding the last non-'*' token on the line; tokens
                                ' 80 and * leave it as 80.
                                If toks1(i - 1) <> "*" Then Rtemp = toks1(i - 1)
                            Loop
                            ' If EOS was processed first, its lines went out without the
                            ' temperature, so it is written here; if EOS comes later, it picks up
                            ' Rtemp itself through qRTEMP_G.
                            If QEOS_G Then
                                zKeyImex = "*TRES " & Rtemp
                                Call TransLateToken(0, 0, 0, zKeyImex, "", 0, "", 3, nPosImex, nPosEcl, qProp)
                            End If
                        End If
                    End If
                End If
nextK:
            Next 'line K
        End If
        ' Both flag calls run even when no argument lines were found; they are skipped only when
        ' an error sends control to the handler.
        Call FlagKeywordAsTransLated(iPos, nPos1, nTrans, nTransKey, qProp)
        Call FlagLinesAsTransLated(kStart, nPos2, nTrans, qProp)
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        ' Errors here are not logged: control leaves with qOK False and the keyword and its lines
        ' not flagged as translated.
        Resume ExitHere
    End Sub

    Public Sub recordEclipseKeysRELPERM(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)

        Dim nTables As Integer, nRowTable As Integer
        Dim qDebugPrint As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        ' All saturation-function tables are counted against NTSFUN_G.
        nTables = NTSFUN_G
        If zKey = "" Then
        ElseIf zKey = "SGFN" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSGFN_G, iSGFNKey_G, iSGFN_AG, qDebugPrint)
        ElseIf zKey = "SGOF" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSGOF_G, iSGOFKey_G, iSGOF_AG, qDebugPrint)
        ElseIf zKey = "SLGOF" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSLGOF_G, iSLGOFKey_G, iSLGOF_AG, qDebugPrint)
        ElseIf zKey = "SOF2" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSOF2_G, iSOF2Key_G, iSOF2_AG, qDebugPrint)
        ElseIf zKey = "SOF3" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSOF3_G, iSOF3Key_G, iSOF3_AG, qDebugPrint)
        ElseIf zKey = "SOF32D" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSOF32D_G, iSOF32DKey_G, iSOF32D_AG, qDebugPrint)
        ElseIf zKey = "STONE1" Then
            ' STONE1 and STONE2 record no table; they set the relative-permeability model text and
            ' keep the keyword position. The last one seen wins, and without either, the
            ' *SEGREGATED value set by InitEclipsePROPSKeywords remains.
            zRelPermModel_G = "*STONE1"
            iRelPermModel_G = iPos
        ElseIf zKey = "STONE2" Then
            zRelPermModel_G = "*STONE2"
            iRelPermModel_G = iPos
        ElseIf zKey = "SWFN" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSWFN_G, iSWFNKey_G, iSWFN_AG, qDebugPrint)
        ElseIf zKey = "SWOF" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSWOF_G, iSWOFKey_G, iSWOF_AG, qDebugPrint)
        ElseIf zKey = "SGWFN" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qSGWFN_G, iSGWFNKey_G, iSGWFN_AG, qDebugPrint)
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Dim szMsgType As String = "DEBUG"
        ' Any error is logged with this routine's name and leaves qOK False.
        Dim szMsgTxt As String = ErrorToString() & " in Propsrecording - recordEclipseKeysRELPERM"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebugPrint)
        Resume ExitHere
    End Sub

    Public Sub recordEclipseKeysROCK(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)

        Dim nTables As Integer, nRowTable As Integer
        Dim qDebugPrint As Boolean

        qOK = False

        On Error GoTo broke

        ' The table count depends on QROCKC_G at the moment of the call, so it must be settled
        ' before any ROCK keyword is recorded: NTROCC_G when set, NTPVT_G otherwise.
        If QROCKC_G Then
            nTables = NTROCC_G
        Else
            nTables = NTPVT_G
        End If
        nRowTable = 1
        ' A Nothing key is tested explicitly before the string comparison; either empty form
        ' records nothing and still returns qOK True.
        If zKey Is Nothing OrElse zKey = "" Then
        ElseIf zKey = "ROCK" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qROCK_G, iROCKKey_G, iROCK_AG, qDebugPrint)
        ElseIf zKey = "ROCKTAB" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qROCKTAB_G, iROCKTABKey_G, iROCKTAB_AG, qDebugPrint)
        ElseIf zKey = "ROCKTABH" Then
            ' ROCKTABH alone passes 2 as the third argument; the other rock keys pass 1.
            nRowTable = 2
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qROCKTABH_G, iROCKTABHKey_G, iROCKTABH_AG, qDebugPrint)
        ElseIf zKey = "OVERBURD" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qOVERBURD_G, iOVERBURDKey_G, iOVERBURD_AG, qDebugPrint)
        End If

        qOK = True

ExitHere:
        Exit Sub

broke:
        Dim szMsgType As String = "DEBUG"
        Dim szMsgTxt As String = ErrorToString() & " in Propsrecording - recordEclipseKeysROCK"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebugPrint)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Replaces every stored value of the named array with one minus itself, so 0.2 becomes 0.8.
    ''' </summary>
    Public Sub recordSepcialArrayProps(ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef qOK As Boolean)

        Dim nKeyPos As Integer, nStartPos As Integer, i As Integer, n As Integer, nArray1 As Single = 1.0, qDebugPrint As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        Call getEclipseData.getEclipseKeywordPosition(iPos, nKeyPos, qDebugPrint)

        ' ReadArrays.ArrayIndex looks up this key at the position found above, for this grid,
        ' among the nArrayData_G stored arrays; only a positive result is used, as a 1-based index
        ' into tArrayData_AG.
        n = ReadArrays.ArrayIndex(zKey, nKeyPos, zGrid, tArrayData_AG, nArrayData_G)
        If n > 0 Then
            ' nArray is the count of values transformed. qOK becomes True only when the array is
            ' found and holds at least one value, so a missing or empty array returns False
            ' without any error being logged.
            nStartPos = tArrayData_AG(n - 1).nArray
            If nStartPos > 0 Then
                For i = 1 To nStartPos
                    ' Applying this twice restores the original values, since 1 - (1 - v) = v.
                    tArrayData_AG(n - 1).sArray(i - 1) = nArray1 - tArrayData_AG(n - 1).sArray(i - 1)
                Next i
                qOK = True
            End If
        End If

ExitHere:
        Exit Sub

ErrorHandler:
        Dim szMsgType As String = "DEBUG"
        Dim szMsgTxt As String = ErrorToString() & " in recordSepcialArrayProps - recordSepcialArrayProps"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebugPrint)
        Resume ExitHere
    End Sub


    Public Sub recordEclipseKeysProps(ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim nTables As Integer, nRowTable As Integer
        Dim qDebugPrint As Boolean
        Dim model As Integer, qArray As Boolean

        qOK = False

        On Error GoTo broke

        ' Polymer tables are counted against NTPVT_G, while TEMPVD uses NTEOS_G, held in model.
        nTables = NTPVT_G
        model = NTEOS_G
        nRowTable = 1
        ' BOX is handed to TransLateEclipseKeyBOX together with the translation counters nTrans
        ' and nTransKey.
        If zKey = "BOX" Then
            Call TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, qDebugPrint)
        ElseIf zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "COPY" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Or zKey = "COPYBOX" Then
            Call recordEclipseModify(zKey, iPos, zGrid, 4, qDebugPrint)
        ElseIf zKey = "EQUALREG" Or zKey = "MULTIREG" Or zKey = "ADDREG" Or zKey = "COPYREG" Then
            Call recordEclipseModify(zKey, iPos, zGrid, 4, qDebugPrint)
        ElseIf zKey = "PLYVISC" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPLYVISC_G, iPLYVISCKey_G, iPLYVISC_AG, qDebugPrint)
        ElseIf zKey = "PLYSHEAR" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPLYSHEAR_G, iPLYSHEARKey_G, iPLYSHEAR_AG, qDebugPrint)
        ElseIf zKey = "PLYROCK" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPLYROCK_G, iPLYROCKKey_G, iPLYROCK_AG, qDebugPrint)
        ElseIf zKey = "PLYADS" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPLYADS_G, iPLYADSKey_G, iPLYADS_AG, qDebugPrint)
        ElseIf zKey = "PLYMAX" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, nTables, nRowTable, qPLYMAX_G, iPLYMAXKey_G, iPLYMAX_AG, qDebugPrint)
        ElseIf zKey = "TEMPVD" Then
            Call recordEclipseKeys.UpdateTableCount(iPos, model, nRowTable, qTEMPVD_G, iTEMPVDKey_G, iTEMPVD_AG, qDebugPrint)
        Else 'must be an array
            'first make sure keywords has been defined; should be defined in main list
            'check its been used so far
            If Not CheckZKwords(zKey) Then
                Call RedimzKword(zKey, zKWords_AG, nKWords_G, qDebugPrint)
            End If

            ' SetArrayKeywordFlags decides through qArray whether the key is recorded as an array
            ' for this grid. A key it rejects is ignored, and qOK still becomes True.
            Call SetArrayKeywordFlags(zKey, iPos, zGrid, qArray, qDebugPrint)
            If qArray Then
                Call recordEclipseByArray(zKey, iPos, zGrid, 4, qDebugPrint)
            End If
        End If
        qOK = True

ExitHere:
        Exit Sub

broke:
        Dim szMsgType As String = "DEBUG"
        Dim szMsgTxt As String = ErrorToString() & " in Propsrecording - recordEclipseKeysPROPS"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebugPrint)
        Resume ExitHere
    End Sub

    Public Sub InitEclipsePROPSKeywords(ByRef qOK As Boolean)

        Dim qDebug As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        ' The array-keyword flags are reset first by the companion routine, then the table
        ' keywords below.
        Call InitEclipsePROPSArrayKeywords(qDebug)

        'various non-array data

        '  *APITRACK

        qEndPoints_G = False
        ' ReDim without Preserve discards earlier contents, so calling this after keywords were
        ' recorded wipes those records; it must run before a deck's property keywords are
        ' recorded.
        ReDim zEndPoints_AG(10, 0)
        QAPITRACK_G = False
        ReDim zAPIOIL(0)
        ReDim zAPIGAS(0)
        ReDim zAPIWATER(0)
        ReDim DensityPointer(0, 0)

        '   PVT

        qDENSITY_G = False
        ' Each table index array starts as 7 rows (indices 0 to 6) by one column, paired with its
        ' presence flag set False.
        ReDim iDENSITY_AG(6, 0)
        qDIFFC_G = False
        ReDim iDIFFC_AG(6, 0)
        qGRAVITY_G = False
        ReDim iGRAVITY_AG(6, 0)
        qPVCDO_G = False
        ReDim iPVCDO_AG(6, 0)
        qPVCO_G = False
        ReDim iPVCO_AG(6, 0)
        qPVDG_G = False
        ReDim iPVDG_AG(6, 0)
        qPVDO_G = False
        ReDim iPVDO_AG(6, 0)
        qPVDS_G = False
        ReDim iPVDS_AG(6, 0)
        qPVTG_G = False
        ReDim iPVTG_AG(6, 0)
        qPVTO_G = False
        ReDim iPVTO_AG(6, 0)
        qPVTW_G = False
        ReDim iPVTW_AG(6, 0)
        qPVTWSALT_G = False
        ReDim iPVTWSALT_AG(6, 0)
        qPVZG_G = False
        ReDim iPVZG_AG(6, 0)
        ' RSCONST and RSCONSTT have separate flags but one shared index array, matching how
        ' recordEclipseKeysPVT records both forms into the RSCONSTT storage.
        qRSCONST_G = False
        qRSCONSTT_G = False
        ReDim iRSCONSTT_AG(6, 0)
        qRVCONST_G = False
        qRVCONSTT_G = False
        ReDim iRVCONSTT_AG(6, 0)
        qSTOG_G = False
        ReDim iSTOG_AG(6, 0)
        qSTOW_G = False
        ReDim iSTOW_AG(6, 0)
        qSTVP_G = False
        ReDim iSTVP_AG(6, 0)
        qTLMIXPAR_G = False
        ReDim iTLMIXPAR_AG(6, 0)
        qRefTableEnd_G = False

        'ROCK/OVERBURD
        qROCK_G = False
        ReDim iROCK_AG(6, 0)
        qROCK2D_G = False
        ReDim iROCK2D_AG(6, 0)
        qROCK2DTR_G = False
        ReDim iROCK2DTR_AG(6, 0)
        qROCKTAB_G = False
        ReDim iROCKTAB_AG(6, 0)
        qROCKTABH_G = False
        ReDim iROCKTABH_AG(6, 0)
        qROCKTABW_G = False
        ReDim iROCKTABW_AG(6, 0)
        qROCKWNOD_G = False
        ReDim iROCKWNOD_AG(6, 0)

        '   compositions and component prop

        qACF_G = False
        ReDim iACF_AG(6, 0)
        qACFS_G = False
        ReDim iACFS_AG(6, 0)
        qAMFVD_G = False
        ReDim iAMFVD_AG(6, 0)
        qBIC_G = False
        ReDim iBIC_AG(6, 0)
        qBICS_G = False
        ReDim iBICS_AG(6, 0)
        qBICAQ1_G = False
        ReDim iBICAQ1_AG(6, 0)
        qBICAQ2_G = False
        ReDim iBICAQ2_AG(6, 0)
        qBICAQ3_G = False
        ReDim iBICAQ3_AG(6, 0)
        qCOMPVD_G = False
        ReDim iCOMPVD_AG(6, 0)
        qDREF_G = False
        ReDim iDREF_AG(6, 0)
        qDREFS_G = False
        ReDim iDREFS_AG(6, 0)
        qGREF_G = False
        ReDim iGREF_AG(6, 0)
        qGREFS_G = False
        ReDim iGREFS_AG(6, 0)
        qKVALUES_G = False
        ReDim iKVALUES_AG(6, 0)
        qLBCCOEF_G = False
        ReDim iLBCCOEF_AG(6, 0)
        qMW_G = False
        ReDim iMW_AG(6, 0)
        qMWS_G = False
        ReDim iMWS_AG(6, 0)
        qOMEGAA_G = False
        ReDim iOMEGAA_AG(6, 0)
        qOMEGAAS_G = False
        ReDim iOMEGAAS_AG(6, 0)
        qOMEGAB_G = False
        ReDim iOMEGAB_AG(6, 0)
        qOMEGABS_G = False
        ReDim iOMEGABS_AG(6, 0)
        qPARACHOR_G = False
        ReDim iPARACHOR_AG(6, 0)
        qPCRIT_G = False
        ReDim iPCRIT_AG(6, 0)
        qPCRITS_G = False
        ReDim iPCRITS_AG(6, 0)
        ' This is the flag the RTEMP and EOS branches of recordEclipseKeysE300Props set and test;
        ' after this reset an EOS keyword adds no temperature line until RTEMP is read again.
        qRTEMP_G = False
        ReDim iRTEMP_AG(6, 0)
        qSSHIFT_G = False
        ReDim iSSHIFT_AG(6, 0)
        qSSHIFTS_G = False
        ReDim iSSHIFTS_AG(6, 0)
        qTBOIL_G = False
        ReDim iTBOIL_AG(6, 0)
        qTBOILS_G = False
        ReDim iTBOILS_AG(6, 0)
        qTCRIT_G = False
        ReDim iTCRIT_AG(6, 0)
        qTCRITS_G = False
        ReDim iTCRITS_AG(6, 0)
        qTEMPVD_G = False
        ReDim iTEMPVD_AG(6, 0)
        qTREF_G = False
        ReDim iTREF_AG(6, 0)
        qTREFS_G = False
        ReDim iTREFS_AG(6, 0)
        qVCRIT_G = False
        ReDim iVCRIT_AG(6, 0)
        qVCRITS_G = False
        ReDim iVCRITS_AG(6, 0)
        qZCRIT_G = False
        ReDim iZCRIT_AG(6, 0)
        qZCRITS_G = False
        ReDim iZCRITS_AG(6, 0)
        qZI_G = False
        ReDim iZI_AG(6, 0)
        qZMFVD_G = False
        ReDim iZMFVD_AG(6, 0)

        '   sfuns

        qSGFN_G = False
        ReDim iSGFN_AG(6, 0)
        qSGWFN_G = False
        ReDim iSGWFN_AG(6, 0)
        qSGOF_G = False
        ReDim iSGOF_AG(6, 0)
        qSLGOF_G = False
        ReDim iSLGOF_AG(6, 0)
        qSOF2_G = False
        ReDim iSOF2_AG(6, 0)
        qSOF3_G = False
        ReDim iSOF3_AG(6, 0)
        qSOF32D_G = False
        ReDim iSOF32D_AG(6, 0)
        qSWFN_G = False
        ReDim iSWFN_AG(6, 0)
        qSWOF_G = False
        ReDim iSWOF_AG(6, 0)

        'SCALCRS
        qSCALECRS_G = False

        ' These default option strings, and the relative-permeability model below, are restored on
        ' each initialisation; STONE1 or STONE2 later replace the model in
        ' recordEclipseKeysRELPERM.
        ZROPTM_G = "PRESSURE"
        ZROPTP_G = "NOSTORE"
        ZROPTT_G = "PVTNUM"

        'STONE MODELS
        zRelPermModel_G = "*SEGREGATED"

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        ' On an error, later resets are skipped because Resume jumps past them, and qOK stays
        ' False.
        Dim szMsgType As String = "DEBUG"
        Dim szMsgTxt As String = ErrorToString() & " in Propsrecording - InitEclipsePROPSkeywords"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebug)
        Resume ExitHere
    End Sub

    Public Sub InitEclipsePROPSArrayKeywords(ByRef qOK As Boolean)

        '   Called by InitEclipsePROPSKeywords()

        qOK = False

        ' Resets the presence flag to False and the key position to 0 for the saturation-endpoint
        ' and relative-permeability array keywords. Each is reset with its X, Y and Z variants and
        ' the m-suffixed ones.
        On Error GoTo ErrorHandler

        'first the array props that are not multii section
        qSWATINIT_G = False
        ' SWATINIT has a single section, so only its base flag and key are reset.
        iSWATINITKey_G = 0

        '   Everything below is for sub - arrays with multi- sections
        '   SWOF/SGOF stuff

        qPCW_G = False
        iPCWKey_G = 0
        qPCG_G = False
        iPCGKey_G = 0
        qSGCR_G = False
        iSGCRKey_G = 0
        qSGCRX_G = False
        iSGCRXKey_G = 0
        qSGCRXm_G = False
        iSGCRXmKey_G = 0
        qSGCRY_G = False
        iSGCRYKey_G = 0
        qSGCRYm_G = False
        iSGCRYmKey_G = 0
        qSGCRZ_G = False
        iSGCRZKey_G = 0
        qSGCRZm_G = False
        iSGCRZmKey_G = 0
        qSGL_G = False
        iSGLKey_G = 0
        qSGLX_G = False
        iSGLXKey_G = 0
        qSGLXm_G = False
        iSGLXmKey_G = 0
        qSGLY_G = False
        iSGLYKey_G = 0
        qSGLYm_G = False
        iSGLYmKey_G = 0
        qSGLZ_G = False
        iSGLZKey_G = 0
        qSGLZm_G = False
        iSGLZmKey_G = 0
        qSGU_G = False
        iSGUKey_G = 0
        qSGUX_G = False
        iSGUXKey_G = 0
        qSGUXm_G = False
        iSGUXmKey_G = 0
        qSGUY_G = False
        iSGUYKey_G = 0
        qSGUYm_G = False
        iSGUYmKey_G = 0
        qSGUZ_G = False
        iSGUZKey_G = 0
        qSGUZm_G = False
        iSGUZmKey_G = 0
        qSOGCR_G = False
        iSOGCRKey_G = 0
        qSOGCRX_G = False
        iSOGCRXKey_G = 0
        qSOGCRXm_G = False
        iSOGCRXmKey_G = 0
        qSOGCRY_G = False
        iSOGCRYKey_G = 0
        qSOGCRYm_G = False
        iSOGCRYmKey_G = 0
        qSOGCRZ_G = False
        iSOGCRZKey_G = 0
        qSOGCRZm_G = False
        iSOGCRZmKey_G = 0
        qSOWCR_G = False
        iSOWCRKey_G = 0
        qSOWCRX_G = False
        iSOWCRXKey_G = 0
        qSOWCRXm_G = False
        iSOWCRXmKey_G = 0
        qSOWCRY_G = False
        iSOWCRYKey_G = 0
        qSOWCRYm_G = False
        iSOWCRYmKey_G = 0
        qSOWCRZ_G = False
        iSOWCRZKey_G = 0
        qSOWCRZm_G = False
        iSOWCRZmKey_G = 0
        qSWCR_G = False
        iSWCRKey_G = 0
        qSWCRX_G = False
        iSWCRXKey_G = 0
        qSWCRXm_G = False
        iSWCRXmKey_G = 0
        qSWCRY_G = False
        iSWCRYKey_G = 0
        qSWCRYm_G = False
        iSWCRYmKey_G = 0
        qSWCRZ_G = False
        iSWCRZKey_G = 0
        qSWCRZm_G = False
        iSWCRZmKey_G = 0
        qSWL_G = False
        iSWLKey_G = 0
        qSWLX_G = False
        iSWLXKey_G = 0
        qSWLXm_G = False
        iSWLXmKey_G = 0
        qSWLY_G = False
        iSWLYKey_G = 0
        qSWLYm_G = False
        iSWLYmKey_G = 0
        qSWLZ_G = False
        iSWLZKey_G = 0
        qSWLZm_G = False
        iSWLZmKey_G = 0
        qSWU_G = False
        iSWUKey_G = 0
        qSWUX_G = False
        iSWUXKey_G = 0
        qSWUXm_G = False
        iSWUXmKey_G = 0
        qSWUY_G = False
        iSWUYKey_G = 0
        qSWUYm_G = False
        iSWUYmKey_G = 0
        qSWUZ_G = False
        iSWUZKey_G = 0
        qSWUZm_G = False
        iSWUZmKey_G = 0

        'Rel perms
        qKRG_G = False
        iKRGKey_G = 0
        qKRGX_G = False
        iKRGXKey_G = 0
        qKRGY_G = False
        iKRGYKey_G = 0
        qKRGZ_G = False
        iKRGZKey_G = 0
        qKRGXm_G = False
        iKRGXmKey_G = 0
        qKRGYm_G = False
        iKRGYmKey_G = 0
        qKRGZm_G = False
        iKRGZmKey_G = 0
        qKRO_G = False
        iKROKey_G = 0
        qKROX_G = False
        iKROXKey_G = 0
        qKROY_G = False
        iKROYKey_G = 0
        qKROZ_G = False
        iKROZKey_G = 0
        qKROXm_G = False
        iKROXmKey_G = 0
        qKROYm_G = False
        iKROYmKey_G = 0
        qKROZm_G = False
        iKROZmKey_G = 0
        qKRW_G = False
        iKRWKey_G = 0
        qKRWX_G = False
        iKRWXKey_G = 0
        qKRWY_G = False
        iKRWYKey_G = 0
        qKRWZ_G = False
        iKRWZKey_G = 0
        qKRWXm_G = False
        iKRWXmKey_G = 0
        qKRWYm_G = False
        iKRWYmKey_G = 0
        qKRWZm_G = False
        iKRWZmKey_G = 0
        qKRWR_G = False
        iKRWRKey_G = 0
        qKRWRX_G = False
        iKRWRXKey_G = 0
        qKRWRY_G = False
        iKRWRYKey_G = 0
        qKRWRZ_G = False
        iKRWRZKey_G = 0
        qKRWRXm_G = False
        iKRWRXmKey_G = 0
        qKRWRYm_G = False
        iKRWRYmKey_G = 0
        qKRWRZm_G = False
        iKRWRZmKey_G = 0
        qKRGR_G = False
        iKRGRKey_G = 0
        qKRGRX_G = False
        iKRGRXKey_G = 0
        qKRGRY_G = False
        iKRGRYKey_G = 0
        qKRGRZ_G = False
        iKRGRZKey_G = 0
        qKRGRXm_G = False
        iKRGRXmKey_G = 0
        qKRGRYm_G = False
        iKRGRYmKey_G = 0
        qKRGRZm_G = False
        iKRGRZmKey_G = 0
        qKRORW_G = False
        iKRORWKey_G = 0
        qKRORWX_G = False
        iKRORWXKey_G = 0
        qKRORWY_G = False
        iKRORWYKey_G = 0
        qKRORWZ_G = False
        iKRORWZKey_G = 0
        qKRORWXm_G = False
        iKRORWXmKey_G = 0
        qKRORWYm_G = False
        iKRORWYmKey_G = 0
        qKRORWZm_G = False
        iKRORWZmKey_G = 0
        qKRORG_G = False
        iKRORGKey_G = 0
        qKRORGX_G = False
        iKRORGXKey_G = 0
        qKRORGY_G = False
        iKRORGYKey_G = 0
        qKRORGZ_G = False
        iKRORGZKey_G = 0
        qKRORGXm_G = False
        iKRORGXmKey_G = 0
        qKRORGYm_G = False
        iKRORGYmKey_G = 0
        qKRORGZm_G = False
        iKRORGZmKey_G = 0

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Dim qDebug As Boolean
        ' As in the other routines, the error is logged with this routine's name, the remaining
        ' resets are skipped and qOK is left False.
        Dim szMsgType As String = "DEBUG"
        Dim szMsgTxt As String = ErrorToString() & " in InitEclipsePROPSArrayKeywords"
        Call DataImporterDebug(szMsgType, szMsgTxt, qDebug)
        Resume ExitHere
    End Sub

End Module
