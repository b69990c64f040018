' Translates the ECLIPSE MULTREGT and MULTREGP keywords into IMEX form during import. MULTREGT
' lines become *INTER_REGION_TM entries sent to TransLateTokenToImex. When the chosen region set
' is FLUXNUM or OPERNUM, that region array is also written out once as MULTNUM, so that the region
' numbers exist on the IMEX side. MULTREGP lines produce no text here; they are stored as per-cell
' multipliers in module-level grids, split by whether the keyword sits before or after the
' position in iSections_AG(1, 1). Both routines walk the lines between the limits from
' getEclipseKeywordLimits, send comment lines to TransLateCommentsToImex, fill missing arguments
' from defaults and report any error through DataImporterDebug, leaving qOK False.
Imports System.DirectoryServices.AccountManagement

Imports DataImporter.GenericFunctions
Imports DataImporter.recordEclipseKeys
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.Imex2EclipseGlobals
Imports DataImporter.reDimArrays
Imports DataImporter.ArrayProcessor
Imports DataImporter.Bool_Functions
Imports DataImporter.Ecl2ImexGlobals
Imports DataImporter.fromLibs
Imports DataImporter.IntersectSets
Imports DataImporter.getEclipseData
Imports DataImporter.String_Functions
Imports DataImporter.ExportImexGlobals

