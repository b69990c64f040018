' Resets, fills and tidies the in-memory IMEX deck that is built from the parsed Eclipse lines in
' EclipseDictionaryGlobals.zEclipse_AG. ResetTransLation re-seeds each IMEX section line array
' with its header line and clears the module's translation state. It also seeds a parallel keyword
' table per section, whose rows hold the current keyword text, the 1-based section line number and
' the original text. TransLateEclipseLinesToImex and TransLateTokenToImexOffset then append or
' edit section lines, keep those keyword tables in step and flag the Eclipse lines or keywords
' they used as translated. tidyTransLatedFile makes a final pass over the shared section arrays,
' and the private helpers read argument lines for keyword handlers.
Option Explicit On

Imports System.DirectoryServices.AccountManagement
Imports DataImporter.PEBI_Functions
Imports System.IO.Compression

Partial Module ECLipse2Imex

    ''' <summary>
    ''' Places an IMEX keyword, and optionally an argument, into a section whose lines are zSect and
    ''' whose keyword table is zKeySect (row 0 current text, row 1 the 1-based line in zSect, row 2
    ''' original text). A keyword that is not found is appended as a new column and line; a found
    ''' one is edited in place. nTrans and nTransKey go to FlagKeywordAsTransLated for the Eclipse
    ''' keyword iKey at iKeyPos.
    ''' </summary>
    Sub TransLateTokenToImexOffset(ByVal iKey As Integer, ByVal iKeyPos As Integer, ByVal iKeyIndex As Integer, ByVal zImexKey As String, ByVal zImexArg As String, ByVal ImexArg As Integer, ByVal zArg As String, ByVal nOffset As Integer, ByRef zKeySect(,) As String, ByRef nKeySect As Integer, ByRef mKeySect As Integer, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err1
        Dim qOK1, qAS, qIMEXKEY, qArg As Boolean
        Dim iTarg, iFound, iCurrKWIndex, iKeyWordPos As Integer
        Dim tokenCo, cLine, cLineIMEX, cKeyWord, zArgT As String
        Dim iElem, iEclipse, Iline As Integer

        Dim zNewArg As String = ""

        ' A key of "*" means nothing to place, and the sub leaves with qOK still False.
        If zImexKey = "*" Then Exit Sub

        iFound = getImexKeyWordPosition(zImexKey, iKeyIndex, zKeySect, nKeySect, qOK1)

        ' iFound is used as a 1-based column of zKeySect, with 0 meaning absent. A match in the
        ' first column is flagged at once; other matches are flagged only if an argument is
        ' inserted below.
        If iFound = 1 Then
            FlagKeywordAsTransLated(iKey, iKeyPos, nTrans, nTransKey, qOK1)
        End If

        qIMEXKEY = iFound = 0

        If qIMEXKEY Then
            ' The new keyword takes the next column (iTarg) and one more section line. Both arrays
            ' are grown through the checkLoad calls before upDateTransLatedKeywords writes into
            ' them.
            nKeySect = nKeySect + 1
            iTarg = nKeySect
            nSect = nSect + 1
            checkLoad2DStringArray(zKeySect, nKeySect, 100, mKeySect, qOK1)
            checkLoadStringArray(zSect, nSect, 100, mSect, qOK1)

            ' A non-zero nOffset is passed, flagged True, in place of the new section line count
            ' nSect.
            If nOffset <> 0 Then
                upDateTransLatedKeywords(zImexKey, nKeySect, nOffset, True, zKeySect, zSect, qOK1)
            Else
                upDateTransLatedKeywords(zImexKey, nKeySect, nSect, False, zKeySect, zSect, qOK1)
            End If

            FlagKeywordAsTransLated(iKey, iKeyPos, nTrans, nTransKey, qOK1)
        Else
            iTarg = iFound
        End If

        ' zArg wins over zImexArg when both are given. With both empty the keyword is left without
        ' an argument.
        qArg = Not String.IsNullOrEmpty(zArg) Or Not String.IsNullOrEmpty(zImexArg)

        If qArg Then
            If zArg = "" Then
                zNewArg = zImexArg
            Else
                zNewArg = zArg
            End If

            ' The keyword text is read from row 0 and edited by InsertImexArgument at argument
            ' slot ImexArg. It is then written back both to the table and to the section line that
            ' row 1 names; e.g. a row 1 value of "2" updates zSect(1).
            zImexKey = zKeySect(0, iTarg - 1)

            InsertImexArgument(zNewArg, ImexArg, zImexKey, qOK1)

            zKeySect(0, iTarg - 1) = zImexKey
            zSect(CInt(Val(zKeySect(1, iTarg - 1)) - 1)) = zImexKey

            FlagKeywordAsTransLated(iKey, iKeyPos, nTrans, nTransKey, qOK1)
        End If

        qOK = True

Exit1:
        Exit Sub

Err1:
        ' Errors are only logged; qOK stays False.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateTokenToImexOffset", qOK1)
        Resume Exit1

    End Sub

    ''' <summary>
    ''' Returns both the IMEX output and the Eclipse-side parsing state to their start values before
    ''' a new translation. Each section and keyword table is rebuilt holding just its seeded lines.
    ''' </summary>
    Sub ResetTransLation(ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err1
        Dim qOK1 As Boolean


        '	4. N Nneded for filling IMEX sections
        '      N not preset for Eclipse data as will not exists
        '      yet
        mImexIO_G = 100
        mImexGrid_G = 100
        mImexModel_G = 100
        mImexRockFluid_G = 100
        mImexInitial_G = 100
        mImexNumerical_G = 100
        mImexRun_G = 100

        ' Each section array restarts with 100 slots, and any earlier content is discarded.
        ReDim zImexIO_AG(mImexIO_G - 1)
        ReDim zImexGrid_AG(mImexGrid_G - 1)
        ReDim zImexModel_AG(mImexModel_G - 1)
        ReDim zImexRockFluid_AG(mImexRockFluid_G - 1)
        ReDim zImexInitial_AG(mImexInitial_G - 1)
        ReDim zImexNumerical_AG(mImexNumerical_G - 1)
        ReDim zImexRun_AG(mImexRun_G - 1)


        nImexIO_G = 1
        zImexIO_AG(nImexIO_G - 1) = "RESULTS SIMULATOR IMEX"

        nImexGrid_G = 1
        zImexGrid_AG(nImexGrid_G - 1) = zImexSections_AG(1)
        nImexGrid_G = nImexGrid_G + 1
        zImexGrid_AG(nImexGrid_G - 1) = "*KDIR *DOWN"

        nImexModel_G = 1
        zImexModel_AG(nImexModel_G - 1) = zImexSections_AG(2)

        nImexRockFluid_G = 1
        zImexRockFluid_AG(nImexRockFluid_G - 1) = zImexSections_AG(3)

        nImexInitial_G = 1
        zImexInitial_AG(nImexInitial_G - 1) = zImexSections_AG(4)

        nImexNumerical_G = 1
        zImexNumerical_AG(nImexNumerical_G - 1) = zImexSections_AG(5)

        nImexRun_G = 1
        zImexRun_AG(nImexRun_G - 1) = zImexSections_AG(6)

        mImexIOKeys_G = 100
        mImexGridKeys_G = 100
        mImexModelKeys_G = 100
        mImexRockFluidKeys_G = 100
        mImexInitialKeys_G = 100
        mImexNumericalKeys_G = 100
        mImexRunKeys_G = 100

        ReDim zImexIOKeys_AG(2, mImexIO_G - 1)
        ReDim zImexGridKeys_AG(2, mImexGrid_G - 1)
        ReDim zImexModelKeys_AG(2, mImexModel_G - 1)
        ReDim zImexRockFLuidKeys_AG(2, mImexRockFluid_G - 1)
        ReDim zImexInitialKeys_AG(2, mImexInitial_G - 1)
        ReDim zImexNumericalKeys_AG(2, mImexNumerical_G - 1)
        ReDim zImexRunKeys_AG(2, mImexRun_G - 1)

        nImexIOKeys_G = 1
        zImexIOKeys_AG(0, nImexIOKeys_G - 1) = ""
        zImexIOKeys_AG(1, nImexIOKeys_G - 1) = "1"
        zImexIOKeys_AG(2, nImexIOKeys_G - 1) = ""

        nImexGridKeys_G = 1
        zImexGridKeys_AG(0, nImexGridKeys_G - 1) = zImexSections_AG(1)
        zImexGridKeys_AG(1, nImexGridKeys_G - 1) = "1"
        zImexGridKeys_AG(2, nImexGridKeys_G - 1) = zImexSections_AG(1)
        nImexGridKeys_G = nImexGridKeys_G + 1
        zImexGridKeys_AG(0, nImexGridKeys_G - 1) = "*KDIR *DOWN"
        zImexGridKeys_AG(1, nImexGridKeys_G - 1) = "2"
        zImexGridKeys_AG(2, nImexGridKeys_G - 1) = "*KDIR *DOWN"

        nImexModelKeys_G = 1
        zImexModelKeys_AG(0, nImexModelKeys_G - 1) = zImexSections_AG(2)
        zImexModelKeys_AG(1, nImexModelKeys_G - 1) = "1"
        zImexModelKeys_AG(2, nImexModelKeys_G - 1) = zImexSections_AG(2)

        nImexRockFluidKeys_G = 1
        zImexRockFLuidKeys_AG(0, nImexRockFluidKeys_G - 1) = zImexSections_AG(3)
        zImexRockFLuidKeys_AG(1, nImexRockFluidKeys_G - 1) = "1"
        zImexRockFLuidKeys_AG(2, nImexRockFluidKeys_G - 1) = zImexSections_AG(3)

        nImexInitialKeys_G = 1
        zImexInitialKeys_AG(0, nImexInitialKeys_G - 1) = zImexSections_AG(4)
        zImexInitialKeys_AG(1, nImexInitialKeys_G - 1) = "1"
        zImexInitialKeys_AG(2, nImexInitialKeys_G - 1) = zImexSections_AG(4)

        nImexNumericalKeys_G = 1
        zImexNumericalKeys_AG(0, nImexNumericalKeys_G - 1) = zImexSections_AG(5)
        zImexNumericalKeys_AG(1, nImexNumericalKeys_G - 1) = "1"
        zImexNumericalKeys_AG(2, nImexNumericalKeys_G - 1) = zImexSections_AG(5)

        nImexRunKeys_G = 1
        zImexRunKeys_AG(0, nImexRunKeys_G - 1) = zImexSections_AG(6)
        zImexRunKeys_AG(1, nImexRunKeys_G - 1) = "1"
        zImexRunKeys_AG(2, nImexRunKeys_G - 1) = zImexSections_AG(6)

        qSCONNECT_G = False
        nSCONNECT_G = 0
        ' SCONNECT restarts empty with a single slot.
        mSCONNECT_G = 1
        ReDim zSCONNECT_AG(mSCONNECT_G - 1)

        qKeyOpen_G = False
        qRightTerminate_G = False

        mGroupNames_G = 100
        ' The count starts at 1 because FIELD is pre-seeded as the first group.
        nGroupNames_G = 1
        ReDim zGroupNames_AG(mGroupNames_G - 1)
        ReDim zGroupConsTyp_AG(mGroupNames_G - 1)
        ReDim zGroupConsGde_AG(mGroupNames_G - 1)
        zGroupNames_AG(0) = "FIELD"

        mWellGroupList_G = 100
        nWellGroupList_G = 0
        ReDim zWellGroupList_AG(1, mWellGroupList_G - 1)

        'OPERATE TABLES INITIALISATION
        mOperate_G = 100
        nOperate_G = 0
        ' Operate, separator and monitor tables share the capacity mOperate_G of 100 entries.
        ReDim zOperate_AG(4, 11, mOperate_G - 1)
        ReDim zOperateWell_AG(mOperate_G - 1)
        ReDim zOperateType_AG(2, mOperate_G - 1)
        ReDim qOperateWell_AG(mOperate_G - 1)
        ReDim zSeparatorWell_AG(1, mOperate_G - 1)

        'ACTION TABLES INITIALISATION
        nTarget_G = 0
        ReDim zTarget_AG(nTarget_G)

        nAlter_G = 0
        ReDim zAlter_AG(nAlter_G)
        ReDim zMonitor_AG(2, 4, mOperate_G - 1)

        Dim qMonitor() As Boolean
        Dim zOperator(mOperate_G - 1) As String
        ReDim qMonitor(mOperate_G - 1)

        nWellList_G = 0
        ' The well list and FHF arrays restart with ten slots.
        ReDim zWellList_AG(9)
        ReDim iWellList_AG(9)

        qNewPerf_G = False

        nWDFAC_G = 0
        ReDim zWDFAC_G(1, nWDFAC_G)

        qWDFAC_G = False

        iFHF_G = 0
        ReDim xFHF_AG(9)

        dCurrSimulTime_G = 0.0

        qImplicit_G = True

        'SPE run initialisation
        qTITLE_G = False

        ' The Eclipse-side state is reset after the IMEX side. These calls report into qOK1, so
        ' their outcome does not change qOK.
        InitialiseEclipseGlobals(qOK1)

        Call InitKwordsArrays(qOK1)

        resetEclipseBoxLimits("", qOK1)


        nArrayData_G = 0
        checkArrayData(nArrayData_G, mArrayData_G, tArrayData_AG, qOK1)

        ' The LGR definitions are cleared only when the collection already exists.
        If xLGRDef_G IsNot Nothing Then
            xLGRDef_G.Clear()
        End If

        nVFPTABLE_G = 0
        nVFPTABLE = 0
        nWLIST = 0

        qOK = True

Exit1:
        Exit Sub

Err1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - resetTranslation", qOK1)
        Resume Exit1


    End Sub
    ''' <summary>
    ''' Copies the Eclipse lines that belong to the keyword at iPos into zSect, using the 1-based
    ''' line range nTrMin..nTrMax from getEclipseKeywordLimits. nSect and nTrans rise by one for
    ''' each line copied.
    ''' </summary>
    Sub TransLateEclipseLinesToImex(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef zSect() As String, ByRef nSect As Integer, ByRef mSect As Integer, ByRef nTrans As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo Err1
        Dim ipTrans, qOK1, qTrans, qTransLati As Boolean
        Dim n1, n2, nn, nTrMax, nTrMin, i As Integer
        Dim nKeyLines As Integer

        Dim zLine As String = ""
        Call getEclipseData.getEclipseKeywordLimits(iPos, nn, nTrMin, nTrMax, nKeyLines, qTrans)

        If nKeyLines > 0 Then
            n1 = nTrMin
            n2 = nTrMax

            ' Room for the whole keyword is reserved up front, so the loop can append without
            ' growing zSect.
            checkLoadStringArray(zSect, nSect + nKeyLines, 100, mSect, qTrans)

            For i = n1 To n2
                zLine = EclipseDictionaryGlobals.zEclipse_AG(i - 1)
                qTransLati = True

                ' Comment lines are converted when qComments is set and dropped otherwise.
                If checkIfCommentLine(zLine) Then
                    If qComments Then
                        zLine = TransLateEclipseComment(zLine)
                    Else
                        qTransLati = False
                    End If
                End If

                If qTransLati Then
                    'remove all fwd slashes

                    If zLine.Contains("/") Then zLine = fromLibs.Remove(zLine, "/")

                    ' nSect is a count, so the new line lands at index nSect - 1.
                    nSect = nSect + 1
                    nTrans = nTrans + 1
                    zSect(nSect - 1) = zLine

                End If

                ' Each line in the range is flagged, dropped comment lines included.
                FlagLineAsTransLated(i, nTrans, qTrans)

            Next i


        End If

        qOK = True

Exit1:
        Exit Sub

Err1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseLinesToImex", qTrans)
        Resume Exit1

    End Sub

    ''' <summary>
    ''' Replaces every semicolon with a space in the used lines of each IMEX section. It then hands
    ''' the run section and its key table to tidyVFPTables.
    ''' </summary>
    Sub tidyTransLatedFile(ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err1
        Dim qOK1 As Boolean
        Dim i As Integer

        ' The IO and numerical sections are only scanned when they hold more than the single
        ' seeded line; the other sections are always scanned.
        If nImexIO_G > 1 Then

            For i = 1 To nImexIO_G
                If InStr(1, zImexIO_AG(i - 1), ";") <> 0 Then zImexIO_AG(i - 1) = zImexIO_AG(i - 1).Replace(";", " ")
            Next i

        End If


        For i = 1 To nImexGrid_G
            If InStr(1, zImexGrid_AG(i - 1), ";") <> 0 Then zImexGrid_AG(i - 1) = zImexGrid_AG(i - 1).Replace(";", " ")
        Next i

        For i = 1 To nImexModel_G
            If InStr(1, zImexModel_AG(i - 1), ";") <> 0 Then zImexModel_AG(i - 1) = zImexModel_AG(i - 1).Replace(";", " ")
        Next i

        For i = 1 To nImexRockFluid_G
            If InStr(1, zImexRockFluid_AG(i - 1), ";") <> 0 Then zImexRockFluid_AG(i - 1) = zImexRockFluid_AG(i - 1).Replace(";", " ")
        Next i

        For i = 1 To nImexInitial_G
            If InStr(1, zImexInitial_AG(i - 1), ";") <> 0 Then zImexInitial_AG(i - 1) = zImexInitial_AG(i - 1).Replace(";", " ")
        Next i

        If nImexNumerical_G > 1 Then

            For i = 1 To nImexNumerical_G
                If InStr(1, zImexNumerical_AG(i - 1), ";") <> 0 Then zImexNumerical_AG(i - 1) = zImexNumerical_AG(i - 1).Replace(";", " ")
            Next i

        End If


        For i = 1 To nImexRun_G
            If InStr(1, zImexRun_AG(i - 1), ";") <> 0 Then zImexRun_AG(i - 1) = zImexRun_AG(i - 1).Replace(";", " ")
        Next i

        ' This runs after the semicolon pass, so tidyVFPTables sees run lines with spaces in their
        ' place.
        tidyVFPTables(zImexRunKeys_AG, nImexRunKeys_G, zImexRun_AG, nImexRun_G, qOK1)


        qOK = True

Exit1:
        Exit Sub

Err1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - tidyTranslatedfile", qOK1)
        Resume Exit1

    End Sub
    ''' <summary>
    ''' Moves iLine on to the next Eclipse line and returns its arguments as integers, with each "*"
    ''' replaced by iDefault; e.g. arguments "3", "*", "7" give 3, 1, 7. Because iLine is ByRef, the
    ''' caller's line counter advances too.
    ''' </summary>
    Private Function getIntArgArrFromKeyLine(ByRef iLine As Integer, ByRef qOK As Boolean, Optional ByVal iDefault As Integer = 1) As Integer()

        qOK = False
        On Error GoTo Err1
        Dim qOK1 As Boolean
        Dim i As Integer

        Dim intArgArr() As Integer
        Dim stringArgArr(0) As String
        Dim nArgArr As Integer

        ' iLine is 1-based, hence the -1 when indexing zEclipse_AG.
        iLine = iLine + 1
        Dim Line As String = EclipseDictionaryGlobals.zEclipse_AG(iLine - 1)

        getEclipseData.processEclipseArgumentLine(Line, stringArgArr, nArgArr, qOK1)
        If Not qOK1 Then GoTo Err1

        ' An argument count of zero gives an empty array.
        ReDim intArgArr(nArgArr - 1)

        For i = 0 To nArgArr - 1
            If stringArgArr(i) = "*" Then
                intArgArr(i) = iDefault
            Else
                ' Integer.Parse throws on text that is not an integer. That lands in Err1 and
                ' leaves qOK False with no array returned.
                intArgArr(i) = Integer.Parse(stringArgArr(i))
            End If

        Next i

        getIntArgArrFromKeyLine = intArgArr
        qOK = True

Exit1:
        Exit Function

Err1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getIntArgArrFromKeyLine", qOK1)
        Resume Exit1

    End Function
    ''' <summary>
    ''' Works like getIntArgArrFromKeyLine but keeps the arguments as text, and advances iLine the
    ''' same way. Each "*" becomes iDefault's string form, "1" by default.
    ''' </summary>
    Private Function getStringArgArrFromKeyLine(ByRef iLine As Integer, ByRef qOK As Boolean, Optional ByVal iDefault As Integer = 1) As String()

        qOK = False
        On Error GoTo Err1
        Dim qOK1 As Boolean
        Dim i As Integer

        Dim zStringArgArr() As String
        Dim zArgArr(0) As String
        Dim nArgArr As Integer

        iLine = iLine + 1
        Dim Line As String = EclipseDictionaryGlobals.zEclipse_AG(iLine - 1)

        getEclipseData.processEclipseArgumentLine(Line, zArgArr, nArgArr, qOK1)
        If Not qOK1 Then GoTo Err1

        ReDim zStringArgArr(nArgArr - 1)

        For i = 0 To nArgArr - 1
            If zArgArr(i) = "*" Then
                zStringArgArr(i) = iDefault.ToString
            Else
                zStringArgArr(i) = zArgArr(i)
            End If

        Next i

        getStringArgArrFromKeyLine = zStringArgArr
        qOK = True

Exit1:
        Exit Function

Err1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getIntArgArrFromKeyLine", qOK1)
        Resume Exit1

    End Function

    ''' <summary>
    ''' Appends to zIJKVar, each preceded by a space, the entries of iHXYZFin from
    ''' iNXYZTot(iHXYZIdx) to iNXYZTot(iHXYZIdx + 1) - 1, so iNXYZTot works as an offset table.
    ''' qPrintIVar is OR-ed: it becomes True if any entry differs from the first in the range, and a
    ''' True passed in stays True. E.g. offsets 0 and 3 over "2","2","5" append " 2 2 5" and set
    ''' qPrintIVar; equal offsets append nothing.
    ''' </summary>
    Private Sub buildIJKVar(ByRef iNXYZTot() As Integer, ByRef iHXYZFin() As String, ByVal iHXYZIdx As Integer, ByRef zIJKVar As String, ByRef qPrintIVar As Boolean, ByRef qOK As Boolean)
        qOK = False
        Dim qOK1 As Boolean
        Dim i As Integer

        For i = iNXYZTot(iHXYZIdx) To iNXYZTot(iHXYZIdx + 1) - 1
            zIJKVar = zIJKVar & " " & iHXYZFin(i)

            qPrintIVar = qPrintIVar Or Not (iHXYZFin(i) = iHXYZFin(iNXYZTot(iHXYZIdx)))
        Next i

        qOK = True
        Exit Sub


Err1:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - buildIJKVar", qOK1)
        Resume Exit1

Exit1:
    End Sub

End Module
