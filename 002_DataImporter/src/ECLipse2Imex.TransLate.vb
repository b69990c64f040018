' Converts an Eclipse data set into IMEX form. TransLate runs a whole conversion: it initialises
' and resets the translation state, loads the input file, then hands off to TransLateToImex.
' TransLateEclipseKeysOIL turns the module-wide phase, PVT, miscible and polymer flags into one
' IMEX *MODEL line. TransLateNullKeywordsToImex handles keywords that are not converted: it marks
' them translated and can copy them out as comments. Each routine starts with qOK False and sets
' it True only after its last step, while run-time errors are sent to DataImporterDebug.
Partial Module ECLipse2Imex

#Region "translateToImex"

    ''' <summary>
    ''' Picks the IMEX model from global flags set while the Eclipse deck was read, and appends each
    ''' choice to zModelInfo. It then writes the *MODEL line through the first keyword found and
    ''' marks the rest as translated.
    ''' </summary>
    Public Sub TransLateEclipseKeysOIL(ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo LocalError

        Dim n As Integer, i As Integer
        Dim iK() As Integer, iKeyWords() As Integer, iKeysFound As Integer, iArray As Integer, zModel1 As String
        Dim zModel2 As String, zModel As String, qTransLateLine As Boolean, qDone As Boolean

        zModel = ""
        zModel2 = "" : zModel1 = ""
        ' Seven slots (0 to 6) cover the most keywords the checks below can add: DIGAS, GCOND,
        ' MISCL, the three phases and POLYM.
        ReDim iKeyWords(6), iK(6)

        iKeysFound = 0
        If QDIGAS_G Then
            n = iDIGAS_G
            iKeysFound = iKeysFound + 1
            ' iK pairs each keyword index with its entry from row 1 of iKeyWords_AG, and both
            ' translation calls below take the pair together.
            iKeyWords(iKeysFound - 1) = n : iK(iKeysFound - 1) = iKeyWords_AG(1, n - 1)
        End If
        If QGCOND_G Then
            n = iGCOND_G
            iKeysFound = iKeysFound + 1
            iKeyWords(iKeysFound - 1) = n : iK(iKeysFound - 1) = iKeyWords_AG(1, n - 1)
        End If
        If QMISCL_G Then
            n = iMISCL_G
            iKeysFound = iKeysFound + 1
            iKeyWords(iKeysFound - 1) = n : iK(iKeysFound - 1) = iKeyWords_AG(1, n - 1)
        End If
        For i = 1 To 3
            If QPHASE_AG(i - 1) Then
                n = iPHASE_AG(i - 1)
                iKeysFound = iKeysFound + 1
                iKeyWords(iKeysFound - 1) = n : iK(iKeysFound - 1) = iKeyWords_AG(1, n - 1)
            End If
        Next
        If QPOLYM_G Then
            n = iPOLYM_G
            iKeysFound = iKeysFound + 1
            iKeyWords(iKeysFound - 1) = n : iK(iKeysFound - 1) = iKeyWords_AG(1, n - 1)
        End If

        If iKeysFound > 0 Then

            ' nPhase_G is a bit mask over the three phase flags (1, 2, 4), while nFluid_G counts
            ' them; with phases 1 and 2 set, nPhase_G = 2 + 4 = 6 and nFluid_G = 2.
            nFluid_G = 0 : nPhase_G = 0
            If QPHASE_AG(0) Then nPhase_G = nPhase_G + 1 : nFluid_G = nFluid_G + 1
            If QPHASE_AG(1) Then nPhase_G = nPhase_G + 2 : nFluid_G = nFluid_G + 1
            If QPHASE_AG(2) Then nPhase_G = nPhase_G + 4 : nFluid_G = nFluid_G + 1

            qTransLateLine = True : zModel = "*MODEL"
            iArray = 1

            ' Branch order sets priority: qPVDO_G wins first, then qPVTO_G together with qPVTG_G,
            ' and only after those does the phase mask decide.
            If qPVDO_G Then
                zModel1 = "*OILWATER"
                nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: OILWATER"
            Else
                If qPVTO_G And qPVTG_G Then
                    ' GCOND without DIGAS gives the condensate model; any other mix, including
                    ' both set, falls to VOLATILE_OIL.
                    If QGCOND_G = True And Not QDIGAS_G Then
                        zModel1 = "*GASWATER_WITH_CONDENSATE"
                        nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                        zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: GASWATER_WITH_CONDENSATE"
                    Else
                        zModel1 = "*VOLATILE_OIL"
                        nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                        zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: VOLATILE_OIL"
                    End If
                Else
                    ' With mask 6, any MISCL or POLYM combination clears qTransLateLine, so no
                    ' *MODEL line is written; only the plain case gives GASWATER.
                    If nPhase_G = 6 Then
                        If QMISCL_G Then
                            If QPOLYM_G Then
                                qTransLateLine = False
                            Else
                                qTransLateLine = False
                            End If
                        Else
                            If QPOLYM_G Then
                                qTransLateLine = False
                            Else
                                zModel1 = "*GASWATER"
                                nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: GASWATER"
                            End If
                        End If
                    ElseIf nPhase_G = 7 Then
                        ' Cleared so the empty test below can tell whether MISCG or POLY was
                        ' chosen; MISCL with POLYM clears the line flag yet still falls through to
                        ' BLACKOIL.
                        zModel1 = ""
                        If QMISCL_G Then
                            If QPOLYM_G Then
                                qTransLateLine = False
                            Else
                                zModel1 = "*MISCG"
                                nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: MISCG"
                            End If
                        Else
                            If QPOLYM_G Then
                                zModel1 = "*POLY"
                                nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                                zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: POLY"
                            End If
                        End If
                        If String.IsNullOrEmpty(zModel1) Then
                            zModel1 = "*BLACKOIL"
                            nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                            zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: BLACKOIL"
                        End If
                    Else
                        zModel1 = "*BLACKOIL"
                        nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                        zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: BLACKOIL"
                    End If
                End If
            End If

            ' Mask 3 overrides the model chosen above, so zModelInfo can end up with two FLUID
            ' MODEL entries, for example BLACKOIL followed by POLYOW; MISCL without POLYM keeps
            ' the earlier choice.
            If nPhase_G = 3 Then
                If QMISCL_G Then
                    If QPOLYM_G Then
                        qTransLateLine = False
                        zModel1 = "*MISNCG"
                        nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                        zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: MISNCG"
                    End If
                Else
                    If QPOLYM_G Then
                        zModel1 = "*POLYOW"
                        nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                        zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: POLYOW"
                    Else
                        ' When qPVDO_G is set, the first branch above has already recorded
                        ' OILWATER, so the guard stops a second identical entry.
                        zModel1 = "*OILWATER"
                        If Not qPVDO_G Then 'this is a silly place to write it..it could easily be in the preceding else!
                            nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                            zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: OILWATER"
                        End If
                    End If
                End If
            End If

            ' API tracking replaces whatever model was picked before, including one whose line was
            ' suppressed, but it does not set qTransLateLine back to True.
            If QAPITRACK_G Then
                If qPVTWSALT_G Then
                    zModel1 = "*API-INT_SEAWATER"
                    nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                    zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: API-INT_SEAWATER"
                ElseIf QPOLYM_G Then
                    zModel1 = "*API-INT_POLY"
                    nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                    zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: API-INT_POLY"
                Else
                    zModel1 = "*API-INT"
                    nModelInfo_G = nModelInfo_G + 1 : ReDim Preserve zModelInfo(nModelInfo_G - 1)
                    zModelInfo(nModelInfo_G - 1) = "FLUID MODEL: API-INT"
                End If
            End If 'Appropriate this bit for Interface tracking

            ' Only the first keyword found carries the *MODEL line; the loop from 2 flags the
            ' others so they are not translated again.
            If qTransLateLine Then
                TransLateTokenToImex(iKeyWords(0), iK(0), 1, zModel, zModel1, iArray, zModel2, zImexModelKeys_AG, nImexModelKeys_G, mImexModelKeys_G, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, nTransKey, qDone)
                For i = 2 To iKeysFound
                    FlagKeywordAsTransLated(iKeyWords(i - 1), iK(i - 1), nTrans, nTransKey, qDone)
                Next i
            End If
        End If

        qOK = True
LocalExit:
        Exit Sub
LocalError:
        ' Any run-time error above lands here with qOK still False, logs a message naming this
        ' routine, then leaves through LocalExit.
        Dim zMsg As String = "DEBUG", zMsg1 As String = ErrorToString() & " in ECLipse2Imex - TransLatEclipseKeysOIL" : Call DataImporterDebug(zMsg, zMsg1, qDone)
        Resume LocalExit
    End Sub

    ''' <summary>
    ''' Runs a full conversion of zInFile into zOutFile; a failure in initialisation, loading or
    ''' translation exits at once with qOK False.
    ''' </summary>
    Public Sub TransLate(ByVal zInFile As String, ByVal zOutFile As String, ByRef qNulls As Boolean, ByRef qComments As Boolean, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo LocalError

        Dim qOKL As Boolean, tbMsg As TextBox, zMsg1 As String, zMsg2 As String

        Call InitialiseEcl2Imex(qOKL) : If qOKL = False Then Exit Sub
        Call ResetTransLation(qOKL)

        If qSilent_G = False Then
            ' Progress goes to the txtReport box on frmECL only when not silent, and
            ' Application.DoEvents lets the form repaint between the long steps.
            tbMsg = DirectCast(frmECL.Controls("txtReport"), System.Windows.Forms.TextBox) : zMsg1 = "Reading Eclipse Data:" : zMsg2 = " " : Call UpdateMessage(tbMsg, zMsg1, zMsg2) : Application.DoEvents()
        End If
        Call LoadEclipseDataSet(zInFile, zOutFile, qOKL) : If qOKL = False Then Exit Sub
        If qSilent_G = False Then
            tbMsg = DirectCast(frmECL.Controls("txtReport"), System.Windows.Forms.TextBox) : zMsg2 = "Processing Eclipse Data:" : zMsg1 = " " : Call UpdateMessage(tbMsg, zMsg2, zMsg1) : Application.DoEvents()
        End If

        'with all the data loaded we can proceed to the translation bit - the actual translation is in this section
        Call TransLateToImex(zOutFile, qNulls, qComments, qOKL) : If qOKL = False Then Exit Sub

        qOK = True
LocalExit:
        Exit Sub
LocalError:
        zMsg2 = "DEBUG" : zMsg1 = ErrorToString() & " in ECLipse2Imex - TransLate" : Call DataImporterDebug(zMsg2, zMsg1, qOKL)
        Resume LocalExit
    End Sub

    ''' <summary>
    ''' Handles a keyword with no IMEX translation by flagging it and its data lines as translated;
    ''' with qNulls set, it also copies each original line into zSect as an IMEX comment, between
    ''' warnings 4 and 5.
    ''' </summary>
    Public Sub TransLateNullKeywordsToImex(ByRef qNulls As Boolean, ByRef iKey As Integer, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo LocalError

        Dim iKs As Integer, iKl As Integer, iKu As Integer, qSkip As Boolean, nTot As Integer, i As Integer

        Call getEclipseKeywordLimits(iKey, iKl, iKu, iKs, nTot, qSkip)
        ' Setting iKu to iKl starts the loop at the keyword's own card, so that card is also
        ' flagged and included in the comment block.
        iKu = iKl

        'at this stage we will simply flag the keywords as translated but this will still mean that any necessary numbers of data etc are carried forward from the original EclipseDataSet

        Call FlagKeywordAsTransLated(iKey, iKl, nTrans, nTransKey, qSkip)

        If qNulls Then
            ' After the opening warning, the array check is asked for room for one more entry.
            Call InsertWarningInIMEX(4, zSect, nSect, mSect, qSkip) : Call checkLoadStringArray(zSect, nSect + 1, 100, mSect, qSkip)
        End If
        If nTot > 0 Then
            ' Room for nTot further lines is requested before the loop starts appending to zSect.
            Call checkLoadStringArray(zSect, (nSect + nTot) + 1, 100, mSect, qSkip)
            For i = iKu To iKs
                If qNulls Then
                    nSect = nSect + 1 : zSect(nSect - 1) = TransLateAsImexComment(zEclipse_AG(i - 1)) 'this is an arbritrary choice...it's the original Eclipse data card...in comment form
                End If
                ' Each line is flagged whether or not qNulls is set, so it counts as translated
                ' even when nothing is written for it.
                Call FlagLineAsTransLated(i, nTrans, qSkip)
            Next i
        End If
        If qNulls Then
            ' The closing warning is written only when qNulls is set, matching the opening one.
            Call InsertWarningInIMEX(5, zSect, nSect, mSect, qSkip)
        End If

        qOK = True
LocalExit:
        Exit Sub
LocalError:
        Dim zMsg As String = "DEBUG", zMsg1 As String = ErrorToString() & " in ECLipse2Imex - TransLateNullKeywordsToImex" : Call DataImporterDebug(zMsg, zMsg1, qSkip)
        Resume LocalExit
    End Sub

#End Region

End Module