Partial Module ECLipse2Imex
    ''' <summary>
    ''' Shared message buffers that every routine in this part of the module overwrites before
    ''' calling MsgBox or DataImporterDebug, so their contents only last until the next warning or
    ''' error.
    ''' </summary>
    Private sMessagetoUser As String, sScreenMessage As String

    ''' <summary>
    ''' Works on one MULTREGT keyword at iPos. The first data line opens the *INTER_REGION_TM block,
    ''' and later lines are indented to continue it. qOK becomes True only if the whole keyword runs
    ''' without raising an error.
    ''' </summary>
    Public Sub TransLateEclipseKeyNEWMULTREGT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo PROC_ERR

        Dim iPosStart As Integer, iPosEnd As Integer, iEmptyCount As Integer, i As Integer, iConvertedToImexToken As Integer
        Dim iAttStart As Integer, iAttEnd As Integer, iKeyAttStart As Integer, iAttStart_O As Integer
        Dim j As Integer, k As Integer, i3 As Integer
        Dim iArg As Integer, nArg As Integer, iArg_M As Integer, nArg_M As Integer, qMaybeCube As Integer
        Dim iSect As Integer
        Dim imexKey As String
        Dim imexGridBlockCount As Integer
        Dim imexGridRepeatCount As Integer
        Dim imexGridRepeatPos As Integer
        Dim qSucces As Boolean
        Dim qCardinal As Boolean = False
        Dim sPreviousKeyword As String = ""
        Dim sFullKeywrd As String = ""
        Dim imexSubString As String
        Dim qKeywordStarted As Boolean = False
        Dim i_M As Integer = 0

        Dim arrData(,,) As Single
        Dim keyWords(0 To 5) As String
        Dim keywordData(0 To 5) As String
        Dim defaultData(0 To 5) As String

        defaultData(0) = "1*"
        defaultData(1) = "1*"
        defaultData(2) = ""
        defaultData(3) = "XYZ"
        defaultData(4) = "ALL"
        defaultData(5) = "M"

        Dim Is_Equiv = False
        Dim keyValue As String = ""
        Dim args As String()
        Dim charkeyWord As String = ""

        ' The limits fix the range of line positions scanned below, and nArg_M reports whether the
        ' keyword carries any arguments. The keyword is flagged as translated before its lines are
        ' read.
        Call getEclipseKeywordLimits(iPos, iPosStart, iPosEnd, iEmptyCount, nArg_M, qSucces)
        Call FlagKeywordAsTransLated(iPos, iPosStart, nTrans, nTransKey, qSucces)

        ' A keyword with no arguments emits nothing, not even the closing default-region line.
        If nArg_M > 0 Then

            For k = iPosStart To iPosEnd
                ' Loop positions are 1-based while zEclipse_AG is read at k - 1.
                ' TransLateCommentsToImex and FlagLineAsTransLated are given k itself.
                sPreviousKeyword = zEclipse_AG(k - 1)

                If Not String.IsNullOrEmpty(sPreviousKeyword) Then

                    If checkIfCommentLine(sPreviousKeyword) Then
                        Call TransLateCommentsToImex(qComments, k + 1, k, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qSucces)

                    Else

                        ' processEclipseArgumentLine overwrites nArg_M with this line's argument
                        ' count, so a line that yields no arguments is skipped.
                        Call processEclipseArgumentLine(sPreviousKeyword, keyWords, nArg_M, qSucces)
                        If nArg_M > 0 Then

                            ' i_M counts only real data lines, not comments or blanks. That lets
                            ' the first of them carry the keyword name and triggers the one-time
                            ' region export.
                            i_M = i_M + 1

                            ' There are six MULTREGT fields: region I, region J, multiplier,
                            ' direction, connection flag and region set. Any field left out takes
                            ' its value from defaultData.
                            nArg = 6
                            Call upDateArguments(keyWords, nArg_M, defaultData, nArg, keywordData, qSucces)

                            'Assume that the input grid where declared in the EDIT SECTION
                            iSect = iSections_AG(1, 1)
                            ' The grid is reset to all 1.0 on every data line, but it is filled
                            ' from a region keyword only on the first one.
                            Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0F, arrData, qSucces)

                            ' The region set, sFullKeywrd and imexGridRepeatCount are fixed from
                            ' the first data line only. Later lines reuse them even if they name a
                            ' different set.
                            If i_M = 1 Then

                                If keywordData(5) = "F" Then
                                    sFullKeywrd = "FLUXNUM"
                                    Call getKeywordArray(sFullKeywrd, "GLOBAL", 2, iSect, True, arrData, Is_Equiv, qSucces)
                                    ' this constrain will be hold until the connection door is made in the souces code
                                    'always remember to subract one to the number of the regionm to prevent zeros.
                                    qCardinal = True
                                    imexGridRepeatCount = NTFREG_G
                                ElseIf keywordData(5) = "O" Then
                                    sFullKeywrd = "OPERNUM"
                                    Call getKeywordArray(sFullKeywrd, "GLOBAL", 2, iSect, True, arrData, Is_Equiv, qSucces)
                                    ' this constrain will be hold until the connection door is made in the souces code
                                    'always remember to subract one to the number of the regionm to prevent zeros.
                                    qCardinal = True
                                    imexGridRepeatCount = NOPEREG_G
                                ElseIf keywordData(5) = "M" Then
                                    sFullKeywrd = "MULTNUM"
                                    Call getKeywordArray(sFullKeywrd, "GLOBAL", 2, iSect, True, arrData, Is_Equiv, qSucces)
                                    ' this constrain will be hold until the connection door is made in the souces code
                                    'always remember to subract one to the number of the regionm to prevent zeros.
                                    qCardinal = True
                                    imexGridRepeatCount = NRMULT_G
                                End If

                                ' The region array is used only when getKeywordArray reports
                                ' Is_Equiv. Otherwise no MULTNUM is written and
                                ' imexGridRepeatCount still holds the region count.
                                If Is_Equiv Then

                                    ' MULTNUM is skipped because it is already the IMEX region
                                    ' keyword. Only FLUXNUM or OPERNUM regions are re-emitted
                                    ' under that name.
                                    If keywordData(5) <> "M" Then

                                        Call Map3DSingleArrayToLong(arrData, qSucces)

                                        For i = 1 To NDIVIX_G
                                            For j = 1 To NDIVIY_G
                                                For i3 = 1 To NDIVIZ_G
                                                    ' Cells with region 0 are moved to one past the last
                                                    ' region. With NTFREG_G = 3, zero cells become
                                                    ' region 4, and that number gets its own
                                                    ' unit-multiplier line after the loop.
                                                    If arrData(i - 1, j - 1, i3 - 1) = 0 Then
                                                        qMaybeCube = True
                                                        arrData(i - 1, j - 1, i3 - 1) = imexGridRepeatCount + 1
                                                    End If
                                                Next i3
                                            Next j
                                        Next i

                                        imexKey = "MULTNUM"
                                        imexSubString = "GLOBAL"
                                        nArg = 2
                                        imexGridBlockCount = 0
                                        Dim qIneq As Boolean = False
                                        Dim qRepeat As Boolean = False

                                        ' This writes the region grid under the IMEX name MULTNUM
                                        ' with the GLOBAL qualifier.
                                        Call TranslateKeywordArray(imexKey, imexSubString, nArg, imexGridBlockCount, arrData, qIneq, qRepeat, qSucces)
                                        ' If qMULTNUM_G is already set, the region keyword has
                                        ' been written elsewhere as well. The user is warned that
                                        ' it now appears twice.
                                        If (qMULTNUM_G) Then
                                            sMessagetoUser = "WARNING: *TRANS_MULT_REGION is defined twice because the region in the MULTREGT keyword " & _
                                                "refers to " & sFullKeywrd
                                            If qSilent_G = False Then MsgBox(sMessagetoUser)
                                            sScreenMessage = "DEBUG"
                                            Call DataImporterDebug(sScreenMessage, sMessagetoUser, qSucces)
                                        End If

                                    End If

                                End If
                            End If

                            '####################################################################################
                            '      Here we are begining transforming the MULTREGT keywords
                            '#####################################################################################

                            '******we begin trsformnig the ECLIPSE variable name to the open IMEX variable name******

                            'issue an error message if all the components of the flow direction are
                            'not specified for applying the multiplier.

                            If keywordData(4) <> "ALL" Then
                                ' The connection flag is not carried into the IMEX line, so any
                                ' value other than ALL only produces a warning and the multiplier
                                ' is still written.
                                sMessagetoUser = "WARNING: the flag to apply the multiplier to non-neighbor connection " & _
                                                         keywordData(4) & " in the keyword MULTREGT is not supported in IMEX. " & _
                                                         "Only All option is supported."
                                If qSilent_G = False Then MsgBox(sMessagetoUser)
                                sScreenMessage = "DEBUG"
                                Call DataImporterDebug(sScreenMessage, sMessagetoUser, qSucces)
                            End If
                            'now check the direction of flow
                            If keywordData(3) = "X" Then
                                ' ECLIPSE directions map to IMEX grid directions, for example XZ
                                ' becomes IK. The default XYZ becomes IJK, and any unrecognised
                                ' text becomes an empty direction.
                                keywordData(3) = "I"
                            ElseIf keywordData(3) = "Y" Then
                                keywordData(3) = "J"
                            ElseIf keywordData(3) = "Z" Then
                                keywordData(3) = "K"
                            ElseIf keywordData(3) = "XY" Then
                                keywordData(3) = "IJ"
                            ElseIf keywordData(3) = "YZ" Then
                                keywordData(3) = "JK"
                            ElseIf keywordData(3) = "XZ" Then
                                keywordData(3) = "IK"
                            ElseIf keywordData(3) = "XYZ" Then
                                keywordData(3) = "IJK"
                            Else
                                keywordData(3) = ""
                            End If

                            ' The key is cleared so that the equal-region branch passes an empty
                            ' key to TransLateTokenToImex instead of the previous line's text.
                            imexKey = ""

                            'the keyword in IMEX to define neighbor MULT is *INTER_REGION_TM
                            If keywordData(0) = keywordData(1) Then
                                ' When both regions are equal, including when both are defaulted
                                ' as 1*, only a warning is issued.
                                sMessagetoUser = "WARNING: Region I and J are equal in the keyword MULTREGT which is not supported in IMEX."
                                If qSilent_G = False Then MsgBox(sMessagetoUser)
                                sScreenMessage = "DEBUG"
                                Call DataImporterDebug(sScreenMessage, sMessagetoUser, qSucces)
                            ElseIf keywordData(0) = "1*" OrElse CDbl(keywordData(0)) < 0 Then
                                qMaybeCube = True
                                If i_M = 1 Then
                                    imexKey = "*INTER_REGION_TM " & keywordData(1) & " *All " & keywordData(2) & " " & keywordData(3)
                                Else
                                    ' The 17 spaces match the width of "*INTER_REGION_TM ", so
                                    ' continuation lines line up under the first line's arguments.
                                    imexKey = "                 " & keywordData(1) & " *All " & keywordData(2) & " " & keywordData(3)
                                End If
                            ElseIf keywordData(1) = "1*" OrElse CDbl(keywordData(1)) < 0 Then
                                qMaybeCube = True
                                If i_M = 1 Then
                                    imexKey = "*INTER_REGION_TM " & keywordData(0) & " *All " & keywordData(2) & " " & keywordData(3)
                                Else
                                    imexKey = "                 " & keywordData(0) & " *All " & keywordData(2) & " " & keywordData(3)
                                End If
                            ElseIf keywordData(0) <> keywordData(1) Then
                                If i_M = 1 Then
                                    imexKey = "*INTER_REGION_TM " & keywordData(0) & " " &
                                                    keywordData(1) & " " & keywordData(2) & " " & keywordData(3)
                                Else
                                    imexKey = "                 " & keywordData(0) & " " &
                                                keywordData(1) & " " & keywordData(2) & " " & keywordData(3)
                                End If
                            End If
                            '******** return to rutine TransLateTokenToImex******
                            iKeyAttStart = 0
                            ' The attribute and substring values are reset so this call carries
                            ' only imexKey. sFullKeywrd, taken from the first data line, goes
                            ' along with it.
                            iAttEnd = 0
                            imexSubString = ""
                            imexGridBlockCount = 0

                            ' Each generated line is appended through TransLateTokenToImex to the
                            ' IMEX grid key and grid buffers, which are passed by reference.
                            Call TransLateTokenToImex(0, 0, 0, imexKey, imexSubString, imexGridBlockCount, sFullKeywrd, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, nTransKey, qSucces)

                            'flag the comments and the keyword as translated
                            Call FlagLineAsTransLated(k, nTrans, qSucces)

                        End If

                    End If

                End If
            Next k
            ' qMaybeCube is set when zero cells were renumbered or a region was defaulted.
            ' Together with qMULTNUM_G, it adds a closing line that gives region count + 1 a unit
            ' multiplier to all regions, for example 4 *All 1.0.
            If (qMaybeCube And qMULTNUM_G) Then
                imexKey = "                 " & CStr(imexGridRepeatCount + 1) & " *All 1.0"
                Call TransLateTokenToImex(0, 0, 0, imexKey, imexSubString, imexGridBlockCount, sFullKeywrd, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, nTransKey, qSucces)
            End If
        End If

        ' This line is reached only if no error was raised. Errors jump to PROC_ERR and leave qOK
        ' False.
        qOK = True

