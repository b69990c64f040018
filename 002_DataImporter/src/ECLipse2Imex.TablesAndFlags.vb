' Formats string tables into fixed-width lines appended to one of seven IMEX section buffers,
' merges keyword arguments with defaults, and records which input lines and keywords have been
' translated. TransLateTable picks the section arrays, and TransLateTableToImex pads every column
' to its widest cell and wraps rows at 500 characters. The AQUCT and AQUFETP translators scan a
' keyword's data lines in the shared zEclipse_AG buffer. Each picks the record whose first item
' equals the requested aquifer, converts its items, and emits aquifer lines into the grid section
' through TransLateTokenToImex. The Flag routines set per-line flags in qEclipse_AG and
' per-keyword flags in qKeyWords_AG, and bump the translated counters only when a flag changes
' from False to True. Every routine sets qOK False first, so an error caught by its handler is
' logged and returns False.
Option Explicit On

Imports System.Threading.Thread
Imports System.IO
Imports fromLibs

Partial Module ECLipse2Imex
    '
    ' Horizontal table processing
    '
    Public Sub TransLateTable(ByRef zTable As String(,), ByRef nRows As Integer, ByRef nCols As Integer, ByRef IMEXSect As Integer, ByRef qOK As Boolean)
        ' qDebug receives the success flag of TransLateTableToImex, so the caller's qOK mirrors
        ' whether the table write finished.
        Dim qDebug As Boolean
        qOK = False
        On Error GoTo Err_Section
        ' Translate table to IMEX format
        If IMEXSect = 1 Then
            ' I/O
            TransLateTableToImex(zTable, nRows, nCols, zImexIO_AG, nImexIO_G, mImexIO_G, qDebug)
        ElseIf IMEXSect = 2 Then
            ' Grid section
            TransLateTableToImex(zTable, nRows, nCols, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qDebug)
        ElseIf IMEXSect = 3 Then
            ' Reservoir description
            TransLateTableToImex(zTable, nRows, nCols, zImexModel_AG, nImexModel_G, mImexModel_G, qDebug)
        ElseIf IMEXSect = 4 Then
            ' Rock-fluid section
            TransLateTableToImex(zTable, nRows, nCols, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, qDebug)
        ElseIf IMEXSect = 5 Then
            ' Initial conditions section
            TransLateTableToImex(zTable, nRows, nCols, zImexInitial_AG, nImexInitial_G, mImexInitial_G, qDebug)
        ElseIf IMEXSect = 6 Then
            ' Numeric section
            TransLateTableToImex(zTable, nRows, nCols, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, qDebug)
        ElseIf IMEXSect = 7 Then
            ' Run section
            TransLateTableToImex(zTable, nRows, nCols, zImexRun_AG, nImexRun_G, mImexRun_G, qDebug)
        End If
        ' A section number outside 1 to 7 writes nothing yet still reports success; for 1 to 7 the
        ' result is the inner call's outcome.
        qOK = qDebug Or IMEXSect < 1 Or IMEXSect > 7
Exit Sub
        '
Err_Section:
        ' Control then leaves with qOK still False.
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateTable", qDebug)
        Resume Exit_Section
