''' <summary>
''' Locates keyword data in the global line array zEclipse_AG, whose 1-based positions come from
''' iKeyWords_AG, and turns it into tables, numeric arrays and output lines. Table boundaries come
''' from getEclipseTablePosition, which either scans for "/" markers through checkEndofTable or
''' reads a 7-row pointer array (row 0 valid flag, 1 start line, 2 end line, 3 end-of-table line, 4
''' data flag, 6 base table) kept by setTablePointers and getTablePointers. Lines are split by
''' processEclipseArgumentLine into 2D string tables indexed (column, row). processEclipseTable,
''' checkTableLimits, addExtraRowTable and validateTable then fill, bound and rescale those tables,
''' and storeTableData writes them back as text lines with fresh pointers. Name and column mappings,
''' run-length compression of arrays and the search for uniform array regions make up the rest. Each
''' Sub clears qOK on entry, sends any trapped error text to DataImporterDebug and sets qOK only on
''' its success path.
''' </summary>
Module getEclipseData

    ''' <summary>
    ''' Copies every table of the keyword at iPos into zData, preceded by one header line holding
    ''' the keyword name, and rebuilds iTab with pointers into zData. A first pass over the tables
    ''' only counts lines, so that zData can be grown once. A second pass repeats the position
    ''' lookup, records the pointers and copies the lines. The table count comes from the second
    ''' dimension of iTabPos, so that array must already be sized even when qTable is False.
    ''' </summary>
    Public Sub extractTableData(ByRef iPos As Integer, ByRef iType As Integer, ByRef qTable As Boolean, ByRef iTabPos(,) As Integer, _
                                ByRef iTabHead As Integer, ByRef iTab(,) As Integer, ByRef zData() As String, ByRef qOK As Boolean)
        '
        ' This routine extracts table data from an Eclipse file
        Dim iTN As Integer
        Dim iLow As Integer
        Dim iEnd As Integer
        Dim i As Integer
        Dim ii As Integer
        Dim nT As Integer
        Dim nStart As Integer
        Dim n As Integer
        Dim l As Integer
        Dim iEOT As Integer
        Dim iTableLimit As Integer
        Dim iBaseTable As Integer
        Dim zDescription As String

        Dim qFlag As Boolean
        '
        qOK = False
        On Error GoTo ErrorHandler
        ' Upper bound plus one gives the number of table slots; for example, iTabPos dimensioned
        ' (6, 2) yields three tables.
        iTableLimit = UBound(iTabPos, 2) + 1
       'Determine total length of table data
        nT = 1
        ' nT starts at 1 to reserve the header line for the keyword name. Each table then adds its
        ' data lines, plus one more when its end-of-table line is separate. For two tables of
        ' three data lines, each with its own terminator line, nT ends at 1 + 4 + 4 = 9.
        For iTN = 1 To iTableLimit
            Call getEclipseTablePosition(iPos, iTN, iType, qTable, iTabPos, iLow, iEnd, iEOT, qFlag, iBaseTable, qFlag)
            nStart = iEnd - iLow + 1
            If iEOT <> iEnd Then
                nStart = nStart + 1
            End If
            nT = nT + nStart
        Next iTN
        '
        '
        ReDim iTab(6, iTableLimit - 1)
        ' iTab has just been reallocated empty, with one slot per table, for setTablePointers to
        ' fill below. A zData holding one element is treated as empty and replaced. Otherwise the
        ' new block is appended after the existing lines, so tables already stored in zData keep
        ' their positions.
        ii = UBound(zData) + 1
        If ii = 1 Then
            ReDim zData(nT - 1)
            ii = 0
        Else
            ReDim Preserve zData(ii + nT - 1)
        End If
        '
        '
        iTabHead = ii + 1
        ii = ii + nT
        ' iTabHead is the 1-based line of the header, which takes the keyword text at iPos from
        ' zKeyWords_AG. nT is reused as the 1-based position of the last line written, so the
        ' first table's data starts right after the header.
        nT = iTabHead
        zData(iTabHead - 1) = zKeyWords_AG(iPos - 1)

        For iTN = 1 To iTableLimit

            ' The position lookup is repeated with the same inputs as the counting pass, so both
            ' passes see identical ranges.
            Call getEclipseTablePosition(iPos, iTN, iType, qTable, iTabPos, iLow, iEnd, iEOT, qFlag, iBaseTable, qFlag)
            nStart = iEnd - iLow + 1
            i = nT + 1
            n = nT + nStart
            If iEOT <> iEnd Then
                l = nT + nStart + 1
            Else
                l = nT + nStart
            End If
            Call setTablePointers(i, n, l, True, False, 0, iTN, iTab, qFlag)
            '
            '
            ii = iLow - 1
            ' ii shifts source line numbers so that line iLow lands at 0-based index nT, which is
            ' 1-based position nT+1 in zData.
            For iBaseTable = iLow To iEnd
                zData(nT + iBaseTable - ii - 1) = zEclipse_AG(iBaseTable - 1)
            Next iBaseTable
            '
            If iEOT <> iEnd Then
                ' The terminator goes one slot past the data; the array is grown first if the
                ' counting pass left it short.
                If UBound(zData) < nT + nStart Then
                    ReDim Preserve zData(nT + nStart)
                End If
                zData(nT + nStart) = zEclipse_AG(iEOT - 1)
            End If
            nT = nT + nStart
        Next iTN
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - extractTableData", qFlag)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Builds a rectangular string table from the zEclipse_AG lines that pointer slot iTable of
    ''' iTabDef describes, and lets one record span several lines. On input nCols acts as a minimum;
    ''' it may be raised to the argument count of the first data line. nRows starts as the line
    ''' count and is cut to the number of records actually formed. When qExtend is set, a record
    ''' that completes on a line without a "/" makes the next record hold the text "Empty" in column
    ''' 1 and take its values from column 2 on.
    ''' </summary>
    Public Sub extractSingleTable(ByRef iTable As Integer, ByRef iTabDef(,) As Integer, ByRef qExtend As Boolean, _
                                 ByRef nCols As Integer, ByRef nRows As Integer, ByRef zTable(,) As String, ByRef qOK As Boolean)
        'This routine extracts a table from the *AG data
        Dim i As Integer
        Dim ii As Integer
        Dim jj As Integer
        Dim iLow As Integer
        Dim iEnd As Integer
        Dim nC As Integer
        Dim nL As Integer
        Dim qFlag As Boolean
        Dim qFirst As Boolean
        Dim iEOT As Integer
        Dim zLine As String = ""
        Dim zSplit() As String = New String(0) {}
        Dim nSplit As Integer
        Dim qFound As Integer
        Dim qNewLine As Boolean
        Dim iP As Integer
        Dim cPos As Integer
        Dim qReset As Boolean
        '
        qOK = False
        On Error GoTo ErrorHandler
        Call getTablePointers(iTable, iTabDef, iLow, iEnd, iEOT, False, qFlag, iP, qFlag)
        qFirst = True
        qReset = False
        '
        nRows = iEnd - iLow + 1
        ' Row capacity is one row per line, the most records the range can yield, since each
        ' record takes at least one line. cPos is the next 1-based column to fill in the current
        ' row, nC counts the values gathered for the current record, and nL counts the rows
        ' started so far.
        nC = 0
        qNewLine = True
        nL = 0
        cPos = 1
        jj = 1
        For i = iLow To iEnd
            zLine = zEclipse_AG(i - 1)
            If checkIfCommentLine(zLine) = False Then
                '
                iP = InStr(1, zLine, "/")
                ' Everything from the first "/" on is dropped. iP keeps that position so the
                ' qExtend logic below can tell whether the record was terminated on this line.
                If iP > 0 Then
                    If iP = 1 Then
                        zLine = ""
                    Else
                        zLine = zLine.Substring(0, iP - 1)
                    End If
                End If
                If String.IsNullOrEmpty(zLine) = False Then
                    Call processEclipseArgumentLine(zLine, zSplit, nSplit, qFlag)
                    ' The table is allocated on the first data line only, so its width is fixed
                    ' from then on and a wider later line cannot widen it.
                    If qFirst Then
                        If nCols < nSplit Then
                            nCols = nSplit
                        End If
                        ReDim zTable(nCols - 1, nRows - 1)
                        qFirst = False
                    End If
                    ' A new row is opened only once the previous record has reached nCols values,
                    ' so continuation lines keep filling the same row.
                    If qNewLine Then
                        nL = nL + 1
                        qNewLine = False
                        '
                        If qExtend And qReset Then
                            ' After an unterminated record, the next row is marked "Empty" in
                            ' column 1 and filling starts at column 2. With nCols 3, a two-value
                            ' line starts nC at 1 and so completes the row in columns 2 and 3. A
                            ' three-value line starts nC at 0, and its third value does not fit.
                            zTable(0, nL - 1) = "Empty"
                            If nSplit < nCols Then
                                nC = 1
                            Else
                                nC = 0
                            End If
                            cPos = 2
                            qReset = False
                        End If
                    End If
                    '
                    nC = nC + nSplit
                    ' jj is the last column this line reaches, capped at nCols so surplus values
                    ' are dropped. With nCols 3, the line '1 2' fills columns 1 and 2 and leaves
                    ' cPos at 3. A following '3 4' puts '3' in column 3, drops '4' and closes the
                    ' row.
                    jj = cPos + nSplit - 1
                    If jj > nCols Then
                        jj = nCols
                    End If
                    For ii = cPos To jj
                        zTable(ii - 1, nL - 1) = zSplit(ii - cPos)
                        '
                    Next ii
                    ' The record is complete when its value count reaches nCols; counting is by
                    ' values read, not by columns written.
                    If nC >= nCols Then
                        If qExtend And iP = 0 Then
                            qReset = True
                        End If
                        qNewLine = True
                        nC = 0
                        cPos = 1
                        jj = 1

                    Else
                        cPos = jj + 1
                    End If
                End If
            End If
        Next i
        '
        nRows = UBound(zTable, 2) + 1
        ' The final row count is cut to the rows actually started, while the table keeps its full
        ' width.
        If nL < nRows Then
            nRows = nL
            ReDim Preserve zTable(nCols - 1, nRows - 1)
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in extractSingleTable", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Reads one table, located by getEclipseTablePosition, from the lines of zData into zTable
    ''' indexed (column, row), and returns its line range. Given positive nRows and nCols, the table
    ''' starts at that size. Otherwise the width comes from the first data line and the row capacity
    ''' from the line count. A line with more values than the current width widens the whole table,
    ''' and a line with fewer values is placed in the rightmost columns.
    ''' </summary>
    Public Sub getEclipseTable(ByRef iPos As Integer, ByRef iTable As Integer, ByRef iType As Integer, ByRef qTable As Boolean, ByRef iTabPos(,) As Integer, _
                              ByRef zData() As String, ByRef nRows As Integer, ByRef nCols As Integer, ByRef zTable(,) As String, ByRef iTabLow As Integer, ByRef iTabEnd As Integer, _
                              ByRef iTabEOT As Integer, ByRef qFlag As Boolean, ByRef qOK As Boolean)
        '
        'This routine extracts a single table from the Eclipse data
        '
        Dim iBaseTable As Integer
        Dim zLine As String = ""
        Dim zArgs() As String = New String(0) {}
        Dim zComments As String = ""
        Dim nCount As Integer
        Dim i As Integer
        Dim ic As Integer
        Dim jp As Integer
        Dim ist As Integer
        Dim qFixed As Boolean
        Dim i1 As Integer
        Dim iL As Integer
        Dim zArr(,) As String
        Dim iLow As Integer
        Dim iEnd As Integer
        Dim iEOT As Integer
        Dim qOK1 As Boolean
        '
        qOK = False
        On Error GoTo ErrorHandler
        '
        Call getEclipseTablePosition(iPos, iTable, iType, qTable, iTabPos, iLow, iEnd, iEOT, qFlag, iBaseTable, qOK1)
        ' A zero start and end means the lookup found no range, so the routine leaves with no
        ' output and qOK False.
        If iLow = 0 And iEnd = 0 Then
            Exit Sub
        End If

        ' qFixed True here means the width is still open and will be set by the first data line.
        If nRows > 0 And nCols > 0 Then
            qFixed = False
            ReDim zTable(nCols - 1, nRows - 1)
        Else
            nRows = iEnd - iLow + 1
            qFixed = True
        End If
        nCount = 0
        '
        For i = iLow To iEnd
            zLine = zData(i - 1)
            If checkIfCommentLine(zLine) = False Then
                ' Text from the first "/" on is dropped before splitting. A line that starts with
                ' "/" is split as an empty string but still counts as a row.
                ist = InStr(1, zLine, "/")
                If ist > 0 Then
                    If ist = 1 Then
                        zComments = ""
                    Else
                        zComments = zLine.Substring(0, ist - 1)
                    End If
                Else
                    zComments = zLine
                End If
                Call processEclipseArgumentLine(zComments, zArgs, jp, qOK1)
                If qFixed Then
                    nCols = jp
                    ReDim zTable(nCols - 1, nRows - 1)
                    qFixed = False
                End If
                '
                nCount = nCount + 1
                If jp = nCols Then
                    For i1 = 1 To nCols
                        zTable(i1 - 1, nCount - 1) = zArgs(i1 - 1)
                    Next i1
                Else
                    ' A longer line widens the table. Existing cells are copied aside, the array
                    ' is reallocated at the new width and the cells are restored, so earlier rows
                    ' keep their values and gain empty trailing columns.
                    If jp > nCols Then
                        ReDim zArr(nCols - 1, nRows - 1)
                        For i1 = 1 To nCols
                            For iL = 1 To nRows
                                zArr(i1 - 1, iL - 1) = zTable(i1 - 1, iL - 1)
                            Next iL
                        Next i1
                        '
                        Dim nC As Integer
                        nC = nCols
                        nCols = jp
                        ReDim zTable(nCols - 1, nRows - 1)

                        For i1 = 1 To nC
                            For iL = 1 To nRows
                                zTable(i1 - 1, iL - 1) = zArr(i1 - 1, iL - 1)
                            Next iL
                        Next i1
                        For i1 = 1 To nCols
                            zTable(i1 - 1, nCount - 1) = zArgs(i1 - 1)
                        Next i1
                    Else
                        ' A shorter line is right-aligned. With nCols 4 and two values, ic is 3
                        ' and the values go to columns 3 and 4, leaving columns 1 and 2 of that
                        ' row unset.
                        ic = nCols - jp + 1
                        For i1 = ic To nCols
                            zTable(i1 - 1, nCount - 1) = zArgs(i1 - ic)
                        Next i1
                    End If
                End If
            End If
        Next i
        ' Rows are trimmed to the number of non-comment lines read; comment lines took capacity
        ' but produced no row.
        If nCount > 0 Then
            ReDim Preserve zTable(nCols - 1, nCount - 1)
            nRows = nCount
        End If
        iTabLow = iLow
        iTabEnd = iEnd
        iTabEOT = iEOT
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getEclipseTable", qOK1)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Reads one table from zData as getEclipseTable does, but takes the start and end lines
    ''' straight from rows 1 and 2 of iTabPos instead of calling getEclipseTablePosition. It also
    ''' does not widen the table for longer lines. It reads ranges recorded by setTablePointers,
    ''' such as those that storeTableData writes.
    ''' </summary>
    Public Sub getprocessedEclipseTable(ByRef iTable As Integer, ByRef iTabPos(,) As Integer, _
                            ByRef zData() As String, ByRef nRows As Integer, ByRef nCols As Integer, ByRef zTable(,) As String, ByRef iTabLow As Integer, ByRef iTabEnd As Integer, _
                            ByRef iTabEOT As Integer, ByRef qFlag As Boolean, ByRef qOK As Boolean)
        '
        'This routine extracts a single table from the Eclipse data
        '
        Dim iBaseTable As Integer
        Dim zLine As String = ""
        Dim zArgs() As String = New String(0) {}
        Dim zComments As String = ""
        Dim nCount As Integer
        Dim i As Integer
        Dim ic As Integer
        Dim jp As Integer
        Dim ist As Integer
        Dim qFixed As Boolean
        Dim i1 As Integer
        Dim iL As Integer
        Dim zArr(,) As String
        Dim iLow As Integer
        Dim iEnd As Integer
        Dim iEOT As Integer
        Dim qOK1 As Boolean
        '
        qOK = False
        On Error GoTo ErrorHandler
        '
        iLow = iTabPos(1, iTable - 1)
        ' iTable is 1-based and slot iTable-1 is read directly, so iTable must lie within the
        ' pointer array.
        iEnd = iTabPos(2, iTable - 1)
        '
        If nRows > 0 And nCols > 0 Then
            qFixed = False
            ReDim zTable(nCols - 1, nRows - 1)
        Else
            nRows = iEnd - iLow + 1
            qFixed = True
        End If
        nCount = 0
        '
        For i = iLow To iEnd
            zLine = zData(i - 1)
            If checkIfCommentLine(zLine) = False Then
                ist = InStr(1, zLine, "/")
                If ist > 0 Then
                    If ist = 1 Then
                        zComments = ""
                    Else
                        zComments = zLine.Substring(0, ist - 1)
                    End If
                Else
                    zComments = zLine
                End If
                Call processEclipseArgumentLine(zComments, zArgs, jp, qOK1)
                If qFixed Then
                    nCols = jp
                    ReDim zTable(nCols - 1, nRows - 1)
                    qFixed = False
                End If
                '
                nCount = nCount + 1
                If jp = nCols Then
                    For i1 = 1 To nCols
                        zTable(i1 - 1, nCount - 1) = zArgs(i1 - 1)
                    Next i1
                Else
                    ' A line with fewer values than nCols is right-aligned as in getEclipseTable;
                    ' for example, nCols 3 with one value writes column 3 only.
                    ic = nCols - jp + 1
                    For i1 = ic To nCols
                        zTable(i1 - 1, nCount - 1) = zArgs(i1 - ic)
                    Next i1
                End If
            End If
        Next i
        If nCount > 0 Then
            ReDim Preserve zTable(nCols - 1, nCount - 1)
            nRows = nCount
        End If
        iTabLow = iLow
        iTabEnd = iEnd
        iTabEOT = iEOT
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getprocessedEclipseTable", qOK1)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Turns a keyword index into line numbers in zEclipse_AG: iKeyPos is the keyword line, and
    ''' iLow to iHigh are the data lines that follow it. A keyword with no data lines returns its
    ''' own line as the range and reports nLines as 1. An iPos of 0 or less returns zeros
    ''' throughout.
    ''' </summary>
    Public Sub getEclipseKeywordLimits(ByRef iPos As Integer, ByRef iKeyPos As Integer, ByRef iLow As Integer, ByRef iHigh As _
                                       Integer, ByRef nLines As Integer, ByRef qOK As Boolean)
        '
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        If iPos > 0 Then
            iKeyPos = iKeyWords_AG(1, iPos - 1)
            '
            nLines = iKeyWords_AG(3, iPos - 1)
            If nLines > 0 Then
                iLow = iKeyPos + 1
                iHigh = iKeyPos + nLines
            Else
                iLow = iKeyPos
                iHigh = iKeyPos
                nLines = 1
            End If
        Else
            iKeyPos = 0
            iLow = 0
            iHigh = 0
            nLines = 0
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData -getEclipsekeywordLimits", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Finds the line range of the iTable-th table of a keyword. With qTable set it only reads the
    ''' stored pointers. Otherwise it scans the keyword's lines in zEclipse_AG, counts the
    ''' end-of-table markers that checkEndofTable finds, and returns the requested table's start
    ''' line, last data line and marker line. In the scan, a requested number below 1 counts as 1,
    ''' and qFlag is set True and iTableBase 0 when the scan finishes.
    ''' </summary>
    Public Sub getEclipseTablePosition(ByRef iPos As Integer, ByRef iTable As Integer, ByRef iType As Integer, ByRef qTable As Boolean, _
                                        ByRef iTabPos(,) As Integer, ByRef iStart As Integer, ByRef iEnd As Integer, ByRef iEOT As Integer, _
                                        ByRef qFlag As Boolean, ByRef iTableBase As Integer, ByRef qOK As Boolean)
        '
        Dim iC As Integer
        Dim is1 As Integer
        Dim im1 As Integer
        Dim ie1 As Integer
        Dim iHigh As Integer
        Dim iTN As Integer
        Dim iTry As Integer
        Dim qT As Boolean
        Dim qEOR As Boolean
        Dim qOK1 As Boolean
        Dim zLine As String = ""
        '
        qOK = False
        On Error GoTo ErrorHandler
        qT = False
        '
        iTN = iTable
        If iTN < 1 Then
            iTN = 1
        End If
        '
        If qTable Then
            ' The pointer lookup uses iTable itself, not the clamped iTN, so iTable must already
            ' be at least 1 here.
            Call getTablePointers(iTable, iTabPos, iStart, iEnd, iEOT, qT, qFlag, iTableBase, qOK1)
        Else
            ' iC receives the data-line count here and is then reused as the loop counter.
            Call getEclipseKeywordLimits(iPos, is1, im1, iHigh, iC, qOK1)
            iTry = 0

            ' iStart and iEnd track the table being read. is1 and ie1 keep the range of the last
            ' table that had lines, for use when a later table is empty.
            iStart = im1
            iEnd = im1
            is1 = im1
            ie1 = im1
            For iC = im1 To iHigh
                zLine = zEclipse_AG(iC - 1)
                If checkIfCommentLine(zLine) = False Then
                    ' qT carries state from one line to the next for the iType 2 format, and
                    ' starts False for each scan.
                    qEOR = checkEndofTable(zLine, iType, qT)
                    If qEOR Then
                        iTry = iTry + 1
                        iEOT = iC
                        ' The marker line counts as data only when text precedes its "/". So '3 4
                        ' /' ends the table at that line, while a bare '/' leaves iEnd on the
                        ' previous data line.
                        If validTableRecord(zLine, iType) Then
                            iEnd = iC
                        End If
                        If iTry = iTN Then
                            If iStart = iEnd And zLine.Trim.StartsWith("/") Then
                                iStart = is1
                                iEnd = ie1
                            End If
                            qOK = True
                            Exit For
                        Else
                            ' Only a table that spanned lines is remembered, so a run of empty
                            ' tables keeps pointing at the last table that had lines.
                            If iC - iStart > 0 Then
                                is1 = iStart
                                ie1 = iEnd
                            End If
                            iStart = iC + 1

                            iEnd = iStart
                        End If

                    Else
                        ' Every non-marker, non-comment line extends both the data end and the
                        ' end-of-table position, so a table without a marker still has iEOT equal
                        ' to its last line.
                        iEnd = iC
                        iEOT = iC
                    End If
                End If

            Next iC
            qFlag = True
            iTableBase = 0
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getEclipseTablePosition", qOK1)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Maps a source keyword name to an output table name and a section number, testing exact names
    ''' first, then three- or four-character prefixes, then the five-character prefix "*PDEW". Names
    ''' that match nothing return an empty name, section 0 and qOK True. A name shorter than a
    ''' prefix test it reaches makes Substring raise. In that case the handler logs the error, the
    ''' outputs stay empty and qOK stays False.
    ''' </summary>
    Public Sub getImexTableName(ByRef zTable As String, ByRef zIMEXTable As String, ByRef IMEXSect As Integer, ByRef qOK As Boolean)
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        zIMEXTable = ""
        IMEXSect = 0
        If zTable = "AQUTAB" Then 'Eclipse water influx table
            zIMEXTable = "*AQFUNC"
            IMEXSect = 2
        Else
            If zTable = "ACF" Then ' Flory-Huggins
                zIMEXTable = "*AC"
                IMEXSect = 3
            Else
                If zTable = "BIC" Then ' BIC
                    zIMEXTable = "*BIN"
                    IMEXSect = 3
                Else
                    If zTable = "MW" Then
                        zIMEXTable = "*MW"
                        IMEXSect = 3
                    Else
                        If zTable = "TCRIT" Then ' TCRIT
                            zIMEXTable = "*TCRIT"
                            IMEXSect = 3
                        Else
                            If zTable = "PCRIT" Then ' PCRIT
                                zIMEXTable = "*PCRIT"
                                IMEXSect = 3
                            Else
                                If zTable = "VCRIT" Then
                                    zIMEXTable = "*VCRIT"
                                    IMEXSect = 3
                                Else
                                    If zTable = "ZCRIT" Then
                                        zIMEXTable = "*ZCRIT"
                                        IMEXSect = 3
                                    Else
                                        If zTable = "OMEGAA" Then
                                            zIMEXTable = "*OMEGA"
                                            IMEXSect = 3
                                        Else
                                            If zTable = "OMEGAB" Then
                                                zIMEXTable = "*OMEGB"
                                                IMEXSect = 3
                                            Else
                                                If zTable = "SSHIFT" Then
                                                    zIMEXTable = "*VSHIFT"
                                                    IMEXSect = 3
                                                Else
                                                    If zTable = "TBOIL" Then
                                                        zIMEXTable = "*TB"
                                                        IMEXSect = 3
                                                    Else
                                                        If zTable = "PARACHOR" Then
                                                            zIMEXTable = "*PCHOR"
                                                            IMEXSect = 3
                                                        Else
                                                            If zTable = "TEMPVD" Then
                                                                zIMEXTable = "*TRES"
                                                                IMEXSect = 3
                                                            Else
                                                                ' From here on, names are matched by prefix, so any
                                                                ' name starting "COT" maps to itself with a leading
                                                                ' "*", for example "COT1" to "*COT1". A name is
                                                                ' taken by the first test it passes, so the order of
                                                                ' these tests decides the result.
                                                                If zTable.Substring(0, 3) = "COT" Then
                                                                    zIMEXTable = "*" & zTable
                                                                    IMEXSect = 3
                                                                Else
                                                                    If zTable.Substring(0, 3) = "BOT" Then
                                                                        zIMEXTable = "*" & zTable
                                                                        IMEXSect = 3
                                                                    Else
                                                                        If zTable.Substring(0, 3) = "BGU" Then
                                                                            zIMEXTable = "*" & zTable
                                                                            IMEXSect = 3
                                                                        Else
                                                                            If zTable.Substring(0, 3) = "VOT" Then
                                                                                zIMEXTable = "*" & zTable
                                                                                IMEXSect = 3
                                                                            Else
                                                                                If zTable.Substring(0, 3) = "VGU" Then
                                                                                    zIMEXTable = "*" & zTable
                                                                                    IMEXSect = 3
                                                                                Else
                                                                                    If zTable.Substring(0, 3) = "PBT" Then
                                                                                        zIMEXTable = "*" & zTable
                                                                                        IMEXSect = 5
                                                                                    Else
                                                                                        If zTable.Substring(0, 3) = "API" Then
                                                                                            zIMEXTable = "*" & zTable
                                                                                            IMEXSect = 3
                                                                                        Else
                                                                                            ' PRVD keeps whatever follows its four characters,
                                                                                            ' so "PRVD2" becomes "*PREST2" in section 5.
                                                                                            If zTable.Substring(0, 4) = "PRVD" Then
                                                                                                zIMEXTable = "*PREST" & zTable.Substring(4)
                                                                                                IMEXSect = 5
                                                                                            Else
                                                                                                If zTable.Substring(0, 3) = "PVT" Then
                                                                                                    zIMEXTable = "*" & zTable
                                                                                                    IMEXSect = 3
                                                                                                Else


                                                                                                    ' Names that already carry a leading "*" are passed
                                                                                                    ' through unchanged for these prefixes.
                                                                                                    If zTable.Substring(0, 4) = "*PBT" Then
                                                                                                        zIMEXTable = zTable
                                                                                                        IMEXSect = 5
                                                                                                    Else
                                                                                                        If zTable.Substring(0, 4) = "*API" Then
                                                                                                            zIMEXTable = zTable
                                                                                                            IMEXSect = 5
                                                                                                        Else
                                                                                                            If zTable.Substring(0, 4) = "PMIX" Then
                                                                                                                zIMEXTable = "*" & zTable   ' CMOST
                                                                                                                IMEXSect = 3
                                                                                                            Else
                                                                                                                If zTable.Substring(0, 3) = "VWT" Then  ' CMOST
                                                                                                                    zIMEXTable = "*" & zTable
                                                                                                                    IMEXSect = 3
                                                                                                                Else
                                                                                                                    If zTable.Substring(0, 4) = "PPER" Then  ' CMOST
                                                                                                                        zIMEXTable = "*" & zTable
                                                                                                                        IMEXSect = 3
                                                                                                                    Else
                                                                                                                        If zTable.Substring(0, 3) = "PAD" Then  ' CMOST
                                                                                                                            zIMEXTable = "*" & zTable
                                                                                                                            IMEXSect = 3
                                                                                                                        Else
                                                                                                                            If zTable = "PWT" Then  ' CMOST
                                                                                                                                zIMEXTable = "*PWT"
                                                                                                                                IMEXSect = 3
                                                                                                                            Else
                                                                                                                                If zTable = "ROCKTAB" Then  ' CMOST
                                                                                                                                    zIMEXTable = "*CROCKTAB *TRANMULT"
                                                                                                                                    IMEXSect = 2
                                                                                                                                Else
                                                                                                                                    If zTable = "ROCKTABH" Then  ' CMOST
                                                                                                                                        zIMEXTable = "*CROCKTABH"
                                                                                                                                        IMEXSect = 2
                                                                                                                                    Else
                                                                                                                                        If zTable = "OVERBURD" Then  ' CMOST
                                                                                                                                            zIMEXTable = "*COVBTAB"
                                                                                                                                            IMEXSect = 2
                                                                                                                                        Else
                                                                                                                                            If zTable = "SGOF" Then  ' CMOST
                                                                                                                                                zIMEXTable = "*SGT"
                                                                                                                                                IMEXSect = 4
                                                                                                                                            Else
                                                                                                                                                If zTable = "SLGOF" Then  ' CMOST
                                                                                                                                                    zIMEXTable = "*SLT"
                                                                                                                                                    IMEXSect = 4
                                                                                                                                                Else
                                                                                                                                                    If zTable = "SWOF" Then  ' CMOST
                                                                                                                                                        zIMEXTable = "*SWT"
                                                                                                                                                        IMEXSect = 4
                                                                                                                                                    Else
                                                                                                                                                        If zTable = "SWOFIMB" Then  ' CMOST
                                                                                                                                                            zIMEXTable = "*SWTI"
                                                                                                                                                            IMEXSect = 4
                                                                                                                                                        Else
                                                                                                                                                            If zTable = "SCDPTAB" Then  ' CMOST
                                                                                                                                                                zIMEXTable = "*SCLDPS"
                                                                                                                                                                IMEXSect = 4
                                                                                                                                                            Else
                                                                                                                                                                If zTable = "SCDATAB" Then  ' CMOST
                                                                                                                                                                    zIMEXTable = "*SCLDMG"
                                                                                                                                                                    IMEXSect = 4
                                                                                                                                                                Else
                                                                                                                                                                    ' The five-character test runs only for names longer
                                                                                                                                                                    ' than four characters, so Substring cannot raise at
                                                                                                                                                                    ' that point.
                                                                                                                                                                    If zTable.Length > 4 Then
                                                                                                                                                                        If zTable.Substring(0, 5) = "*PDEW" Then  ' CMOST
                                                                                                                                                                            zIMEXTable = zTable
                                                                                                                                                                            IMEXSect = 5
                                                                                                                                                                        End If

                                                                                                                                                                    Else
                                                                                                                                                                        If zTable = "PVTSEAWAT" Then
                                                                                                                                                                            zIMEXTable = "*" & zTable
                                                                                                                                                                            IMEXSect = 3
                                                                                                                                                                        End If

                                                                                                                                                                    End If


                                                                                                                                                                End If

                                                                                                                                                            End If
                                                                                                                                                        End If
                                                                                                                                                    End If
                                                                                                                                                End If
                                                                                                                                            End If

                                                                                                                                        End If
                                                                                                                                    End If
                                                                                                                                End If

                                                                                                                            End If

                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        End If
                                                                                                    End If


                                                                                                End If

                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If

                                                                            End If
                                                                        End If
                                                                    End If

                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If

                                    End If

                                End If
                            End If


                        End If
                    End If
                End If
            End If
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getImexTableName", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Returns the keyword line for index iPos from row 1 of iKeyWords_AG, or 0 when iPos is not
    ''' positive.
    ''' </summary>
    Public Sub getEclipseKeywordPosition(ByRef iPos As Integer, ByRef iKeyPos As Integer, ByRef qOK As Boolean)
        '
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        iKeyPos = 0
        If iPos > 0 Then
            iKeyPos = iKeyWords_AG(1, iPos - 1)
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getEclipsekeywordPosition", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Takes the first argument that is not a comment line as the include file name. A "/" is cut
    ''' off only when it comes after the last quote, and the result is trimmed and passed to Remove
    ''' with the quote character. For "'dir/file.inc' /", the last quote is character 14 and the
    ''' last slash character 16, so the text is cut to "'dir/file.inc' ". Without that trailing
    ''' slash, the slash inside the path lies before the quote and is kept. If every argument is a
    ''' comment line, zInclude is untouched and qOK stays False.
    ''' </summary>
    Public Sub getIncludeFileName(ByRef zArgs() As String, ByRef nArgs As Integer, _
                                    ByRef zInclude As String, ByRef qOK As Boolean)
        '
        Dim i As Integer
        Dim iSt As Integer
        Dim jj As Integer
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        For i = 1 To nArgs
            If checkIfCommentLine(zArgs(i - 1)) = False Then
                zInclude = zArgs(i - 1)
                iSt = InStrRev(zInclude, "'")
                jj = InStrRev(zInclude, "/")
                If iSt < jj Then
                    zInclude = zInclude.Substring(0, jj - 1)
                End If
                zInclude = zInclude.Trim
                zInclude = Remove(zInclude, "'")
                qOK = True
                Exit For
            End If
        Next i


ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getIncludeFileName", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Tells whether zRecord ends a table under format iType. Type 1, and any type other than 2 and
    ''' 3, accept any "/". Type 2 needs a record starting with "/" right after a record that
    ''' contained one, and qEOR carries that fact between calls. Type 3 counts records ending in "/"
    ''' in the global qRefTableEnd_G and reports every second one. For types 2 and 3, a record
    ''' longer than one character that holds a tab has its tabs turned into spaces and is trimmed,
    ''' and the change reaches the caller through ByRef.
    ''' </summary>
    Public Function checkEndofTable(ByRef zRecord As String, ByRef iType As Integer, ByRef qEOR As Boolean) As Boolean
        '
        'This routine scans a table record and checks for the end of table marker (/)
        Dim qFound As Boolean
        Dim n1 As Integer

        On Error GoTo ErrorHandler
        qFound = False
        If iType = 1 Then
            If InStr(1, zRecord, "/") > 0 Then
                qFound = True
            End If
        Else
            If iType = 2 Then
                If String.IsNullOrEmpty(zRecord) Then
                    n1 = 0
                Else
                    n1 = zRecord.Length
                End If
                If n1 > 1 Then

                    If InStr(1, zRecord, vbTab) > 0 Then
                        zRecord = zRecord.Replace(vbTab, " ")
                        zRecord = zRecord.Trim

                    End If
                End If
                ' Type 2 trace: '1 2 /' does not start with "/", so it is no end, but it sets
                ' qEOR. A following '/' starts with "/" while qEOR is True, so it ends the table.
                ' An empty record makes Substring raise, and the function then returns False.
                If zRecord.Substring(0, 1) = "/" And qEOR Then
                    qFound = True
                End If
                ' qEOR is updated after the test, so the current record affects only the next
                ' call.
                If InStr(1, zRecord, "/") > 0 Then
                    qEOR = True
                Else
                    qEOR = False

                End If
            Else
                If iType = 3 Then    'Format is Syvolia
                    If String.IsNullOrEmpty(zRecord) Then
                        n1 = 0
                    Else
                        n1 = zRecord.Length
                    End If
                    If n1 > 1 Then

                        If InStr(1, zRecord, vbTab) > 0 Then
                            zRecord = zRecord.Replace(vbTab, " ")
                            zRecord = zRecord.Trim

                        End If
                    End If
                    ' The global toggle persists across calls and keywords. The first record
                    ' ending in "/" arms it; the second reports the end and disarms it.
                    If zRecord.EndsWith("/") Then
                        If qRefTableEnd_G Then
                            qFound = True
                            qRefTableEnd_G = False
                        Else
                            qRefTableEnd_G = True
                        End If

                    End If
                Else
                    If InStr(1, zRecord, "/") > 0 Then
                        qFound = True
                    End If
                End If
            End If
        End If

        checkEndofTable = qFound
ExitHere:
        Exit Function
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - checkEndofTable", qFound)
        Resume ExitHere
    End Function

    ''' <summary>
    ''' Fetches the numeric array for the keyword at line iPos, first from the cached store through
    ''' getArray. When that yields nothing, it parses the following lines through getDataArray.
    ''' nLines is set only by the parsing path.
    ''' </summary>
    Public Sub getEclipseArray(ByRef iPos As Integer, ByRef nArr As Integer, ByRef sarr() As Single, ByRef nLines As Integer, ByRef qOK As Boolean)
        '
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        ' 
        Call getArray(iPos, nArr, sarr, qFlag)
        If qFlag = False Then
            Call getDataArray(iPos, nArr, sarr, nLines, qFlag)
        End If
        qOK = qFlag
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getEclipseArray", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Parses the numeric values that follow line iPos in zEclipse_AG into sarr until a terminator
    ''' is seen. With nArr positive, the array is sized to exactly nArr. With nArr 0,
    ''' checkLoadSingleArray is called before each copy with the needed count, a step of 100 and the
    ''' capacity nT. On return, nArr is the number of values read whenever that is fewer than
    ''' requested.
    ''' </summary>
    Public Sub getDataArray(ByRef iPos As Integer, ByRef nArr As Integer, ByRef sarr() As Single, ByRef nLines As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim ist As Integer
        Dim iL As Integer
        Dim nT As Integer
        Dim zLine As String = ""
        Dim zComment As String = ""
        Dim zSplit() As String = New String(0) {}
        Dim sMyArr() As Single
        Dim nSplit As Integer
        Dim nTot As Integer
        Dim qOverFlow As Boolean
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        iL = UBound(zEclipse_AG) + 1
        If nArr > 0 Then
            ReDim sarr(nArr - 1)
            qOverFlow = True
        Else
            ReDim sMyArr(99)
            nT = 100
            qOverFlow = False
        End If
        nTot = 0
        ' Scanning runs from the line after iPos to the last line. A line that is exactly "/"
        ' stops the scan before anything is read from it.
        For i = iPos + 1 To iL

            zLine = zEclipse_AG(i - 1)
            If zLine = "/" Then
                Exit For
            End If

            If checkIfCommentLine(zLine) = False Then
                ist = InStr(1, zLine, "/")
                If ist > 0 Then
                    If ist = 1 Then
                        zComment = ""
                    Else
                        zComment = zLine.Substring(0, ist - 1)
                    End If
                Else
                    zComment = zLine
                End If
                If String.IsNullOrEmpty(zComment) = False Then
                    ' Only the text before any "/" is split, and copyEclipseArrayLine places its
                    ' values at offset nTot, so consecutive lines fill sarr in order.
                    Call splitSSVLineIntoArray(zComment, zSplit, nSplit, qFlag)
                    If qOverFlow = False Then
                        Call checkLoadSingleArray(sarr, nTot + nSplit, 100, nT, qFlag)
                    End If
                    '
                    Call copyEclipseArrayLine(zSplit, nSplit, nTot, sarr, qFlag)
                    nTot = nTot + nSplit
                End If
            End If
            ' A line carrying "/" after its data ends the array once its values are stored.
            If ist > 0 Then
                Exit For
            End If
        Next i
        ' nLines counts from the keyword line to the line where scanning stopped. A keyword on 50
        ' with values on 51 and 52 and a '/' ending 52 gives 3; the same data with '/' alone on 53
        ' gives 4.
        nLines = i - iPos + 1
        ' With nTot 0, the array shrinks to upper bound -1, an empty array, and nArr becomes 0.
        If nArr = 0 Or nArr > nTot Then
            nArr = nTot
            ReDim Preserve sarr(nArr - 1)
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getDataArray", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Looks the keyword line's text up among the cached arrays through ArrayIndex. When an entry
    ''' with values exists, its values are copied into a newly sized sarr. qOK is True only for a
    ''' found entry with nArr above 0.
    ''' </summary>
    Public Sub getArray(ByRef iPos As Integer, ByRef nArr As Integer, ByRef sarr() As Single, ByRef qOK As Boolean)
        Dim i As Integer
        Dim jj As Integer
        Dim ilen As Integer
        Dim zArr As String = ""
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        zArr = zEclipse_AG(iPos - 1)
        i = ArrayIndex(zArr, iPos, "", tArrayData_AG, nArrayData_G)
        If i > 0 Then
            nArr = tArrayData_AG(i - 1).nArray
            If nArr > 0 Then
                ReDim sarr(nArr - 1)
                ' The byte count is four per Single; for example, 250 values give 1000 bytes,
                ' starting at element 0 of each array.
                ilen = nArr * 4
                CopyMemorySingle(sarr(0), tArrayData_AG(i - 1).sArray(0), ilen)
                qOK = True
            End If
        End If
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getArray", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Returns lower and upper bound strings and a default for column iCol of table zTable, and
    ''' qLimits tells the caller whether to check that column at all. PVT gets a lower bound of "0"
    ''' on every column, no upper bound, and a default of "1" for column 5. The saturation tables
    ''' get bounds 0 and 1 on their first two or three columns and qLimits False elsewhere. An empty
    ''' or unlisted name leaves qLimits True with all three strings empty.
    ''' </summary>
    Public Sub getTableColumnLimits(ByRef zTable As String, ByRef iCol As Integer, ByRef zLow As String, ByRef zHigh As String, ByRef zDefault As String, ByRef qLimits As Boolean, ByRef qOK As Boolean)
        '
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        qLimits = True
        zLow = ""
        zHigh = ""
        zDefault = ""
        If zTable = "" Then
            qOK = True
            Exit Sub
        End If
        If zTable = "PVT" Then
            zLow = "0"
            If iCol = 5 Then
                zDefault = "1"
            Else
                zDefault = ""
            End If

        Else
            If zTable = "SGFN" Then
                If iCol = 1 Or iCol = 2 Then
                    zLow = "0"
                    zHigh = "1"
                Else
                    qLimits = False
                End If
            Else
                If zTable = "SGOF" Then
                    If iCol = 1 Or iCol = 2 Or iCol = 3 Then
                        zLow = "0"
                        zHigh = "1"
                    Else
                        qLimits = False
                    End If
                Else
                    If zTable = "SGT" Then
                        If iCol = 1 Or iCol = 2 Or iCol = 3 Then
                            zLow = "0"
                            zHigh = "1"
                        Else
                            qLimits = False
                        End If
                    Else
                        If zTable = "SWT" Then
                            If iCol = 1 Or iCol = 2 Or iCol = 3 Then
                                zLow = "0"
                                zHigh = "1"
                            Else
                                qLimits = False
                            End If
                        Else
                            If zTable = "SLGOF" Then
                                If iCol = 1 Or iCol = 2 Or iCol = 3 Then
                                    zLow = "0"
                                    zHigh = "1"
                                Else
                                    qLimits = False
                                End If
                            Else

                                If zTable = "SOF2" Then
                                    If iCol = 1 Or iCol = 2 Then
                                        zLow = "0"
                                        zHigh = "1"
                                    Else
                                        qLimits = False
                                    End If
                                Else
                                    If zTable = "SOF3" Then
                                        If iCol = 1 Or iCol = 2 Then
                                            zLow = "0"
                                            zHigh = "1"
                                        Else
                                            qLimits = False
                                        End If
                                    Else
                                        If zTable = "SWFN" Then
                                            If iCol = 1 Or iCol = 2 Then
                                                zLow = "0"
                                                zHigh = "1"
                                            Else
                                                qLimits = False
                                            End If
                                        Else
                                            If zTable = "SWOF" Then
                                                ' Column 3 of SWOF is bounded only when
                                                ' isGasWaterWithNoDisGasOrVapOil returns False.
                                                If iCol = 1 Or iCol = 2 Or (iCol = 3 And Not isGasWaterWithNoDisGasOrVapOil()) Then
                                                    zLow = "0"
                                                    zHigh = "1"
                                                Else
                                                    qLimits = False
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getTableColumnLimits", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Produces a column map for turning table zTable into table zOutTable: entry n copies input
    ''' column iColIn(n) into output column iColOut(n), both 1-based, for nCols entries. The source
    ''' name is upper-cased, but the target name is compared as given. A pairing that is not listed
    ''' leaves nCols and both arrays as the caller passed them, with qOK True.
    ''' </summary>
    Public Sub getTableRules(ByVal zTable As String, ByVal zOutTable As String, ByRef iColIn() As Integer, ByRef iColOut() As Integer, ByRef nCols As Integer, ByRef qOK As Boolean)
        '
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        zTable = zTable.ToUpper
        If zTable = "" Then
            qOK = True
            Exit Sub
        End If
        If zTable = "PVCO" Then

            ' With target PBT the first two columns swap: input column 1 goes to output 2, and
            ' input column 2 to output 1.
            If zOutTable = "PBT" Then
                nCols = 2
                ReDim iColIn(nCols - 1)
                ReDim iColOut(nCols - 1)
                iColIn(0) = 1
                iColIn(1) = 2
                iColOut(0) = 2
                iColOut(1) = 1
            Else
                nCols = 5
                ReDim iColIn(nCols - 1)
                ReDim iColOut(nCols - 1)
                iColIn(0) = 1
                iColIn(1) = 2
                iColIn(2) = 3
                iColIn(3) = 4
                iColIn(4) = 5
                iColOut(0) = 1
                iColOut(1) = 2
                iColOut(2) = 3
                iColOut(3) = 5
                iColOut(4) = 7
            End If
        Else
            If zTable = "PVDG" Or zTable = "PVZG" Then

                If zOutTable = "*PVTG" Then
                    nCols = 3
                    ReDim iColIn(nCols - 1)
                    ReDim iColOut(nCols - 1)
                    iColIn(0) = 1
                    iColIn(1) = 2
                    iColIn(2) = 3
                    iColOut(0) = 1
                    iColOut(1) = 2
                    iColOut(2) = 3
                Else
                    If zOutTable = "*PVCDO" Then
                        nCols = 4
                        ReDim iColIn(nCols - 1)
                        ReDim iColOut(nCols - 1)
                        iColIn(0) = 1
                        iColIn(1) = 2
                        iColIn(2) = 3
                        iColIn(3) = 4
                        iColOut(0) = 1
                        iColOut(1) = 2
                        iColOut(2) = 4
                        iColOut(3) = 6
                    Else
                        nCols = 3
                        ReDim iColIn(nCols - 1)
                        ReDim iColOut(nCols - 1)
                        iColIn(0) = 1
                        iColIn(1) = 2
                        iColIn(2) = 3
                        iColOut(0) = 1
                        iColOut(1) = 4
                        iColOut(2) = 6
                    End If
                End If

            Else
                If zTable = "PVDO" Then
                    nCols = 3
                    ReDim iColIn(nCols - 1)
                    ReDim iColOut(nCols - 1)
                    iColIn(0) = 1
                    iColIn(1) = 2
                    iColIn(2) = 3
                    iColOut(0) = 1
                    iColOut(1) = 3
                    iColOut(2) = 5
                Else
                    If zTable = "PVCDO" Then
                        nCols = 4
                        ReDim iColIn(nCols - 1)
                        ReDim iColOut(nCols - 1)
                        iColIn(0) = 1
                        iColIn(1) = 2
                        iColIn(2) = 3
                        iColIn(3) = 4
                        iColOut(0) = 1
                        iColOut(1) = 3
                        iColOut(2) = 7
                        iColOut(3) = 5
                    Else
                        If zTable = "PVDS" Then
                            nCols = 1
                            ReDim iColIn(nCols - 1)
                            ReDim iColOut(nCols - 1)
                            iColIn(0) = 1
                            iColOut(0) = 1
                        Else

                            ' For PVTG, the target *PVTVO keeps four columns at the odd output
                            ' positions 1, 3, 5 and 7. Targets other than *PVTVO and PBT skip
                            ' input column 2 and send columns 1, 3 and 4 to 1, 4 and 6.
                            If zTable = "PVTG" Then
                                If zOutTable = "*PVTVO" Then
                                    nCols = 4
                                    ReDim iColIn(nCols - 1)
                                    ReDim iColOut(nCols - 1)
                                    iColIn(0) = 1
                                    iColIn(1) = 2
                                    iColIn(2) = 3
                                    iColIn(3) = 4
                                    iColOut(0) = 1
                                    iColOut(1) = 3
                                    iColOut(2) = 5
                                    iColOut(3) = 7
                                Else
                                    If zOutTable = "PBT" Then
                                        nCols = 2
                                        ReDim iColIn(nCols - 1)
                                        ReDim iColOut(nCols - 1)
                                        iColIn(0) = 1
                                        iColIn(1) = 2
                                        iColOut(0) = 2
                                        iColOut(1) = 1
                                    Else
                                        nCols = 3
                                        ReDim iColIn(nCols - 1)
                                        ReDim iColOut(nCols - 1)
                                        iColIn(0) = 1
                                        iColIn(1) = 3
                                        iColIn(2) = 4
                                        iColOut(0) = 1
                                        iColOut(1) = 4
                                        iColOut(2) = 6
                                    End If

                                End If
                            Else
                                If zTable = "PVTO" Then
                                    If zOutTable = "PBT" Then
                                        nCols = 2
                                        ReDim iColIn(nCols - 1)
                                        ReDim iColOut(nCols - 1)
                                        iColIn(0) = 1
                                        iColIn(1) = 2
                                        iColOut(0) = 1
                                        iColOut(1) = 2
                                    Else
                                        ' For PVTO to *PVTVO, input columns 1, 3 and 4 land in
                                        ' output columns 2, 4 and 6.
                                        If zOutTable = "*PVTVO" Then
                                            nCols = 3
                                            ReDim iColIn(nCols - 1)
                                            ReDim iColOut(nCols - 1)
                                            iColIn(0) = 1
                                            iColIn(1) = 3
                                            iColIn(2) = 4
                                            iColOut(0) = 2
                                            iColOut(1) = 4
                                            iColOut(2) = 6
                                        Else
                                            nCols = 4
                                            ReDim iColIn(nCols - 1)
                                            ReDim iColOut(nCols - 1)
                                            iColIn(0) = 1
                                            iColIn(1) = 2
                                            iColIn(2) = 3
                                            iColIn(3) = 4
                                            iColOut(0) = 2
                                            iColOut(1) = 1
                                            iColOut(2) = 3
                                            iColOut(3) = 5
                                        End If

                                    End If
                                Else
                                    If zTable = "PVCO" Then
                                        nCols = 2
                                        ReDim iColIn(nCols - 1)
                                        ReDim iColOut(nCols - 1)
                                        iColIn(0) = 1
                                        iColIn(1) = 2
                                        iColOut(0) = 2
                                        iColOut(1) = 1
                                    Else
                                        If zTable = "*PVT" Then
                                            If zOutTable = "PVDG" Then
                                                nCols = 3
                                                ReDim iColIn(nCols - 1)
                                                ReDim iColOut(nCols - 1)
                                                iColIn(0) = 1
                                                iColIn(1) = 4
                                                iColIn(2) = 6
                                                iColOut(0) = 1
                                                iColOut(1) = 2
                                                iColOut(2) = 3
                                            Else
                                                If zOutTable = "PVTG" Then
                                                    nCols = 3
                                                    ReDim iColIn(nCols - 1)
                                                    ReDim iColOut(nCols - 1)
                                                    iColIn(0) = 1
                                                    iColIn(1) = 4
                                                    iColIn(2) = 6
                                                    iColOut(0) = 1
                                                    iColOut(1) = 2
                                                    iColOut(2) = 3
                                                Else
                                                    If zOutTable = "PVDO" Then
                                                        nCols = 3
                                                        ReDim iColIn(nCols - 1)
                                                        ReDim iColOut(nCols - 1)
                                                        iColIn(0) = 1
                                                        iColIn(1) = 3
                                                        iColIn(2) = 5
                                                        iColOut(0) = 1
                                                        iColOut(1) = 2
                                                        iColOut(2) = 3
                                                    Else
                                                        If zOutTable = "PVTO" Then
                                                            nCols = 4
                                                            ReDim iColIn(nCols - 1)
                                                            ReDim iColOut(nCols - 1)
                                                            iColIn(0) = 1
                                                            iColIn(1) = 2
                                                            iColIn(2) = 3
                                                            iColIn(3) = 5
                                                            iColOut(0) = 2
                                                            iColOut(1) = 1
                                                            iColOut(2) = 3
                                                            iColOut(3) = 4
                                                        Else
                                                            If zOutTable = "PVCO" Then
                                                                nCols = 4
                                                                ReDim iColIn(nCols - 1)
                                                                ReDim iColOut(nCols - 1)
                                                                iColIn(0) = 1
                                                                iColIn(1) = 2
                                                                iColIn(2) = 3
                                                                iColIn(3) = 5
                                                                iColOut(0) = 1
                                                                iColOut(1) = 2
                                                                iColOut(2) = 3
                                                                iColOut(3) = 4
                                                            End If

                                                        End If
                                                    End If

                                                End If

                                            End If
                                        Else
                                            If zTable = "*PVCDO" Then
                                                If zOutTable = "PVDG" Then
                                                    nCols = 4
                                                    ReDim iColIn(nCols - 1)
                                                    ReDim iColOut(nCols - 1)
                                                    iColIn(0) = 1
                                                    iColIn(1) = 2
                                                    iColIn(2) = 4
                                                    iColIn(3) = 6
                                                    iColOut(0) = 1
                                                    iColOut(1) = 2
                                                    iColOut(2) = 3
                                                    iColOut(3) = 4
                                                End If
                                            Else
                                                If zTable = "SGFN" Then
                                                    ' In the gas-water case both columns stay in place;
                                                    ' otherwise a third input column goes to output
                                                    ' column 4.
                                                    If isGasWaterWithNoDisGasOrVapOil() Then
                                                        nCols = 2
                                                        ReDim iColIn(nCols - 1)
                                                        ReDim iColOut(nCols - 1)
                                                        iColIn(0) = 1
                                                        iColIn(1) = 2
                                                        iColOut(0) = 1
                                                        iColOut(1) = 2
                                                    Else
                                                        nCols = 3
                                                        ReDim iColIn(nCols - 1)
                                                        ReDim iColOut(nCols - 1)
                                                        iColIn(0) = 1
                                                        iColIn(1) = 2
                                                        iColIn(2) = 3
                                                        iColOut(0) = 1
                                                        iColOut(1) = 2
                                                        iColOut(2) = 4
                                                    End If
                                                Else
                                                    If zTable = "SWFN" Then
                                                        nCols = 3
                                                        ReDim iColIn(nCols - 1)
                                                        ReDim iColOut(nCols - 1)
                                                        iColIn(0) = 1
                                                        iColIn(1) = 2
                                                        iColIn(2) = 3
                                                        If isGasWaterWithNoDisGasOrVapOil() Then
                                                            iColOut(0) = 1
                                                            iColOut(1) = 2
                                                            iColOut(2) = 3
                                                        Else
                                                            iColOut(0) = 1
                                                            iColOut(1) = 2
                                                            iColOut(2) = 4
                                                        End If
                                                    Else
                                                        If zTable = "SWOF" Then
                                                            nCols = 4
                                                            ReDim iColIn(nCols - 1)
                                                            ReDim iColOut(nCols - 1)
                                                            iColIn(0) = 1
                                                            iColIn(1) = 2
                                                            iColIn(2) = 3
                                                            iColIn(3) = 4
                                                            iColOut(0) = 1
                                                            iColOut(1) = 2
                                                            iColOut(2) = 3
                                                            iColOut(3) = 4
                                                        Else
                                                            If zTable = "SWOFIMB" Then

                                                                nCols = 1
                                                                ReDim iColIn(nCols - 1)
                                                                ReDim iColOut(nCols - 1)
                                                                iColIn(0) = 4
                                                                iColOut(0) = 5
                                                            Else
                                                                If zTable = "SWOFIMBSWTI" Then

                                                                    nCols = 3
                                                                    ReDim iColIn(nCols - 1)
                                                                    ReDim iColOut(nCols - 1)
                                                                    iColIn(0) = 1
                                                                    iColIn(1) = 2
                                                                    iColIn(2) = 3
                                                                    iColOut(0) = 1
                                                                    iColOut(1) = 3
                                                                    iColOut(2) = 2
                                                                Else
                                                                    If zTable = "SOF2" Then
                                                                        nCols = 1
                                                                        ReDim iColIn(nCols - 1)
                                                                        ReDim iColOut(nCols - 1)
                                                                        iColIn(0) = 2
                                                                        iColOut(0) = 3
                                                                    Else
                                                                        If zTable = "SOF3" Then
                                                                            nCols = 1
                                                                            ReDim iColIn(nCols - 1)
                                                                            ReDim iColOut(nCols - 1)
                                                                            ' SOF3 maps a single column to output column 3. The
                                                                            ' input column is 3 for target SGOF and 2 for SWOF.
                                                                            If zOutTable = "SGOF" Then
                                                                                iColIn(0) = 3
                                                                            Else
                                                                                If zOutTable = "SWOF" Then
                                                                                    iColIn(0) = 2
                                                                                End If

                                                                            End If
                                                                            iColOut(0) = 3
                                                                        Else
                                                                            ' SGWFN to SWOF drops input column 2, while SGWFN to
                                                                            ' SGOF keeps columns 1 and 2 in place.
                                                                            If zTable = "SGWFN" Then
                                                                                If zOutTable = "SWOF" Then
                                                                                    nCols = 3
                                                                                    ReDim iColIn(nCols - 1)
                                                                                    ReDim iColOut(nCols - 1)
                                                                                    iColIn(0) = 1
                                                                                    iColIn(1) = 3
                                                                                    iColIn(2) = 4
                                                                                    iColOut(0) = 1
                                                                                    iColOut(1) = 2
                                                                                    iColOut(2) = 3
                                                                                Else
                                                                                    If zOutTable = "SGOF" Then
                                                                                        nCols = 2
                                                                                        ReDim iColIn(nCols - 1)
                                                                                        ReDim iColOut(nCols - 1)
                                                                                        iColIn(0) = 1
                                                                                        iColIn(1) = 2
                                                                                        iColOut(0) = 1
                                                                                        iColOut(1) = 2
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        End If

                                    End If

                                End If

                            End If
                        End If

                    End If
                End If
            End If
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getTableRules", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Appends zTable to zData as one text line per row, with values joined by spaces, and records
    ''' the lines' range in slot iTable of iTabPos. Table 1 is preceded by a header line holding
    ''' zName, whose 1-based position is returned in iTabName; later tables follow directly after
    ''' the last element. Empty cells are written as "0", so each line keeps a value for every
    ''' column.
    ''' </summary>
    Public Sub storeTableData(ByRef zName As String, ByRef zTable(,) As String, ByRef iTable As Integer, ByRef iTabBase As Integer, _
                                ByRef iTabName As Integer, ByRef iTabPos(,) As Integer, ByRef zData() As String, ByRef qOK As Boolean)
        '
        Dim i As Integer
        Dim j As Integer
        Dim i1 As Integer
        Dim iT As Integer
        Dim jT As Integer
        Dim nT As Integer
        Dim iSt As Integer
        Dim iE As Integer
        Dim qFlag As Boolean
        Dim zLine As String = ""
        Dim iTableBase As Integer

        qOK = False
        On Error GoTo ErrorHandler
        ' Pointer slots are added only when iTable goes past the current count; existing slots are
        ' kept.
        iTableBase = UBound(iTabPos, 2) + 1
        If iTable > iTableBase Then
            ReDim Preserve iTabPos(6, iTable - 1)
        End If
        iT = UBound(zTable, 1) + 1
        jT = UBound(zTable, 2) + 1
        iSt = UBound(zData) + 1
        ' A zData of one element counts as empty, so the header goes at position 1; otherwise it
        ' goes one past the current end.
        If iTable = 1 Then
            i1 = jT + 1
            If iSt = 1 Then
                iTabName = 1
            Else
                iTabName = iSt + 1
            End If

        Else
            i1 = jT
        End If

        ReDim Preserve zData(iSt + i1 - 1)
        ' So just the new table
        If iTable = 1 Then
            zData(iTabName - 1) = zName
            iSt = iTabName
           
        End If
        For j = 1 To jT
            If zTable(0, j - 1) = "" Then
                zLine = "0"
            Else
                zLine = zTable(0, j - 1)
            End If
            For i = 2 To iT
                If String.IsNullOrEmpty(zTable(i - 1, j - 1)) = False Then
                    zLine = zLine & " " & zTable(i - 1, j - 1)
                Else
                    zLine = zLine & " 0"
                End If
            Next i
            zData(iSt + j - 1) = zLine
        Next j
        ' With zData of 10 elements, table 2 and three rows, the lines go to 0-based 10 to 12. The
        ' pointers then become start 11, end 13 and end-of-table 13, flagged valid with no data
        ' flag, since no terminator line is stored.
        iE = iSt + jT
        iSt = iSt + 1
        Call setTablePointers(iSt, iE, iE, True, False, iTabBase, iTable, iTabPos, qFlag)
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - storeTabledata", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Rescales selected columns of zTable according to the table name and the unit system in
    ''' zUnits_G, then clamps each column to the bounds from getTableColumnLimits. Scaling goes
    ''' through modifyTableColumn with the coefficients A, b, C and e. Bounds go through
    ''' getTableColumn, checkTableColumn and putTableColumn, so they apply to the rescaled values.
    ''' For PVTVO it finally warns once when column 2 or 3 repeats between consecutive rows.
    ''' </summary>
    Public Sub validateTable(ByRef zName As String, ByRef zTable(,) As String, ByRef qOK As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim jT As Integer
        Dim nC As Integer
        Dim qLimits As Boolean
        Dim zDefTable As String
        Dim iL1 As Integer
        Dim qChanged As Boolean
        Dim zLow As String
        Dim zHigh As String
        Dim zArgs() As String = New String(0) {}
        Dim qFixed As Boolean
        Dim A As Double
        Dim b As Double
        Dim C As Double
        Dim e As Double
        Dim zName1 As String = ""
        Dim dXs As Single
        Dim dXe As Single
        Dim zDummy As String
        Dim zMessage As String = ""
        qOK = False
        On Error GoTo ErrorHandler
        zLow = ""
        zHigh = ""
        zDefTable = ""
        '
        ReDim zArgs(0)
        nC = UBound(zTable, 1) + 1
        jT = UBound(zTable, 2) + 1
        ' The loop runs by 1-based column, and each branch below tests the column number to pick
        ' the coefficient A; b, C and e are always 0, 1 and 0.
        For i = 1 To nC
            If zName = "PVTVO" Then
                ' For PVTVO under FIELD, column 2 gets 1000 and columns 3, 5 and 8 get 0.001;
                ' METRIC and LAB change only column 1.
                If zUnits_G = "FIELD" Then
                    If i = 2 Then
                        A = 1000
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    ElseIf i = 3 Or i = 5 Or i = 8 Then
                        A = 0.001
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    End If
                ElseIf zUnits_G = "METRIC" Then
                    If i = 1 Then
                        A = 100
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    End If
                ElseIf zUnits_G = "LAB" Then
                    If i = 1 Then
                        A = 101.325
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    End If
                End If
                '
            ElseIf zName = "PVTCOND" Then
                If zUnits_G = "FIELD" Then
                    If i = 2 Then
                        A = 1000
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    ElseIf i = 3 Or i = 5 Or i = 8 Then
                        A = 0.001
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    End If
                ElseIf zUnits_G = "METRIC" Then
                    If i = 1 Then
                        A = 100
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    End If
                ElseIf zUnits_G = "LAB" Then
                    If i = 1 Then
                        A = 101.325
                        b = 0
                        C = 1
                        e = 0
                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                    End If
                End If
            Else
                ' PVT differs from PVTVO in its column choice: FIELD uses columns 2 and 4, and
                ' METRIC and LAB use columns 1 and 7.
                If zName = "PVT" Then
                    If zUnits_G = "FIELD" Then
                        If i = 2 Then
                            A = 1000
                            b = 0
                            C = 1
                            e = 0
                            Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                        ElseIf i = 4 Then
                            A = 0.001
                            b = 0
                            C = 1
                            e = 0
                            Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                        End If
                    ElseIf zUnits_G = "METRIC" Then
                        If i = 1 Then
                            A = 100
                            b = 0
                            C = 1
                            e = 0
                            Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                        ElseIf i = 7 Then
                            A = 0.01
                            b = 0
                            C = 1
                            e = 0
                            Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                        End If
                    Else
                        If zUnits_G = "LAB" Then
                            If i = 1 Then
                                A = 101.325
                                b = 0
                                C = 1
                                e = 0
                                Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                            ElseIf i = 7 Then
                                A = 0.009869232667160128
                                b = 0
                                C = 1
                                e = 0
                                Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                            End If


                        End If
                    End If
                    '

                Else
                    If zName = "PVTG" Then
                        If zUnits_G = "FIELD" Then
                            If i = 2 Then
                                A = 0.001
                                b = 0
                                C = 1
                                e = 0
                                Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                            End If
                        Else
                            If zUnits_G = "METRIC" Then
                                If i = 1 Then
                                    A = 100
                                    b = 0
                                    C = 1
                                    e = 0
                                    Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                End If
                            Else
                                If zUnits_G = "LAB" Then
                                    If i = 1 Then
                                        A = 101.325
                                        b = 0
                                        C = 1
                                        e = 0
                                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                    End If
                                End If
                            End If
                        End If

                    Else
                        If zName = "SGT" Or zName = "SGOF" Or zName = "SWT" Or zName = "SWOF" Then
                            If zUnits_G = "METRIC" Then
                                If i = 4 Then
                                    ' With qJFUNC_G set, the coefficient for these columns becomes
                                    ' 1 instead of the unit factor.
                                    If qJFUNC_G Then
                                        A = 1
                                    Else
                                        A = 100
                                    End If
                                    b = 0
                                    C = 1
                                    e = 0
                                    Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                ElseIf i = 5 Then
                                    If qJFUNC_G Then
                                        A = 1
                                    Else
                                        A = 100
                                    End If
                                    b = 0
                                    C = 1
                                    e = 0
                                    Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                ElseIf i = 3 And nC = 3 And zName = "SWOF" Then
                                    ' A three-column SWOF has its column 3 handled like column 4.
                                    If qJFUNC_G Then
                                        A = 1
                                    Else
                                        A = 100
                                    End If
                                    b = 0
                                    C = 1
                                    e = 0
                                    Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                End If
                            Else
                                If zUnits_G = "LAB" Then
                                    If i = 4 Then
                                        If qJFUNC_G Then
                                            A = 1
                                        Else
                                            ' Under LAB, column 4 uses 101.325 while column 5 uses
                                            ' 100.
                                            A = 101.325
                                        End If
                                        b = 0
                                        C = 1
                                        e = 0
                                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                    ElseIf i = 5 Then
                                        If qJFUNC_G Then
                                            A = 1
                                        Else
                                            A = 100
                                        End If
                                        b = 0
                                        C = 1
                                        e = 0
                                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                    ElseIf i = 3 And nC = 3 And zName = "SWOF" Then
                                        If qJFUNC_G Then
                                            A = 1
                                        Else
                                            A = 100
                                        End If
                                        b = 0
                                        C = 1
                                        e = 0
                                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                    End If
                                End If
                            End If

                            ' For SGOF and SWOF, modifyZeroColumn runs unless nPhase_G is 6. It
                            ' sits inside the column loop, so it is called once per column.
                            If zName = "SGOF" Or zName = "SWOF" Then
                                If nPhase_G <> 6 Then
                                    Call modifyZeroColumn(zTable, qFixed)
                                End If
                            End If

                        Else
                            If zName = "PBT" Or zName = "PDEWT" Then
                                If zUnits_G = "METRIC" Then
                                    If i = 2 Then
                                        A = 100
                                        b = 0
                                        C = 1
                                        e = 0
                                        Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                    End If
                                Else
                                    If zUnits_G = "LAB" Then
                                        If i = 2 Then
                                            A = 101.325
                                            b = 0
                                            C = 1
                                            e = 0
                                            Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                        End If


                                    End If

                                End If
                            Else
                                If zName = "OVERBURD" Then
                                    If zUnits_G = "METRIC" Then
                                        If i = 2 Then
                                            A = 100
                                            b = 0
                                            C = 1
                                            e = 0
                                            Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                        End If
                                    Else
                                        If zUnits_G = "LAB" Then
                                            If i = 2 Then
                                                A = 101.325
                                                b = 0
                                                C = 1
                                                e = 0
                                                Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                            End If
                                        End If
                                    End If
                                    '
                                Else
                                    If zName = "CROCKTAB" Or zName = "CROCKTABH" Then
                                        If zUnits_G = "METRIC" Then
                                            If i = 1 Then
                                                A = 100
                                                b = 0
                                                C = 1
                                                e = 0
                                                Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                                ' Under METRIC, a first CROCKTAB or CROCKTABH entry
                                                ' that reads "0" after scaling is rewritten as "**
                                                ' 0".
                                                If zTable(i - 1, 0) = "0" Then
                                                    zTable(i - 1, 0) = "** 0"
                                                End If
                                            End If
                                        Else
                                            If zUnits_G = "LAB" Then
                                                If i = 1 Then
                                                    A = 101.325
                                                    b = 0
                                                    C = 1
                                                    e = 0
                                                    Call modifyTableColumn(A, b, C, e, i, zTable, qFixed)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If
            '
            Call getTableColumnLimits(zName, i, zLow, zHigh, zDefTable, qLimits, qFixed)
            ' Limits are fetched for every column. Only columns with qLimits True are read out and
            ' checked, and they are written back only when checkTableColumn reports a change.
            If qLimits Then
                Call getTableColumn(zTable, i, zArgs, qFixed)
                Call checkTableColumn(zLow, zHigh, zDefTable, zArgs, qChanged, qFixed)
                If qChanged Then
                    Call putTableColumn(zArgs, i, zTable, qFixed)
                End If
            End If

        Next i
        '
        If zName = "PVTVO" Then
            ' Rows are compared as strings, each row with the next. The first equal pair in column
            ' 2 or 3 gives one warning, shown in a message box unless qSilent_G is set and always
            ' logged.
            For i = 1 To jT - 1
                If zTable(1, i - 1) = zTable(1, i) Or zTable(2, i - 1) = zTable(2, i) Then
                    zMessage = "WARNING: dRs/dp or dRv/dp is set to zero in the PVT tables, which may cause simulator stop."
                    If Not qSilent_G Then
                        MsgBox(zMessage, MsgBoxStyle.OkOnly)
                    End If
                    Call DataImporterDebug("DEBUG", zMessage, qFixed)
                    Exit For
                End If
            Next i
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - validateTable", qFixed)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Returns True when zRecord holds a "/" after its first character, that is when some text
    ''' precedes the slash. A record without a slash, or one starting with a slash, returns False.
    ''' </summary>
    Public Function validTableRecord(ByRef zRecord As String, ByRef iType As Integer) As Boolean
        '
        'This routine checks if record is data table , e.g for pvt
        'if the / placed at the end is problematic when the original table has been expanded
        Dim i As Integer
        Dim qValid As Boolean

        On Error GoTo ErrorHandler
        qValid = False
        i = InStr(1, zRecord, "/")
        If i > 1 Then
            qValid = True
        End If
        validTableRecord = qValid
ExitHere:
        Exit Function
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - validateTableRecord", qValid)
        Resume ExitHere
    End Function

    ''' <summary>
    ''' A record of just "/" yields nArgs 0 with zArgs untouched, and a single character yields
    ''' itself. A longer record loses any "--", "==" or "**" comment outside quotes and has spaces
    ''' inside quotes protected as "|". It is then cut at its terminating "/" and split on spaces,
    ''' commas and tabs. Finally, numeric-looking arguments have "D" exponents turned into "E".
    ''' </summary>
    Public Sub processEclipseArgumentLine(ByVal zStr As String, ByRef zArgs() As String, ByRef nArgs As Integer, ByRef qOK As Boolean)
        'This routine scans through an Eclipse record (without any comments or end of line added) splitting it into
        'space or comma deliminated segments. It also checks for * scripting and other label issues with this splitting
        '
        Dim i As Integer
        Dim j As Integer
        Dim i1 As Integer
        Dim k As Integer
        Dim k1 As Integer
        Dim jj As Integer
        Dim nI As Integer
        Dim zT As String = ""
        Dim zT1 As String
        Dim nSplit As Integer
        Dim zSplit() As String
        Dim zT2(99) As String
        Dim jC As Integer
        Dim iQuote As Integer
        Dim qOverFlow As Boolean
        Dim zOK As String
        '
        qOK = False
        On Error GoTo ErrorHandler
        zT1 = ""
        If String.IsNullOrEmpty(zStr) Then
            jC = 0
        Else
            jC = zStr.Length
        End If

        If zStr = "/" Then
            nArgs = 0
        Else
            If jC = 1 Then
                nArgs = 1
                ReDim zArgs(0)
                zArgs(0) = zStr
            Else
                iQuote = 0
                If String.IsNullOrEmpty(zStr) Then
                    jC = 0
                Else
                    jC = zStr.Length
                End If
                ' The scan stops one short of the end because it reads two characters at a time. A
                ' single quote toggles iQuote between 0 and 1, so markers inside quotes are
                ' ignored. In "1 2 -- note", the "--" at character 5 cuts the text to "1 2 ".
                For i = 1 To jC - 1
                    zT = zStr.Substring(i - 1, 1)
                    zT1 = zStr.Substring(i - 1, 2)
                    If zT = "'" Then
                        iQuote = iQuote + 1
                        If iQuote = 2 Then
                            iQuote = 0
                        End If

                    End If
                    If iQuote = 0 Then
                        If zT1 = "--" Or zT1 = "==" Or zT1 = "**" Then
                            zStr = zStr.Substring(0, i - 1)
                            Exit For
                        End If

                    End If
                Next i
                ' Inside a quoted string each space becomes "|", so the split below keeps 'my
                ' file' as one token. The bars are turned back into spaces after splitting.
                j = InStr(1, zStr, "'")
                If j > 0 Then
                    iQuote = 0
                    If String.IsNullOrEmpty(zStr) Then
                        jC = 0
                    Else
                        jC = zStr.Length
                    End If
                    For i = 1 To jC
                        zT = zStr.Substring(i - 1, 1)
                        If zT = "'" Then
                            iQuote = iQuote + 1
                            If iQuote = 2 Then
                                iQuote = 0
                            End If

                        End If
                        If zT = " " Then
                            If iQuote = 1 Then
                                zStr = zStr.Remove(i - 1, 1).Insert(i - 1, "|")
                            End If
                        End If
                    Next i
                End If
                'This is the standard comma delineated case
                i1 = 1
                ' k is the first "/". When quotes are present, the text is searched backward from
                ' the end: the last "/" is taken if no quote follows it, and k becomes 0 if a
                ' quote is met first. So "'a/b' 3 /" is cut at its final slash, while "'a/b'" is
                ' not cut at all.
                k = InStr(1, zStr, "/")
                If k > 1 And j > 0 Then
                    jC = zStr.Length
                    For i = jC To k Step -1
                        zT = zStr.Substring(i - 1, 1)

                        If zT = "/" Then
                            k = i
                            Exit For
                        Else
                            If zT = "'" Then
                                k = 0
                                Exit For
                            End If
                        End If
                    Next i
                End If
                ' A "/" in the first position is not cut here.
                If k > 1 Then
                    zStr = zStr.Substring(0, k - 1)
                End If
                If InStr(1, zStr, ",") > 0 Then
                    zStr = zStr.Replace(",", " ")
                End If
                If InStr(1, zStr, vbTab) > 0 Then
                    zStr = zStr.Replace(vbTab, " ")
                End If
                zStr = zStr.Trim
                Call splitSeparatedStringIntoArray(zStr, " ", zSplit, nSplit, qOverFlow)
                ' If splitSeparatedStringIntoArray reports failure, the routine returns with qOK
                ' False and nArgs unchanged.
                If Not qOverFlow Then
                    Exit Sub
                End If
                '
                'Order is important when dealing with script repeat values
                '
                nI = 0
                For jj = 1 To nSplit
                    zSplit(jj - 1) = zSplit(jj - 1).Replace("|", " ")
                    ' A "*" after the first character marks a repeat token, which
                    ' InterPretMultipleArgs expands into k1 values in zT2, a buffer of 100
                    ' entries. A token starting with "*", such as "*INT", stays one argument, with
                    ' any quotes turned into spaces and trimmed.
                    If InStr(1, zSplit(jj - 1), "*") > 1 Then
                        Call InterPretMultipleArgs(zSplit(jj - 1), zT2, k1, qOverFlow)
                    Else
                        k1 = 1
                        zT2(0) = zSplit(jj - 1).Replace("'", " ").Trim
                    End If

                    ' zArgs grows only when needed, so its length can exceed nArgs until the trim
                    ' below.
                    If UBound(zArgs) + 1 < nI + k1 Then
                        ReDim Preserve zArgs(nI + k1 - 1)
                    End If
                    For i = 1 To k1
                        zArgs(nI + i - 1) = zT2(i - 1)
                    Next i
                    nI = nI + k1

                Next jj
                nArgs = nI
            End If
        End If
        If nArgs > 0 Then
            ReDim Preserve zArgs(nArgs - 1)
        End If
        ' Arguments starting with a digit, or with "." and a digit, get "D" replaced by "E", and
        ' the result is kept only if IsNumeric accepts it. So "1.5D3" becomes "1.5E3", while a
        ' label such as "1DX" is left as it is.
        For i = 0 To nArgs - 1
            If String.IsNullOrEmpty(zArgs(i)) = False Then
                zT = zArgs(i).Substring(0, 1)
                zOK = zT
                If zT Like "[0-9]" Then
                    zOK = zArgs(i).Replace("D", "E")
                    If IsNumeric(zOK) Then
                        zArgs(i) = zOK
                    End If

                ElseIf zT = "." Then
                    If zArgs(i).Length > 1 AndAlso zArgs(i).Substring(1, 1) Like "[0-9]" Then
                        zOK = zArgs(i).Replace("D", "E")
                        If IsNumeric(zOK) Then
                            zArgs(i) = zOK
                        End If
                    End If

                End If
            End If
        Next i
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in processEclipseArgumentLine", qOverFlow)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Fills defaulted cells, those containing "*", in columns 2 onward. Each is interpolated in
    ''' column 1 between the nearest known rows above and below, using PolyInterpolate on two points
    ''' and TableFormat for the text. Column 1 must hold the x values in ascending order. A run of
    ''' defaults that no known row closes is handled only by the two end cases below.
    ''' </summary>
    Public Sub processEclipseTable(ByRef zTable(,) As String, ByRef qOK As Boolean)
        ' Linear interpolation here, note like SYVOLIA x values must be in ascending order (minor issue)
        Dim i As Integer
        Dim j As Integer
        Dim jj As Integer
        Dim nC As Integer
        Dim jT As Integer
        Dim jS As Integer
        Dim jE As Integer
        Dim qOK1 As Boolean
        Dim qDefault As Boolean
        Dim dY As Double
        Dim dX(0) As Double
        Dim X(1) As Double
        Dim Y(1) As Double

        Dim zSame As String = ""
        Dim qFlag As Boolean
        Dim fx As Double
        Dim aL As Double
        qOK = False
        On Error GoTo ErrorHandler
        Call getTableColumnValues(zTable, 1, dX, qFlag)  'assume x is sorted.
        nC = UBound(zTable, 1) + 1
        jT = UBound(zTable, 2) + 1

        For i = 2 To nC
            jS = 1
            jE = 1
            qDefault = False
            ' jS is the last known row, and jE grows by one per default cell. So when a known row
            ' j arrives after a run, rows jS+1 to jE lie between row jS and row j. With x 0, 0.2,
            ' 0.4, 0.6 and y 0, *, *, 0.6, rows 2 and 3 are filled from a straight line through
            ' (0, 0) and (0.6, 0.6), giving 0.2 and 0.4.
            For j = 1 To jT
                If InStr(1, zTable(i - 1, j - 1), "*") > 0 Then
                    jE = jE + 1
                    qDefault = True
                Else
                    If jE - jS > 0 Then
                        X(0) = dX(jS - 1)
                        X(1) = dX(jE)
                        Y(0) = Val(zTable(i - 1, jS - 1))
                        Y(1) = Val(zTable(i - 1, jE))
                        For jj = jS + 1 To jE
                            Call PolyInterpolate(X, Y, dX(jj - 1), fx, dY, qOK1)
                            zTable(i - 1, jj - 1) = TableFormat(fx)
                        Next jj
                    End If
                    jS = j
                    jE = j
                End If
            Next j
            'Now handle null starts and extends
            If qDefault Then
                ' When defaults were seen, two final positions of jS and jE overwrite the column.
                ' jS 1 with jE equal to the row count sets every cell to "0". jS 2 with jE equal
                ' to the row count copies row 1 into rows 2 onward.
                If jS = 1 And jE = jT Then
                    For j = 1 To jT
                        zTable(i - 1, j - 1) = "0"
                    Next j
                ElseIf jS = 2 And jE = jT Then
                    zSame = zTable(i - 1, 0)
                    For j = 2 To jT
                        zTable(i - 1, j - 1) = zSame
                    Next j
                End If
            End If

        Next i
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - processEclipseTable", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Runs setArrayLines three times, with X, Y and Z in turn as the first axis, and keeps the
    ''' limits list with the fewest entries in sLimits and nLines. The second and third passes run
    ''' only while the best result still has more than one entry. A later pass replaces the result
    ''' only when it is strictly shorter; for example, counts of 12, 12 and 3 keep the third list
    ''' with nLines 3.
    ''' </summary>
    Public Sub processArrayToLines(ByRef sarr() As Single, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, _
                                    ByRef sLimits(,) As Single, ByRef nLines As Integer, ByRef qOK As Boolean)
        '
        'This routine tries to find the minimum number of ijk i,j,k  limits required to preserve an arbitrary eclipse array
        '
        Dim nL As Integer
        Dim qFlag As Boolean
        Dim s1(,) As Single
        Dim SDummy(,) As Single

        qOK = False
        On Error GoTo ErrorHandler
        ReDim s1(0, 0)
        ReDim sLimits(0, 0)
        Call setArrayLines(sarr, Nx, Ny, Nz, "X", "Y", "Z", nL, sLimits, qFlag)
        nLines = nL
        If nLines > 1 Then
            Call setArrayLines(sarr, Ny, Nx, Nz, "Y", "X", "Z", nL, s1, qFlag)
            If nL < nLines Then
                Call copy2DSingleArray(s1, sLimits, qFlag)
                nLines = nL
            End If
            If nLines > 1 Then
                Call setArrayLines(sarr, Nz, Nx, Ny, "Z", "X", "Y", nL, s1, qFlag)
                If nL < nLines Then
                    Call copy2DSingleArray(s1, sLimits, qFlag)
                    nLines = nL
                End If
            End If
        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - processArrayToLines", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Collapses the flat array sarr, read with the first axis varying fastest, into runs of equal
    ''' values along that axis, one sLimits entry per run. Each entry has seven rows: low and high
    ''' indices for x (rows 0 and 1), y (2 and 3) and z (4 and 5), then the value (row 6). Z1, z2
    ''' and z3 name the axes that N1, N2 and N3 stand for, so the indices land in the matching rows.
    ''' When sarr is shorter than N1*N2*N3, or that product is zero, sLimits is left as given and
    ''' nCount is 0.
    ''' </summary>
    Public Sub setArrayLines(ByRef sarr() As Single, ByRef N1 As Integer, ByRef N2 As Integer, ByRef N3 As Integer, ByRef Z1 As String, ByRef z2 As String, _
                                ByRef z3 As String, ByRef nCount As Integer, ByRef sLimits(,) As Single, ByRef qOK As Boolean)
        '
        'This routine processes a single array in Eclipse order to generate limits for
        'uniform regions in the array
        '
        Dim m As Integer
        Dim i As Integer
        Dim jz1 As Integer
        Dim iz1 As Integer
        Dim iLimit As Integer
        Dim j As Integer
        Dim k As Integer
        Dim jk As Integer
        Dim iTemp13(2) As Integer
        Dim iTemp46(2) As Integer
        Dim ipos As Integer
        Dim ic As Integer
        Dim jc As Integer
        Dim iJmp As Integer
        Dim ij As Integer
        Dim ijk As Integer
        Dim nTotal As Integer
        Dim nL As Integer
        Dim sCurrent As Single
        Dim ix As Integer
        Dim iy As Integer
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        nL = 0
        Z1 = Z1.ToUpper
        z2 = z2.ToUpper
        z3 = z3.ToUpper

        iJmp = N1 * N2
        nTotal = iJmp * N3
        ijk = UBound(sarr) + 1
        If ijk >= nTotal And nTotal > 0 Then
            ReDim sLimits(6, 99)
            ' iTemp13 and iTemp46 hold the 1-based low and high rows for the first, second and
            ' third axis. With Z1 "Y" and z2 "X", the first axis writes rows 3 and 4 and the
            ' second axis rows 1 and 2.
            If Z1 = "X" Then
                iTemp13(0) = 1 'set up bounding indices
                iTemp46(0) = 2
                If z2 = "Y" Then
                    iTemp13(1) = 3
                    iTemp46(1) = 4
                    iTemp13(2) = 5
                    iTemp46(2) = 6
                Else
                    iTemp13(1) = 5
                    iTemp46(1) = 6
                    iTemp13(2) = 3
                    iTemp46(2) = 4

                End If

            ElseIf Z1 = "Y" Then
                iTemp13(0) = 3 'set up bounding indices
                iTemp46(0) = 4
                If z2 = "X" Then
                    iTemp13(1) = 1
                    iTemp46(1) = 2
                    iTemp13(2) = 5
                    iTemp46(2) = 6
                Else
                    iTemp13(1) = 5
                    iTemp46(1) = 6
                    iTemp13(2) = 1
                    iTemp46(2) = 2
                End If
            ElseIf Z1 = "Z" Then
                iTemp13(0) = 5 'set up bounding indices
                iTemp46(0) = 6
                If z2 = "X" Then
                    iTemp13(1) = 1
                    iTemp46(1) = 2
                    iTemp13(2) = 3
                    iTemp46(2) = 4
                Else
                    iTemp13(1) = 3
                    iTemp46(1) = 4
                    iTemp13(2) = 1
                    iTemp46(2) = 2
                End If
            End If
            '
            For m = 1 To N3
                jk = (m - 1) * iJmp
                iz1 = m
                jz1 = m
                For k = 1 To N2
                    ix = (k - 1) * N1 + jk
                    ic = 1
                    jc = 1
                    iy = k
                    ij = k
                    sCurrent = sarr(ix)

                    ' A row of five values 1 1 2 2 2 along X, at second and third index 1, gives
                    ' two entries: columns 1 to 2 with value 1, and columns 3 to 5 with value 2.
                    For j = 1 To N1
                        ipos = j + ix
                        If sarr(ipos - 1) = sCurrent Then
                            jc = j
                        Else
                            ' A run is written when the value changes, and runs whose value is
                            ' -99999 are not recorded. Capacity grows by about 100 entries at a
                            ' time as needed.
                            If sCurrent <> -99999 Then
                                nL = nL + 1
                                If nL > UBound(sLimits, 2) + 1 Then
                                    ReDim Preserve sLimits(6, nL + 100)
                                End If
                                sLimits(iTemp13(0) - 1, nL - 1) = ic
                                sLimits(iTemp46(0) - 1, nL - 1) = jc
                                sLimits(iTemp13(1) - 1, nL - 1) = iy
                                sLimits(iTemp46(1) - 1, nL - 1) = ij
                                sLimits(iTemp13(2) - 1, nL - 1) = iz1
                                sLimits(iTemp46(2) - 1, nL - 1) = jz1
                                sLimits(6, nL - 1) = sCurrent
                            End If
                            sCurrent = sarr(ipos - 1)
                            ic = j
                            jc = j

                        End If
                    Next j
                    ' The run still open at the end of the row is written after the loop.
                    If sCurrent <> -99999 Then
                        nL = nL + 1
                        If nL > UBound(sLimits, 2) Then
                            ReDim Preserve sLimits(6, nL + 100)
                        End If
                        sLimits(iTemp13(0) - 1, nL - 1) = ic
                        sLimits(iTemp46(0) - 1, nL - 1) = jc
                        sLimits(iTemp13(1) - 1, nL - 1) = iy
                        sLimits(iTemp46(1) - 1, nL - 1) = ij
                        sLimits(iTemp13(2) - 1, nL - 1) = iz1
                        sLimits(iTemp46(2) - 1, nL - 1) = jz1
                        sLimits(6, nL - 1) = sCurrent

                    End If

                Next k
            Next m
            '
            If nL > 0 Then
                ' The list is cut to nL entries, or to a single empty entry when nothing was
                ' recorded, in which case nCount reports 0.
                If nL < nTotal Then
                    ReDim Preserve sLimits(6, nL - 1)
                End If
            Else
                ReDim sLimits(6, 0)
            End If
        End If

        nCount = nL
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - setArrayLines", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Writes one table's pointers into column iTable-1 of iTab: row 0 valid flag, 1 start, 2 end,
    ''' 3 end-of-table line, 4 data flag and 6 base table. iTab grows when iTable is beyond its
    ''' slots, and row 5 is not written. Flags are stored through CInt, so True becomes -1 and False
    ''' 0, which getTablePointers turns back with CBool.
    ''' </summary>
    Public Sub setTablePointers(ByRef iStart As Integer, ByRef iEnd As Integer, ByRef iEOT As _
                                Integer, ByRef qValid As Boolean, ByRef qData As Boolean, ByRef iBaseTable As _
                                Integer, ByRef iTable As Integer, ByRef iTab(,) As Integer, ByRef qOK As Boolean)
        '
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        If iTable > UBound(iTab, 2) + 1 Then
            ReDim Preserve iTab(6, iTable - 1)
        End If
        iTab(1, iTable - 1) = iStart
        iTab(2, iTable - 1) = iEnd
        iTab(0, iTable - 1) = CInt(qValid)
        iTab(3, iTable - 1) = iEOT
        iTab(4, iTable - 1) = CInt(qData)
        iTab(6, iTable - 1) = iBaseTable
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - setTablePointers", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Reads back the six values that setTablePointers stores for slot iTable-1, converting the
    ''' flag rows with CBool, so any nonzero value reads as True. An iTable below 1 or beyond the
    ''' slots raises an error, leaving qOK False.
    ''' </summary>
    Public Sub getTablePointers(ByRef iTable As Integer, ByRef iTab(,) As Integer, ByRef iStart As Integer, ByRef iEnd As _
                                Integer, ByRef iEOT As Integer, ByRef qValid As Boolean, ByRef qData As Boolean, ByRef _
                                iTableBase As Integer, ByRef qOK As Boolean)
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        iStart = iTab(1, iTable - 1)
        iEnd = iTab(2, iTable - 1)
        qValid = CBool(iTab(0, iTable - 1))
        iEOT = iTab(3, iTable - 1)
        qData = CBool(iTab(4, iTable - 1))
        iTableBase = iTab(6, iTable - 1)
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - getTablePointers", qFlag)
        Resume ExitHere
    End Sub
    
    ''' <summary>
    ''' Run-length encodes sarr into strings: a run of equal values becomes "count*value", a lone
    ''' value its plain text, and no run is longer than MaxRepeatCount_G. The output is sized to the
    ''' input first and then trimmed to the entries produced.
    ''' </summary>
    Public Sub compressEclipseArray(ByRef sarr() As Single, ByRef zArr() As String, ByRef qOK As Boolean)
        ' string.ToString() does not appear to preserve the full value
        Dim jj As Integer
        Dim jL As Integer
        Dim nL As Integer
        Dim nC As Integer
        Dim zT As String
        Dim VarCheck As Single
        Dim qFlag As Boolean
        qOK = False
        On Error GoTo ErrorHandler
        nL = UBound(sarr) + 1
        On Error Resume Next
        ReDim zArr(nL - 1)
        nC = 0
        nC = UBound(zArr) + 1
        ' A zero-length input leaves zArr empty with upper bound -1, so nC reads 0 and the routine
        ' returns with qOK True.
        If nC = 0 Then
            qOK = True
            Exit Sub
        End If
        On Error GoTo ErrorHandler
        nC = 0
        jj = 1
        VarCheck = sarr(0)
        If nL > 1 Then
            For jL = 2 To nL
                ' A value joins the current run only while the run is shorter than
                ' MaxRepeatCount_G. Input 4, 4, 4, 7 with a cap of 5 gives "3*4", "7"; with a cap
                ' of 2 it gives "2*4", "4", "7".
                If sarr(jL - 1) = VarCheck And jj < MaxRepeatCount_G Then
                    jj = jj + 1
                Else
                    If jj > 1 Then
                        zT = jj.ToString() & "*" & VarCheck.ToString
                    Else
                        zT = VarCheck.ToString
                    End If
                    nC = nC + 1
                    zArr(nC - 1) = zT
                    VarCheck = sarr(jL - 1)
                    jj = 1
                End If
            Next jL
            ' The last run is flushed after the loop, so it is never lost.
            If jj > 1 Then
                zT = jj.ToString() & "*" & VarCheck.ToString
            Else
                zT = VarCheck.ToString
            End If
            nC = nC + 1
            zArr(nC - 1) = zT
        Else
            nC = 1
            zArr(nC - 1) = sarr(0).ToString()
        End If
        If nC < nL Then
            On Error Resume Next
            ReDim Preserve zArr(nC - 1)
            nC = 0
            nC = UBound(zArr) + 1
            If nC = 0 Then
                zArr = Nothing
                qOK = True
                Exit Sub
            End If
            On Error GoTo ErrorHandler
        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - compressEclipseArray", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Applies the same run-length encoding as compressEclipseArray to Double values; with
    ''' MaxRepeatCount_G above 2, the input 4, 4, 7 gives "2*4", "7".
    ''' </summary>
    Public Sub compressDoubleEclipseArray(ByRef dArr() As Double, ByRef zArr() As String, ByRef qOK As Boolean)
        ' string.ToString() does not appear to preserve the full value
        Dim jj As Integer
        Dim jL As Integer
        Dim nL As Integer
        Dim nC As Integer
        Dim zT As String
        Dim VarCheck As Double
        Dim qFlag As Boolean
        qOK = False
        On Error GoTo ErrorHandler
        nL = UBound(dArr) + 1
        On Error Resume Next
        ReDim zArr(nL - 1)
        nC = 0
        nC = UBound(zArr) + 1
        If nC = 0 Then
            qOK = True
            Exit Sub
        End If
        On Error GoTo ErrorHandler
        nC = 0
        jj = 1
        VarCheck = dArr(0)
        If nL > 1 Then
            For jL = 2 To nL
                If dArr(jL - 1) = VarCheck And jj < MaxRepeatCount_G Then
                    jj = jj + 1
                Else
                    If jj > 1 Then
                        zT = jj.ToString() & "*" & VarCheck.ToString
                    Else
                        zT = VarCheck.ToString
                    End If
                    nC = nC + 1
                    zArr(nC - 1) = zT
                    VarCheck = dArr(jL - 1)
                    jj = 1
                End If
            Next jL
            If jj > 1 Then
                zT = jj.ToString() & "*" & VarCheck.ToString
            Else
                zT = VarCheck.ToString
            End If
            nC = nC + 1
            zArr(nC - 1) = zT
        Else
            nC = 1
            zArr(nC - 1) = dArr(0).ToString()
        End If
        If nC < nL Then
            On Error Resume Next
            ReDim Preserve zArr(nC - 1)
            nC = 0
            nC = UBound(zArr) + 1
            If nC = 0 Then
                zArr = Nothing
                qOK = True
                Exit Sub
            End If
            On Error GoTo ErrorHandler
        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - compressDoubleEclipseArray", qFlag)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Overwrites the keyword line found through getEclipseKeywordLimits with a marker and blanks
    ''' each of its data lines.
    ''' </summary>
    Public Sub eraseEclipseData(ByRef iPos As Integer, ByRef qOK As Boolean)
        'This routine sets a keyword command to skip, I.E. pre-processed
        Dim i As Integer
        Dim ie As Integer
        Dim ic As Integer
        Dim nL As Integer
        Dim qFlag As Boolean
        qOK = False
        On Error GoTo ErrorHandler
        Call getEclipseKeywordLimits(iPos, ic, i, ie, nL, qFlag)
        If ic > 0 Then
            zEclipse_AG(ic - 1) = "2"
        End If
        ' Data lines are cleared only when the range starts after the keyword line. A keyword
        ' without data lines gets back its own line as the range, and that line has just been
        ' overwritten above.
        If nL > 0 And i > ic Then
            For i = i To ie
                zEclipse_AG(i - 1) = ""
            Next i
        End If
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - eraseEclipseData", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Applies eraseEclipseData only to COORD and ZCORN; any other keyword returns with qOK True
    ''' and nothing changed.
    ''' </summary>
    Public Sub eraseDirect(ByRef zKey As String, ByRef iPos As Integer, ByRef qOK As Boolean)
        'This routine sets a keyword command to skip, 

        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If zKey = "COORD" Or zKey = "ZCORN" Then
            Call eraseEclipseData(iPos, qFlag)
        End If
        '
        '
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - eraseDirect", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' For a PVT table, records column 1 of the first and last rows in PresMin_G and PresMax_G,
    ''' which assumes ascending rows. Then any column 2 entry whose Val is zero or negative,
    ''' including text that Val reads as 0, becomes "0" in row 1 and "*INT" elsewhere. Since Val of
    ''' "*INT" is 0, a second pass writes the same values again.
    ''' </summary>
    Public Sub checkTableLimits(ByRef zName As String, ByRef zTable(,) As String, ByRef qOK As Boolean)
        '
        Dim i As Integer
        Dim nj As Integer
        Dim qFlag As Boolean
        '
        qOK = False
        On Error GoTo ErrorHandler
        nj = UBound(zTable, 2) + 1
        If zName = "PVT" Then
            PresMin_G = Val(zTable(0, 0))
            PresMax_G = Val(zTable(0, nj - 1))
        End If

        For i = 1 To nj
            If Val(zTable(1, i - 1)) = 0 Or Val(zTable(1, i - 1)) < 0 Then
                If i = 1 Then
                    zTable(1, i - 1) = "0"
                Else
                    zTable(1, i - 1) = "*INT"
                End If
            End If
        Next i
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - checkTableLimits", qFlag)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' For SGOF, SLGOF, SWOF and SWOFIMB, adds rows at x values close to where column 2 or column 3
    ''' reaches zero. Column 1 goes into c, column 2 into e and column 3 into f. Up to two x values
    ''' are chosen in a and merged with c by createCompositeVector into b. Every b value not already
    ''' in c becomes a new row holding that x and "*INT" in every other column. Other table names
    ''' return at once with qOK False.
    ''' </summary>
    Public Sub addExtraRowTable(ByRef zName As String, ByRef zTable(,) As String, ByRef nRows As Integer, ByRef nCols As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim jT As Integer
        Dim iT As Integer
        Dim iSt As Integer
        Dim jS As Integer
        Dim nTotal As Integer
        Dim iG As Integer
        Dim a() As Double = New Double(0) {}
        Dim b() As Double = New Double(0) {}
        Dim c() As Double = New Double(0) {}
        Dim d() As Double = New Double(0) {}
        Dim e() As Double = New Double(0) {}
        Dim f() As Double = New Double(0) {}
        Dim qOrdered As Boolean
        Dim qInt As Boolean
        Dim a1() As Double = New Double(1) {}
        Dim a2() As Double = New Double(1) {}
        Dim iR1() As Integer
        Dim iR2() As Integer
        Dim j1 As Integer
        Dim k1 As Integer
        Dim jC1 As Integer

        Dim jC As Integer
        Dim n1 As Integer
        Dim n2 As Integer
        Dim x1(1) As Double
        Dim y1(1) As Double
        Dim x(1) As Double
        Dim y(1) As Double
        Dim qFlag As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        If zName = "SGOF" Or zName = "SLGOF" Or zName = "SWOF" Or zName = "SWOFIMB" Then
            Call getTableColumnValues(zTable, 1, c, qFlag)
            Call getTableColumnValues(zTable, 2, e, qFlag)
            Call getTableColumnValues(zTable, 3, f, qFlag)
            iG = UBound(zTable, 1) + 1
            If zName = "SGOF" Or zName = "SWOF" Then
                ' a(0) is the x of the last row whose column 2 value is 0 and not "*". It gains
                ' 0.01 when the next row's x is more than 0.01 away. With x 0.1, 0.2, 0.5 and
                ' column 2 at 0 for 0.1 and 0.2, a(0) is 0.2 and then 0.21.
                For i = 1 To nRows
                    If e(i - 1) = 0 Then
                        If zTable(1, i - 1) <> "*" Then
                            a(0) = c(i - 1)
                            iSt = i
                        End If
                    End If
                Next i
                If Math.Abs(a(0) - c(iSt)) > 0.01 Then
                    a(0) = a(0) + 0.01
                End If
                ' And binds tighter than Or, so the second point is sought for SGOF with more than
                ' two columns or SWOF with more than three. a(1) is the x of the first row with
                ' column 3 at 0, and it loses 0.01 when the previous row's x is more than 0.01
                ' away.
                If zName = "SGOF" And iG > 2 Or zName = "SWOF" And iG > 3 Then
                    For i = 1 To nRows
                        If f(i - 1) = 0 Then
                            If zTable(2, i - 1) <> "*" Then
                                ReDim Preserve a(1)
                                a(1) = c(i - 1)
                                iSt = i

                                Exit For
                            End If
                        End If
                    Next i
                    If Math.Abs(a(1) - c(iSt - 2)) > 0.01 Then
                        a(1) = a(1) - 0.01
                    End If
                End If
            End If
            ' SLGOF takes the same two points with the columns swapped: the last zero of column 3
            ' gives a(0), and the first zero of column 2 gives a(1). SWOFIMB below does the same.
            If zName = "SLGOF" Then
                For i = 1 To nRows
                    If f(i - 1) = 0 Then
                        If zTable(1, i - 1) <> "*" Then
                            a(0) = c(i - 1)
                            iSt = i
                        End If
                    End If
                Next i
                If Math.Abs(a(0) - c(iSt)) > 0.01 Then
                    a(0) = a(0) + 0.01
                End If
                For i = 1 To nRows
                    If e(i - 1) = 0 Then
                        If zTable(2, i - 1) <> "*" Then
                            ReDim Preserve a(1)
                            a(1) = c(i - 1)
                            iSt = i

                            Exit For
                        End If
                    End If
                Next i
                If Math.Abs(a(1) - c(iSt - 2)) > 0.01 Then
                    a(1) = a(1) - 0.01
                End If
            End If
            If zName = "SWOFIMB" Then
                For i = 1 To nRows
                    If f(i - 1) = 0 Then
                        If zTable(1, i - 1) <> "*" Then
                            a(0) = c(i - 1)
                            iSt = i
                        End If
                    End If
                Next i
                If Math.Abs(a(0) - c(iSt)) > 0.01 Then
                    a(0) = a(0) + 0.01
                End If
                For i = 1 To nRows
                    If e(i - 1) = 0 Then
                        If zTable(2, i - 1) <> "*" Then
                            ReDim Preserve a(1)
                            a(1) = c(i - 1)
                            iSt = i

                            Exit For
                        End If
                    End If
                Next i
                If Math.Abs(a(1) - c(iSt - 2)) > 0.01 Then
                    a(1) = a(1) - 0.01
                End If
            End If

            jS = nRows
            Call createCompositeVector(a, c, b, nRows, qFlag)
            iT = UBound(b) + 1
            ReDim iR1(iT - 1)
            ReDim iR2(iT - 1)
            'Find straddle points
            For i = 1 To iT
                ' Each composite x must find straddling rows in c. The first failure returns with
                ' qOK False, before zTable has been changed.
                Call findStraddlePoints(b(i - 1), c, iR1(i - 1), iR2(i - 1), qFlag)
                If qFlag = False Then
                    Exit Sub

                End If

            Next i
            ' The table grows to one row per composite value, and iSt tracks the rows filled so
            ' far, starting from the original count.
            ReDim Preserve zTable(nCols - 1, iT - 1)
            iSt = jS
            For i = 1 To iT
                qInt = False
                For j = 1 To jS
                    ' Membership is tested by exact equality with the original column 1 values.
                    If c(j - 1) = b(i - 1) Then
                        qInt = True
                        Exit For
                    End If
                Next j
                ' Rows i to iSt are shifted down one place in every column before row i is
                ' written, so the new rows follow the order of b. If b is 0.1, 0.2, 0.21, 0.5, the
                ' row for 0.21 becomes row 3 and the old row 3 moves to row 4.
                If qInt = False Then
                    For jC = 1 To nCols
                        For jC1 = iSt To i Step -1
                            zTable(jC - 1, jC1) = zTable(jC - 1, jC1 - 1)
                        Next jC1
                    Next jC
                    iSt = iSt + 1
                    zTable(0, i - 1) = CStr(b(i - 1))
                    For jC = 2 To nCols
                        zTable(jC - 1, i - 1) = "*INT"
                    Next jC
                End If
            Next i
        Else
            Exit Sub
        End If

        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:
        Call DataImporterDebug("DEBUG", Err.Description & " in getEclipseData - addExtraRowTable", qFlag)
        Resume ExitHere
    End Sub

End Module