PROC_EXIT:
            Exit Sub

' Any runtime error, including a failed CDbl on a region field, is reported with its description
' and ends the routine.
PROC_ERR:
        sScreenMessage = "DEBUG"
        sMessagetoUser = Err.Description & " in " & "ECLipse2Imex" & " - " & "TransLateEclipseKeyMULTREGT"
        Call DataImporterDebug(sScreenMessage, sMessagetoUser, qOK)
        Resume PROC_EXIT
    End Sub

    ''' <summary>
    ''' Reads one MULTREGP keyword and writes no IMEX text. It stores each line's multiplier into
    ''' every cell of the named region, in a module-level grid for later use.
    ''' </summary>
    Public Sub TransLateEclipseKeyMULTREGP(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo PROC_ERR

        Dim iPosStart As Integer, iPosEnd As Integer, iEmptyCount As Integer, i As Integer, iConvertedToImexToken As Integer
        Dim iAttStart As Integer, iAttEnd As Integer, iKeyAttStart As Integer, iAttStart_O As Integer
        Dim j As Integer, k As Integer, i3 As Integer, n1 As Integer, n2 As Integer, n3 As Integer
        Dim iArg As Integer, nArg As Integer, iArg_M As Integer, nArg_M As Integer, qMaybeCube As Integer
        Dim iSect As Integer
        Dim iLineCount As Integer = 0
        Dim sLine As String = ""
        Dim fRegNumber As Integer
        Dim fTM As Double
        Dim sFullKeywrd As String = ""
        Dim sLineArray() As String
        Dim sPreviousKeyword As String = ""
        Dim iRepeatPos As Integer = 0
        Dim nRepeatPos As Integer
        Dim nGrid_Dim As String = ""
        Dim qSucces As Boolean
        Dim Is_Equiv As Boolean

        Dim arrData(,,) As Single
        Dim keyWords(0 To 2) As String
        Dim keywordData(0 To 2) As String
        Dim defaultData(0 To 2) As String

        ' The arrays are resized to a small starting size; processEclipseArgumentLine and
        ' upDateArguments refill them on each line.
        ReDim arrData(0, 0, 0)
        ReDim keyWords(2)
        ReDim sLineArray(2)

        ' The fields are region number, multiplier and region set, with region set MULTNUM used
        ' when the third field is omitted.
        defaultData(0) = "1*"
        defaultData(1) = ""
        defaultData(2) = "M"

        Call getEclipseKeywordLimits(iPos, iPosStart, iPosEnd, iEmptyCount, nArg_M, qSucces)
        Call FlagKeywordAsTransLated(iPos, iPosStart, nTrans, nTransKey, qSucces)

        ' This position decides which grid receives the multipliers: a keyword before it uses
        ' sArrMULTREGP, and one at or after it uses sArrMULTREGP_E.
        iSect = iSections_AG(1, 1)

        'Allocate and initialize the arrays to hold the MULTREGP
        If iPos < iSect Then
            ' The keyword position is recorded for this target so that later code can locate it.
            iMULTREGPPos = iPos
            n1 = UBound(sArrMULTREGP, 1) + 1
            n2 = UBound(sArrMULTREGP, 2) + 1
            n3 = UBound(sArrMULTREGP, 3) + 1
            ' A 1x1x1 array is treated as not yet allocated. It is then sized to the GLOBAL grid
            ' and filled with 1.0, while an existing grid keeps the values from earlier MULTREGP
            ' keywords.
            If n1 = 1 And n2 = 1 And n3 = 1 Then
                Call getGridDimensions("GLOBAL", nGrid_Dim, n1, n2, n3, qSucces)
                Call allocate3DSingleArray(n1, n2, n3, True, 1.0F, sArrMULTREGP, qSucces)
            End If
        Else
            iMULTREGPPos_E = iPos
            n1 = UBound(sArrMULTREGP_E, 1) + 1
            n2 = UBound(sArrMULTREGP_E, 2) + 1
            n3 = UBound(sArrMULTREGP_E, 3) + 1
            If n1 = 1 And n2 = 1 And n3 = 1 Then
                Call getGridDimensions("GLOBAL", nGrid_Dim, n1, n2, n3, qSucces)
                Call allocate3DSingleArray(n1, n2, n3, True, 1.0F, sArrMULTREGP_E, qSucces)
            End If
        End If

        If nArg_M > 0 Then

            For k = iPosStart To iPosEnd
                sPreviousKeyword = zEclipse_AG(k - 1)
                If Not String.IsNullOrEmpty(sPreviousKeyword) Then

                    If checkIfCommentLine(sPreviousKeyword) Then
                        Call TransLateCommentsToImex(qComments, k + 1, k, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qSucces)

                    Else

                        Call processEclipseArgumentLine(sPreviousKeyword, sLineArray, nArg_M, qSucces)
                        If nArg_M > 0 Then
                            nArg = 3
                            Call upDateArguments(sLineArray, nArg_M, defaultData, nArg, keywordData, qSucces)

                            'read first region number and the multiplier
                            fRegNumber = CInt(keywordData(0))
                            ' The multiplier must parse as a number. A failed CInt or CDbl raises
                            ' an error that ends the routine through PROC_ERR.
                            fTM = CDbl(keywordData(1))

                            'Assume that the input grid where declared in the EDIT SECTION
                            n3 = NDIVIZ_G
                            ' When QDPORO_G is set, only the first half of the layers is scanned.
                            ' Integer conversion rounds half to even, so NDIVIZ_G = 7 gives 3.5,
                            ' which rounds to 4.
                            If QDPORO_G Then n3 = n3 / 2
                            ' The region grid is still allocated with all NDIVIZ_G layers. Only
                            ' the scan below is limited to n3.
                            Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0F, arrData, qSucces)

                            ' The region set picks which region keyword supplies the cell region
                            ' numbers compared against fRegNumber.
                            If keywordData(2) = "F" Then
                                sFullKeywrd = "FLUXNUM"
                                Call getKeywordArray(sFullKeywrd, "GLOBAL", 2, iSect, True, arrData, Is_Equiv, qSucces)
                                nRepeatPos = NTFREG_G
                            ElseIf keywordData(2) = "O" Then
                                sFullKeywrd = "OPERNUM"
                                Call getKeywordArray(sFullKeywrd, "GLOBAL", 2, iSect, True, arrData, Is_Equiv, qSucces)
                                nRepeatPos = NOPEREG_G
                            ElseIf keywordData(2) = "M" Then
                                sFullKeywrd = "MULTNUM"
                                Call getKeywordArray(sFullKeywrd, "GLOBAL", 2, iSect, True, arrData, Is_Equiv, qSucces)
                                nRepeatPos = NRMULT_G
                            End If

                            ' Without Is_Equiv, the line leaves the multiplier grid untouched.
                            If Is_Equiv Then
                                For i3 = 1 To n3
                                    For j = 1 To NDIVIY_G
                                        For i = 1 To NDIVIX_G
                                            ' Every cell whose region equals the line's region
                                            ' takes the multiplier. A later line naming the same
                                            ' region overwrites the earlier value, and cells in
                                            ' unnamed regions stay at 1.0.
                                            If fRegNumber = arrData(i - 1, j - 1, i3 - 1) Then
                                                ' The same before-or-after test as the allocation
                                                ' step picks the grid, so writes always go to the
                                                ' array that was sized above.
                                                If iPos < iSect Then
                                                    sArrMULTREGP(i - 1, j - 1, i3 - 1) = CSng(fTM)
                                                Else
                                                    sArrMULTREGP_E(i - 1, j - 1, i3 - 1) = CSng(fTM)
                                                End If
                                            End If
                                        Next
                                    Next
                                Next
                            End If
                        End If
                    End If
                End If
            Next k

        End If

        ' This line is reached only when every line was processed without a runtime error.
        qOK = True