Exit_Section:
    End Sub

    ''' <summary>
    ''' zTable is indexed (column, row) and is zero-based. Rows are appended to zSect after its
    ''' current nSect lines, and nSect ends as the new line count, with mSect handed to
    ''' checkLoadStringArray alongside it.
    ''' </summary>
    Public Sub TransLateTableToImex(ByRef zTable As String(,), ByRef nRows As Integer, ByRef nCols As Integer, ByRef zSect As String(), ByRef nSect As Integer, ByRef mSect As Integer, ByRef qOK As Boolean)
        Dim qDebug As Boolean
        qOK = False
        On Error GoTo Err_Section
        Dim zValue As String = ""
        Dim zStr As String = ""
        Dim nStr As Integer
        '
        ' Done. Establish individual column widths
        '
        Dim jColWid As Integer() = New Integer(0) {}
        Dim zColfmt As String() = New String(0) {}
        ' A working copy in the same (column, row) layout. Widths and output values are read from
        ' it, while the asterisk test below reads zTable directly.
        Dim zTableTemp As String(,) = New String(nCols - 1, nRows - 1) {}
        For jRows As Integer = 1 To nRows
            For jCols As Integer = 1 To nCols
                zTableTemp(jCols - 1, jRows - 1) = zTable(jCols - 1, jRows - 1)
            Next
        Next
        '
        checkLoadStringArray(zSect, nSect + nRows, 100, mSect, qDebug)
        '
        '
        ReDim jColWid(0 To nCols - 1)
        For jCols As Integer = 1 To nCols
            ' Width starts at 4 and grows to the longest cell. Cells "1" and "12345" give a width
            ' of 5, while cells "1" and "2" keep 4.
            jColWid(jCols - 1) = 4
        Next
        '
        For jRows As Integer = 1 To nRows
            For jCols As Integer = 1 To nCols
                If String.IsNullOrEmpty(zTableTemp(jCols - 1, jRows - 1)) Then
                    nStr = 0
                Else
                    nStr = zTableTemp(jCols - 1, jRows - 1).Length
                End If
                If nStr > jColWid(jCols - 1) Then
                    jColWid(jCols - 1) = nStr
                End If
            Next
        Next
        '
        ReDim zColfmt(0 To nCols - 1)
        For jCols As Integer = 1 To nCols
            ' A blank template of the column's width, handed to upDateTableRow with every value of
            ' that column.
            zColfmt(jCols - 1) = New String(" "c, jColWid(jCols - 1))
        Next
        '
        '  Done. Write the table
        '
        Dim qAsterisk As Boolean()
        ReDim qAsterisk(0 To nCols - 1)
        For jCols As Integer = 1 To nCols
            qAsterisk(jCols - 1) = False
            ' A column counts as defaulted when its first or last row holds exactly "*",
            ' untrimmed. In such a column every "*" becomes 0; elsewhere it becomes *INT. So
            ' {"*","3","*"} gives 0, 3, 0, and {"1","*","2"} gives 1, *INT, 2.
            If (zTable(jCols - 1, 0) = "*" Or zTable(jCols - 1, nRows - 1) = "*") Then
                qAsterisk(jCols - 1) = True
            End If
        Next
        '
        For jRows As Integer = 1 To nRows
            '
            zStr = ""
            For jCols As Integer = 1 To nCols
                '
                If Not String.IsNullOrEmpty(zTableTemp(jCols - 1, jRows - 1)) Then
                    zValue = zTableTemp(jCols - 1, jRows - 1).Trim
                Else
                    zValue = ""
                End If
                ' Empty or all-blank cells are written as 0.
                If String.IsNullOrEmpty(zValue) Then
                    zValue = CStr(0)
                ElseIf zValue = "*" Then
                    If qAsterisk(jCols - 1) Then
                        zValue = "0"
                    Else
                        zValue = "*INT"
                    End If
                End If
                '
                If String.IsNullOrEmpty(zStr) Then
                    nStr = 0
                Else
                    nStr = zStr.Length
                End If
                ' If adding this column could push the line past 500 characters, the partial line
                ' is stored as its own zSect entry and the row continues on a fresh line. For
                ' example, a length of 498 plus a width of 4 gives 502, so the line is flushed
                ' first.
                If nStr + jColWid(jCols - 1) > 500 Then
                    nSect = nSect + 1
                    checkLoadStringArray(zSect, nSect, 100, mSect, qDebug)
                    zSect(nSect - 1) = zStr
                    zStr = ""
                End If
                '
                upDateTableRow(zValue, zColfmt(jCols - 1), zStr, qDebug)
                '
            Next
            '
            '
            nSect = nSect + 1
            checkLoadStringArray(zSect, nSect, 100, mSect, qDebug)
            zSect(nSect - 1) = zStr
            '
        Next
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateTableToImex", qDebug)
        Resume Exit_Section
Exit_Section:
    End Sub


    ''' <summary>
    ''' Builds zArgs with exactly nDefault items, taking each Eclipse item unless it is "*" or
    ''' absent. For example, zEcl {"10","*"} with defaults {"1","2","3"} gives {"10","2","3"}.
    ''' </summary>
    Public Sub upDateArguments(ByRef zEcl As String(), ByRef nEcl As Integer, ByRef zDefault As String(), ByRef nDefault As Integer, ByRef zArgs As String(), ByRef qOK As Boolean)
        Dim qDebug As Boolean
        qOK = False
        On Error GoTo Err_Section
        '
        ReDim zArgs(0 To nDefault - 1)
        '
        '
        ' Update provided arguments in eclipse file
        '
        For j As Integer = 1 To nDefault
            ' Positions past nEcl take the default, and Eclipse items past nDefault are ignored.
            If j <= nEcl Then
                If zEcl(j - 1) <> "*" Then
                    zArgs(j - 1) = zEcl(j - 1)
                Else
                    zArgs(j - 1) = zDefault(j - 1)
                End If
            Else
                zArgs(j - 1) = zDefault(j - 1)
            End If
        Next
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in upDateArguments", qDebug)
        Resume Exit_Section
Exit_Section:
    End Sub

    ''' <summary>
    ''' iKeyPos is a 1-based line index into qEclipse_AG, and iPos a 1-based index into
    ''' qKeyWords_AG. A zero or negative value skips that part.
    ''' </summary>
    Public Sub FlagKeywordAsTransLated(ByRef iPos As Integer, ByRef iKeyPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qDebug As Boolean
        qOK = False
        On Error GoTo Err_Section
        '
        If iKeyPos > 0 Then
            ' Counting only on the False to True change keeps nTrans from double counting when
            ' several translators flag the same line.
            If qEclipse_AG(iKeyPos - 1) = False Then
                nTrans = nTrans + 1
                qEclipse_AG(iKeyPos - 1) = True
            End If
        End If
        '
        If iPos > 0 Then
            If qKeyWords_AG(iPos - 1) = False Then
                nTransKey = nTransKey + 1
                qKeyWords_AG(iPos - 1) = True
            End If
        End If
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - FlagKeywordAsTransLated", qDebug)
        Resume Exit_Section
Exit_Section:
    End Sub


    Public Sub FlagLineAsTransLated(ByRef iPos As Integer, ByRef nTrans As Integer, ByRef qOK As Boolean)

        Dim qDebug As Boolean
        qOK = False
        On Error GoTo Err_Section
        '
        If iPos > 0 Then
            If qEclipse_AG(iPos - 1) = False Then
                nTrans = nTrans + 1
                qEclipse_AG(iPos - 1) = True
            End If
        End If
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - FlagLineAsTransLated", qDebug)
        Resume Exit_Section
Exit_Section:
    End Sub


    ''' <summary>
    ''' The range is inclusive. iLow above iHigh flags nothing, and zero at either end skips the
    ''' whole range.
    ''' </summary>
    Public Sub FlagLinesAsTransLated(ByRef iLow As Integer, ByRef iHigh As Integer, ByRef nTrans As Integer, ByRef qOK As Boolean)

        Dim qDebug As Boolean
        qOK = False
        On Error GoTo Err_Section
        '
        If iLow > 0 And iHigh > 0 Then
            For j As Integer = iLow To iHigh
                If qEclipse_AG(j - 1) = False Then
                    nTrans = nTrans + 1
                    qEclipse_AG(j - 1) = True
                End If
            Next
        End If
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - FlagLinesAsTransLated", qDebug)
        Resume Exit_Section
Exit_Section:
    End Sub

    ''' <summary>
    ''' Finds the record for aquifer iAquifer among the keyword's data lines, writes Carter-Tracy
    ''' aquifer lines into the grid section, and then translates its influence table. It stops after
    ''' the first matching record.
    ''' </summary>
    Public Sub TransLateEclipseKeyAQUCT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef iAquifer As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Section
        '
        ' Translate keyword to IMEX format
        '
        Dim zLine As String = ""
        '
        Dim zArray As String() = New String(0) {}
        Dim zIMEX_Arg As String = ""
        Dim zValue As String = ""
        Dim zBetween As String = ""
        Dim qFound As Boolean
        Dim nEclArg As Integer
        Dim iTok As Integer
        Dim iVal As Integer
        Dim j As Integer
        Dim jLast As Integer
        Dim kKey As Integer
        Dim jEnd As Integer
        Dim jStart As Integer
        Dim rValue As Single
        Dim rCWBase As Single
        Dim rWETheta As Single
        Dim nSize As Integer
        Dim nAquTab As Integer
        Dim qC As Boolean
        '
        '
        Dim qFirst As Integer
        Dim rPorosity As Single
        Dim dtD As Double
        '
        Call getEclipseKeywordLimits(iPos, jStart, jEnd, jLast, nEclArg, qFound)
        '
        If nEclArg <= 0 Then
            GoTo exitPoint
        End If
        '
        zIMEX_Arg = ""
        zValue = ""
        iVal = 0
        '
        For j = jEnd To jLast
            zLine = zEclipse_AG(j - 1)
            If zLine = "/" Then
                GoTo nextSearch
            End If
            '
            qC = checkIfCommentLine(zLine)
            If qC Then
                ' Comment lines are copied into the grid section as they are met.
                Call TransLateCommentsToImex(qComments, j + 1, j, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qFound)

                GoTo nextSearch
            End If

            processEclipseArgumentLine(zLine, zArray, nSize, qFound)
            '
            '
            iTok = 1
            nAquTab = 1
            rValue = 0
            Dim iFlag As Integer = 1
            '
            If nSize >= 1 Then iTok = zArray(0)
            If iTok = iAquifer Then

                If nSize >= 2 Then
                    If zArray(1) <> "*" Then
                        rPorosity = zArray(1)
                    End If
                End If

                If nSize >= 3 Then
                    If zArray(2) <> "*" Then
                        rValue = zArray(2)
                        ' Pressure is converted for zUnits_G. It stays 0 when item 3 is defaulted,
                        ' and that zero keeps the warning below from firing on pressure.
                        rValue = convertValue("PRES", "", zUnits_G, rValue)
                    End If
                End If

                If nSize >= 6 Then
                    If zArray(5) <> "*" Then
                        rCWBase = zArray(5)
                        rCWBase = convertValue("COMPRESSIBILITY", "", zUnits_G, rCWBase)

                    End If
                End If

                If nSize >= 9 Then
                    ' The angle item is read without a "*" check.
                    rWEtheta = zArray(8)
                End If

                If nSize >= 10 Then
                    If zArray(9) <> "*" Then
                        iFlag = zArray(9)
                    End If
                End If

                If nSize >= 11 Then
                    If zArray(10) <> "*" Then
                        nAquTab = zArray(10)
                    End If
                End If
                '
                'Check flag for configuration and write a warning if unsupported


                If iFlag > 1 Or rValue > 0 Then
                    Call InsertWarning(1, 2, qFound)
                End If
                '
                'Flag item-2 to end as trans lated
                '
                Call FlagKeywordAsTransLated(iPos, jStart, nTrans, nTransKey, qFound)
                '
                zIMEX_Arg = "*AQMETHOD *CARTER-TRACY"
                zValue = ""
                iVal = 0
                'write *AQMETHOD *CART
                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                '
                zIMEX_Arg = "*AQPROP"
                zValue = ""
                iVal = 0
                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                '
                zIMEX_Arg = zArray(7)
                zIMEX_Arg = zIMEX_Arg & " " & zArray(4)
                zIMEX_Arg = zIMEX_Arg & " " & zArray(3)
                zIMEX_Arg = zIMEX_Arg & " " & zArray(6)
                ' The angle becomes a fraction of a full circle: 360 gives 1 and 90 gives 0.25.
                zIMEX_Arg = zIMEX_Arg & " " & (rWEtheta / 360.0F).ToString()

                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                'write *AQPINIT P if not default
                If zArray(2) <> "*" Then
                    zIMEX_Arg = "*AQPINIT " & rValue.ToString()
                    If zArray(1) <> "*" Then
                        zIMEX_Arg = zIMEX_Arg & " " & rPorosity.ToString()
                    End If
                    zValue = ""
                    iVal = 0
                    Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                End If
                'write *AQCOMP CW
                zIMEX_Arg = "*AQCOMP"
                zValue = ""
                iVal = 0
                ' AQCOMP is always written, and a defaulted item 6 yields 0.
                zIMEX_Arg = zIMEX_Arg & " " & rCWBase.ToString()
                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)

                If AQUIFERUW IsNot Nothing Then
                    zIMEX_Arg = "*AQVISC"
                    zValue = ""
                    iVal = 0
                    ' iFlag is a 1-based index into AQUIFERUW, so flag 2 reads its second entry.
                    dtD = CDbl(AQUIFERUW(iFlag - 1))
                    zIMEX_Arg = zIMEX_Arg & " " & dtD.ToString()
                    Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                End If

                '
                ' Flag line as trans lated
                '
                Call FlagLineAsTransLated(j, nTrans, qFound)
                '
                ' check to see if table is defined
                '
                If nAquTab > 1 Then
                    Call TransLateEclipsekeyAQUTAB(qComments, nAquTab, nTrans, nTransKey, qFound)
                Else
                    Call TransalteDefaultInfluenceTable(qComments, nAquTab, nTrans, nTransKey, qFound)
                End If
                '
                ' Done with this keyword, exit the j do loop
                GoTo exitPoint
            End If
