''' <summary>
''' Records grid-modification operations parsed from Eclipse input lines into the shared table
''' vModify_AG, one row per operation, and keeps a list of array keywords in zKWords_AG.
''' InitKwordsArrays resets both tables and their counters nModify_G and nKWords_G, which the other
''' routines use to index them. recordEclipseModify walks a keyword's lines, turns each argument
''' line into a row and hands box parsing to recordBoxLimits, which writes the limit columns of the
''' newest row; recordEclipseByArray adds a single "GET" row built from the current box globals.
''' Callers test CheckZKwords before RedimzKword so a keyword is listed once, and every Sub traps
''' errors, logs them through DataImporterDebug and leaves its qOK flag False.
''' </summary>
Module CommonRecording
    ''' <summary>
    ''' Appends one "GET" row for zKey: column 9 holds the end position from
    ''' getEclipseKeywordPosition and columns 3-8 the current iboxXL_G..iboxZU_G limits rather than
    ''' limits parsed from arguments. The same qTrans flag is passed as the status argument of each
    ''' helper, so each call overwrites it.
    ''' </summary>
    Public Sub recordEclipseByArray(ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, _
                                        ByRef iSect As Integer, ByRef qOK As Boolean)
        Dim iEnd As Integer
        Dim qTrans As Boolean
    qOK = False

    On Error GoTo Err_Handler 
 
    Call getEclipseKeywordPosition(iPos, iEnd, qTrans)
    ' Count first, then grow, so that index nModify_G - 1 exists before any column is written.
    nModify_G = nModify_G + 1
    Call RedimzModify(nModify_G, qTrans)
    vModify_AG(0, nModify_G - 1) = zKey
    vModify_AG(1, nModify_G - 1) = zKey
    vModify_AG(2, nModify_G - 1) = "GET"
    vModify_AG(3, nModify_G - 1) = iboxXL_G
    vModify_AG(4, nModify_G - 1) = iboxXU_G
    vModify_AG(5, nModify_G - 1) = iboxYL_G
    vModify_AG(6, nModify_G - 1) = iboxYU_G
    vModify_AG(7, nModify_G - 1) = iboxZL_G
    vModify_AG(8, nModify_G - 1) = iboxZU_G
    vModify_AG(9, nModify_G - 1) = iEnd
    vModify_AG(11, nModify_G - 1) = iPos
    vModify_AG(12, nModify_G - 1) = zGrid
    vModify_AG(14, nModify_G - 1) = iSect
  
                ' The key is registered only once; CheckZKwords ignores case, so "poro" is not
                ' added when "PORO" is present.
                If Not CheckZKwords(vModify_AG(0, nModify_G - 1)) Then Call RedimzKword(vModify_AG(0, nModify_G - 1), _
                                                                                            zKWords_AG, nKWords_G, qTrans)
   
    qOK = True