PROC_EXIT:
            Exit Sub

' This reports the error description with the routine name and ends with qOK False.
PROC_ERR:
        sScreenMessage = "DEBUG"
        sMessagetoUser = Err.Description & " in " & "ECLipse2Imex" & " - " & "TransLateEclipseKeyMULTREGP"
        Call DataImporterDebug(sScreenMessage, sMessagetoUser, qOK)
        Resume PROC_EXIT
    End Sub
    ''' <summary>
    ''' Builds running totals with a leading zero, so the result is one element longer than the
    ''' input. For example, {2, 3, 5} gives {0, 2, 5, 10}.
    ''' </summary>
    Private Function getIntCumTot(ByRef iToTot() As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo PROC_ERR
        ' VB upper bounds are inclusive, so an input of length n gives n + 1 slots. An empty input
        ' gives the single element {0}.
        Dim iCumTot(iToTot.Length) As Integer

        iCumTot(0) = 0
        ' Each slot holds the sum of all inputs before that index, so a segment from a to b sums
        ' to iCumTot(b) - iCumTot(a).
        For n = 1 To iToTot.Length
            iCumTot(n) = iToTot(n - 1) + iCumTot(n - 1)
        Next
        ' The return value is set only after the loop ends. If an error such as overflow occurs,
        ' nothing is returned and qOK stays False.
        getIntCumTot = iCumTot
        qOK = True
PROC_EXIT:
        Exit Function

' Errors are logged with the function name, and control returns through PROC_EXIT.
PROC_ERR:
        sScreenMessage = "DEBUG"
        sMessagetoUser = Err.Description & " in " & "ECLipse2Imex" & " - " & "getIntCumTot"
        Call DataImporterDebug(sScreenMessage, sMessagetoUser, qOK)
        Resume PROC_EXIT
    End Function

End Module