nextSearch:
        Next
exitPoint:
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAQUCT", qFound)
        Resume Exit_Section
Exit_Section:
    End Sub

    ''' <summary>
    ''' Writes Fetkovich aquifer lines into the grid section for records matching iAquifer. Unlike
    ''' AQUCT, the loop continues after a match, so every matching record in the keyword is written.
    ''' </summary>
    Public Sub TransLateEclipseKeyAQUFETP(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef iAquifer As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Section
        '
        ' Translate keyword to IMEX format
        '
        Dim zLine As String = ""
        '
        Dim zArray As String() = New String(0) {}
        Dim zIMEX_Arg As String = ""
        Dim qFound As Boolean
        Dim nEclArg As Integer
        Dim iTok As Integer
        Dim iVal As Integer
        Dim j As Integer
        Dim jLast As Integer
        Dim kKey As Integer
        Dim jEnd As Integer
        Dim jStart As Integer
        ' These values, together with rPorosity, are declared outside the loop and are not reset
        ' per record. A defaulted item therefore keeps the value from an earlier matching record,
        ' or 0 if there is none.
        Dim rInitial As Single
        Dim rJ As Single
        Dim rCW As Single
        Dim rWE As Single
        Dim nSize As Integer
        Dim qC As Boolean
        '
        Dim qFirst As Integer
        Dim rPorosity As Single
        Dim dtD As Double
        '
        Dim zValue As String = ""
        Dim zBetween As String = ""
        '
        Call getEclipseKeywordLimits(iPos, jStart, jEnd, jLast, nEclArg, qFound)

        If nEclArg <= 0 Then
            GoTo exitPoint
        End If
        '
        For j = jEnd To jLast
            zLine = zEclipse_AG(j - 1)
            If zLine = "/" Then
                GoTo nextSearch
            End If
            '
            qC = checkIfCommentLine(zLine)
            If qC Then
                ' This call passes positions based on the keyword line jStart, not on the current
                ' line j.
                Call TransLateCommentsToImex(qComments, jStart + 1, jStart, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qFound)

                GoTo nextSearch
            End If

            processEclipseArgumentLine(zLine, zArray, nSize, qFound)
            '
            '
            iTok = 1
            rInitial = 0
            Dim iFlag As Integer = 1
            '

            If nSize >= 1 Then iTok = zArray(0)
            If iTok = iAquifer Then

                If nSize >= 2 Then

                    If zArray(1) <> "*" Then
                        rPorosity = zArray(1)
                    End If
                End If

                If nSize >= 3 Then
                    If zArray(2) <> "*" Then
                        rInitial = zArray(2)
                        rInitial = convertValue("PRES", "", zUnits_G, rInitial)
                    End If
                End If

                If nSize >= 4 Then
                    If zArray(3) <> "*" Then
                        rJ = zArray(3)
                        'fix units
                        If zUnits_G = "FIELD" Then
                            ' In FIELD units the item is scaled, so 2 becomes 11.229166; other
                            ' unit systems keep it unchanged.
                            rJ = 5.614583 * rJ
                        End If

                    End If
                End If

                If nSize >= 5 Then
                    If zArray(4) <> "*" Then
                        rCW = zArray(4)
                        rCW = convertValue("COMPRESSIBILITY", "", zUnits_G, rCW)

                    End If
                End If

                If nSize >= 6 Then
                    If zArray(5) <> "*" Then
                        rWE = zArray(5)
                        rWE = convertValue("AQPI", "", zUnits_G, rWE)
                    End If
                End If

                If nSize >= 7 Then
                    If zArray(6) <> "*" Then
                        iFlag = zArray(6)
                    End If
                End If

                '
                'Flag item-2 to end as trans lated
                '

                Call FlagKeywordAsTransLated(iPos, jStart, nTrans, nTransKey, qFound)
                ' Both the keyword and this line are flagged before any output is written.
                Call FlagLineAsTransLated(j, nTrans, qFound)
                '
                zIMEX_Arg = "*AQMETHOD *FETKOVICH"
                zValue = ""
                iVal = 0
                'write *AQMETHOD *FETKOVICH
                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                'write *AQPINIT P if not default
                If zArray(2) <> "*" Then
                    ' The pressure is always followed by porosity here, even when item 2 was
                    ' defaulted.
                    zIMEX_Arg = "*AQPINIT " & rInitial.ToString() & " " & rPorosity.ToString()

                    zValue = ""
                    iVal = 0
                    Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                End If
                If AQUIFERUW IsNot Nothing Then
                    zIMEX_Arg = "*AQVISC"
                    zValue = ""
                    iVal = 0
                    dtD = CDbl(AQUIFERUW(iFlag - 1))
                    zIMEX_Arg = zIMEX_Arg & " " & dtD.ToString()
                    Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                End If
                'write *AQCOMP CW
                zIMEX_Arg = "*AQCOMP"
                zValue = ""
                iVal = 0

                zIMEX_Arg = zIMEX_Arg & " " & rCW.ToString()
                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
                ' The converted item 6 is written before the item 4 value.
                zIMEX_Arg = "*AQPROP-FET " & rWE.ToString() & " " & rJ.ToString()
                zValue = ""
                iVal = 0
                Call TransLateTokenToImex(0, 0, 0, zIMEX_Arg, zValue, iVal, zBetween, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qFirst, kKey, qFound)
            End If
nextSearch:
        Next
exitPoint:
        ' Also reached when no record matched, so success does not mean anything was written.
        qOK = True
Exit Sub
        '
Err_Section:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAQUFETP", qFound)
        Resume Exit_Section
Exit_Section:
    End Sub

End Module