Exit_Procedure:
        Exit Sub

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseByArray", qTrans)
        Resume Exit_Procedure
    End Sub

    ''' <summary>
    ''' Appends zEclipse without a duplicate check, so callers test CheckZKwords first.
    ''' </summary>
    Public Sub RedimzKword(ByVal zEclipse As String, ByRef zKWords() As String, ByRef nKWords As Integer, _
        ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err_Handler

        nKWords = nKWords + 1
        ' Grows by exactly one slot when full. After InitKwordsArrays (one slot, count 0) the
        ' first add fits index 0 with no ReDim; the second makes the count 2, and UBound 0 + 1 <
        ' 2, so the array becomes two slots.
        If UBound(zKWords) + 1 < nKWords Then
            ReDim Preserve zKWords(nKWords - 1)
        End If
        zKWords(nKWords - 1) = zEclipse
     
        qOK = True

Exit_Procedure:
        Exit Sub

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in reDimzKword", False)
        Resume Exit_Procedure
    End Sub

    ''' <summary>
    ''' Turns each data line of the keyword at iPos into one vModify_AG row, with the operation name
    ''' zEclipse in column 2 and the line number in column 9.
    ''' </summary>
    Public Sub recordEclipseModify(ByRef zEclipse As String, ByRef iPos As Integer, ByRef zGrid As String, _
                                        ByRef iSect As Integer, ByRef qOK As Boolean)
        Dim zLine As String = ""
        Dim iFirst As Integer, iLast As Integer, iLine As Integer, iArgs As Integer, iStart As Integer
        Dim iEnd As Integer, iType As Integer, iSkip As Integer, iModify As Integer, zEnd As String
        Dim qTrans As Boolean, qPass As Boolean, qCont As Boolean, qMult As Boolean, qSet As Boolean
        Dim zArgs(0) As String
        qOK = False

        On Error GoTo Err_Handler

        ' iFirst..iLast are 1-based line numbers into zEclipse_AG, hence the iLine - 1 index; when
        ' iStart is not positive nothing is recorded but qOK still ends True.
        Call getEclipseKeywordLimits(iPos, iSkip, iFirst, iLast, iStart, qTrans)
        If iStart > 0 Then
            Call setOperationBox(qTrans)
            Call checkLoad2DVariantArray(vModify_AG, nModify_G + iStart, 100, mModify_G, qTrans)
            For iLine = iFirst To iLast
                zLine = zEclipse_AG(iLine - 1).Trim
                If String.IsNullOrEmpty(zLine) Then GoTo End_Line
                ' A line starting with "/" ends the keyword's data; it, blank lines and comment
                ' lines are only flagged as translated.
                If zLine.Substring(0, 1) = "/" Then GoTo End_Line
                If checkIfCommentLine(zLine) Then GoTo End_Line
                ' Any runtime error on a line jumps to Err_Handler and abandons the remaining
                ' lines, leaving qOK False.
                Call processEclipseArgumentLine(zLine, zArgs, iArgs, qTrans)
                    qCont = True
                    qPass = True


                    ' For transmissibility targets, MULTIPLY and MULTIREG rename them to MULTX,
                    ' MULTY or MULTZ, EQUALS keeps them, and any other operation drops the line,
                    ' which is still flagged below.
                    If zArgs(0) = "TRANX" Then
                        If zEclipse = "MULTIPLY" Or zEclipse = "MULTIREG" Then
                            zArgs(0) = "MULTX"
                        ElseIf zEclipse = "EQUALS" Then
                            qPass = True
                        Else
                            qPass = False
                        End If
                    ElseIf zArgs(0) = "TRANY" Then
                        If zEclipse = "MULTIPLY" Or zEclipse = "MULTIREG" Then
                            zArgs(0) = "MULTY"
                        ElseIf zEclipse = "EQUALS" Then
                            qPass = True
                        Else
                            qPass = False
                        End If
                    ElseIf zArgs(0) = "TRANZ" Then
                        If zEclipse = "MULTIPLY" Or zEclipse = "MULTIREG" Then
                            zArgs(0) = "MULTZ"
                        ElseIf zEclipse = "EQUALS" Then
                            qPass = True
                        Else
                            qPass = False
                        End If
                    End If

                    ' qCont is always True here, so a row is added whenever the line passed and
                    ' produced at least one argument.
                    If qCont And qPass And iArgs > 0 Then
                        nModify_G = nModify_G + 1
                        Call RedimzModify(nModify_G, qTrans)
                        vModify_AG(0, nModify_G - 1) = zArgs(0)
                        ' Column 1 holds the second argument, or repeats the first for COPYBOX;
                        ' with a single argument it is left unset.
                        If iArgs > 1 Then ' Copy box and merge box
                            If zEclipse = "COPYBOX" Then vModify_AG(1, nModify_G - 1) = zArgs(0) Else _
                                vModify_AG(1, nModify_G - 1) = zArgs(1)
                        End If
                        vModify_AG(2, nModify_G - 1) = zEclipse
                        ' recordBoxLimits writes columns 3-8 and, depending on the argument count,
                        ' 10 and 15-21 of this same row, so it must run after the row exists.
                        Call recordBoxLimits(zArgs, iArgs, nModify_G, qTrans)
                        vModify_AG(9, nModify_G - 1) = iLine
                        vModify_AG(11, nModify_G - 1) = iPos
                        vModify_AG(12, nModify_G - 1) = zGrid
                        vModify_AG(14, nModify_G - 1) = iSect
                        ' For COPY and COPYREG the array in column 1 is registered, for other
                        ' operations the one in column 0; the line number is negated when passed
                        ' to SetArrayKeywordFlags.
                        If zEclipse = "COPY" Or zEclipse = "COPYREG" Then
                            If Not CheckZKwords(vModify_AG(1, nModify_G - 1)) Then
                                Call RedimzKword(vModify_AG(1, nModify_G - 1), zKWords_AG, nKWords_G, qTrans)
                                Call SetArrayKeywordFlags(vModify_AG(1, nModify_G - 1), iLine * -1, zGrid, _
                                                                        qSet, qTrans)
                            End If
                        Else
                            If Not CheckZKwords(vModify_AG(0, nModify_G - 1)) Then
                                Call RedimzKword(vModify_AG(0, nModify_G - 1), zKWords_AG, nKWords_G, qTrans)
                                Call SetArrayKeywordFlags(vModify_AG(0, nModify_G - 1), iLine * -1, zGrid, _
                                                                        qSet, qTrans)
                            End If
                        End If
                    End If
' Every line in the range, including skipped ones, reaches this label and is flagged.
End_Line:
            Call FlagLineAsTransLated(iLine, iEnd, qTrans)
            Next iLine
        End If

        qOK = True

Exit_Procedure:
        Exit Sub

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseModify", qTrans)
        Resume Exit_Procedure
    End Sub

    ''' <summary>
    ''' Case-insensitive linear search over the first nKWords_G names; null or empty input and empty
    ''' slots never match, and an error yields False.
    ''' </summary>
    Public Function CheckZKwords(ByRef zEclipse As String) As Boolean
        On Error GoTo Err_Handler
        Dim iKwords As Integer
        Dim qOK As Boolean = False

        If Not String.IsNullOrEmpty(zEclipse) Then
            For iKwords = 1 To nKWords_G
                If Not String.IsNullOrEmpty(zKWords_AG(iKwords - 1)) Then
                    If zKWords_AG(iKwords - 1).ToUpper = zEclipse.ToUpper Then
                        qOK = True
                        Exit For
                    End If
                End If
            Next iKwords
        End If

      CheckZKwords = qOK

Exit_Procedure:
        Exit Function

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in CommonRecording - checkZKwords", False)
        Resume Exit_Procedure
    End Function

    ' This resets the size of the grid vModify_AG
    Public Sub RedimzModify(ByRef iNewSize As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err_Handler

        ' Only grows, to exactly iNewSize; a smaller size leaves the table alone. ReDim Preserve
        ' can change only the last dimension, so rows are the second index and the 22 columns
        ' (0-21) stay fixed.
        If mModify_G < iNewSize Then
            mModify_G = iNewSize
            ReDim Preserve vModify_AG(21, mModify_G - 1)
        End If

        qOK = True

Exit_Procedure:
        Exit Sub

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in CommonRecording - RedimzModify", False)
        Resume Exit_Procedure

    End Sub

    ''' <summary>
    ''' Counts go to zero while capacity mModify_G is 100, so RedimzModify does not grow vModify_AG
    ''' until row 101; the keyword array gets one slot and the box table iBoxes_AG seven columns.
    ''' </summary>
    Public Sub InitKwordsArrays(ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err_Handler

        nModify_G = 0
        mModify_G = 100
        ReDim vModify_AG(21, mModify_G - 1)
        ReDim zKWords_AG(0)
        nKWords_G = 0
        ReDim iBoxes_AG(6, 0)
        nBoxes_G = 0

        qOK = True

Exit_Procedure:
        Exit Sub

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in CommonRecording - InitKwordsArrays", False)
        Resume Exit_Procedure
    End Sub

    ''' <summary>
    ''' Writes into row nModify_G - 1 of the global table. Limits come from the iOpbox globals,
    ''' which a line updates only where its tokens are numeric, so earlier values carry over into
    ''' columns 3-8.
    ''' </summary>
    Public Sub recordBoxLimits(ByRef zArgs() As String, ByRef nArgs As Integer, ByRef nModify As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo Err_Handler

        ' Four arguments: numeric tokens 2 and 3 are X limits; otherwise token 2 goes to column 10
        ' and token 3 to column 21, and a token 3 of "M" sets qMULTNUM_G.
        If nArgs = 4 Then
            If IsNumeric(zArgs(2)) And IsNumeric(zArgs(3)) Then
                iOpboxXL_G = zArgs(2)
                iOpboxXU_G = zArgs(3)
            Else
                If zArgs(3) = "M" Then qMULTNUM_G = True
                vModify_AG(21, nModify_G - 1) = zArgs(3)
                vModify_AG(10, nModify_G - 1) = zArgs(2)
            End If
        End If
        If nArgs > 4 Then
            If IsNumeric(zArgs(2)) And IsNumeric(zArgs(3)) Then
                iOpboxXL_G = zArgs(2)
                iOpboxXU_G = zArgs(3)
            End If
        End If

        ' Example with nArgs = 8 and tokens PORO, 0.2, 1, 10, 1, 5, 1, 3: the nArgs > 4 branch
        ' sets X to 1..10, this one Y to 1..5 and the next Z to 1..3.
        If nArgs >= 6 Then
            If IsNumeric(zArgs(4)) And IsNumeric(zArgs(5)) Then
                iOpboxYL_G = zArgs(4)
                iOpboxYU_G = zArgs(5)
            End If
        End If
        If nArgs >= 8 Then
            If IsNumeric(zArgs(6)) And IsNumeric(zArgs(7)) Then
                iOpboxZL_G = zArgs(6)
                iOpboxZU_G = zArgs(7)
            End If
        End If

        ' With at least 12 arguments, tokens 1-6 form one box replacing all six limits and tokens
        ' 7-12 a second box stored in columns 15-20; each set is taken only if all six tokens are
        ' numeric.
        If nArgs >= 12 Then
            If IsNumeric(zArgs(1)) And IsNumeric(zArgs(2)) And IsNumeric(zArgs(3)) And IsNumeric(zArgs(4)) And
            IsNumeric(zArgs(5)) And IsNumeric(zArgs(6)) Then
                iOpboxXL_G = zArgs(1)
                iOpboxXU_G = zArgs(2)
                iOpboxYL_G = zArgs(3)
                iOpboxYU_G = zArgs(4)
                iOpboxZL_G = zArgs(5)
                iOpboxZU_G = zArgs(6)
            End If
            If IsNumeric(zArgs(7)) And IsNumeric(zArgs(8)) And IsNumeric(zArgs(9)) And IsNumeric(zArgs(10)) And
                    IsNumeric(zArgs(11)) And IsNumeric(zArgs(12)) Then
                vModify_AG(15, nModify_G - 1) = zArgs(7)
                vModify_AG(16, nModify_G - 1) = zArgs(8)
                vModify_AG(17, nModify_G - 1) = zArgs(9)
                vModify_AG(18, nModify_G - 1) = zArgs(10)
                vModify_AG(19, nModify_G - 1) = zArgs(11)
                vModify_AG(20, nModify_G - 1) = zArgs(12)
            End If
        End If
        ' Three arguments: a numeric token 2 goes to column 10 only, leaving the limits unchanged.
        If nArgs = 3 Then
            If IsNumeric(zArgs(2)) Then vModify_AG(10, nModify_G - 1) = zArgs(2)
        End If
        ' Written on every call, so columns 3-8 hold the carried-over limits even when this line
        ' set none.
        vModify_AG(3, nModify_G - 1) = iOpboxXL_G.ToString
        vModify_AG(4, nModify_G - 1) = iOpboxXU_G.ToString
        vModify_AG(5, nModify_G - 1) = iOpboxYL_G.ToString
        vModify_AG(6, nModify_G - 1) = iOpboxYU_G.ToString
        vModify_AG(7, nModify_G - 1) = iOpboxZL_G.ToString
        vModify_AG(8, nModify_G - 1) = iOpboxZU_G.ToString

        qOK = True

Exit_Procedure:
        Exit Sub

Err_Handler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in CommonRecording - recordBoxLimits", False)
        Resume Exit_Procedure


    End Sub
End Module
