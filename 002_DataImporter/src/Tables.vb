''' <summary>
''' Works on tables held as two-dimensional string arrays, where the first index is the column and
''' the second is the row, and callers number columns from 1. getTableColumn, putTableColumn,
''' getTableColumnValues and putTableColumnValues move single columns between a table and a
''' one-dimensional array. The other routines build on these to clamp, expand defaults, resample,
''' rescale, sort and perturb columns, and TableFormat turns computed numbers back into table text.
''' Each Sub sets its qOK flag to False first and sets it to True only on its normal exit path. A
''' runtime error jumps to a handler that logs the error with the routine's name through
''' DataImporterDebug and then resumes at finish, so qOK stays False.
''' </summary>
Module Tables
    ''' <summary>
    ''' Clamps the numeric entries of zCol in place against the bounds given as strings. An empty
    ''' zLow or zHigh means that side is not checked, and entries that are not numeric are skipped.
    ''' qChange reports whether any entry was replaced.
    ''' </summary>
    Public Sub checkTableColumn(ByRef zLow As String, ByRef zHigh As String, ByRef zDefault As String, ByRef zCol() As String, ByRef qChange As Boolean, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim dPMin, dPMax, dp As Double
        Dim i, n As Integer
        Dim qX As Boolean

        qChange = False
        n = UBound(zCol) + 1

        If Not String.IsNullOrEmpty(zLow) And Not String.IsNullOrEmpty(zHigh) Then   ' check both high and low
            dPMin = Val(zLow)
            dPMax = Val(zHigh)
            ' A zero lower bound is raised to 1E-10, so entries equal to zero also count as below
            ' the bound and get replaced.
            If dPMin = 0 Then dPMin = 0.0000000001
            For i = 1 To n
                If IsNumeric(zCol(i - 1)) Then
                    dp = Val(zCol(i - 1))
                    If dp < dPMin Then
                        ' A low entry takes zLow when there is no default or it is the first row;
                        ' otherwise it copies the row above, which was already corrected. Example
                        ' with zLow "0.1", zHigh "1", zDefault "0.9": {"0.05","0.5","0.02","2"}
                        ' becomes {"0.1","0.5","0.5","0.9"}.
                        If zDefault = "" Or i = 1 Then
                            zCol(i - 1) = zLow
                        Else
                            zCol(i - 1) = zCol(i - 2)
                        End If
                        qChange = True
                    ElseIf dp > dPMax Then
                        ' A high entry takes zHigh when zDefault is empty and zDefault otherwise,
                        ' whereas a low entry never takes zDefault.
                        If zDefault = "" Then
                            zCol(i - 1) = zHigh
                        Else
                            zCol(i - 1) = zDefault
                        End If
                        qChange = True
                    End If
                End If
            Next i
        Else
            If Not String.IsNullOrEmpty(zLow) Then ' check low value only
                dPMin = Val(zLow)
                If dPMin = 0 Then dPMin = 0.0000000001
                For i = 1 To n
                    If IsNumeric(zCol(i - 1)) Then
                        dp = Val(zCol(i - 1))
                        If dp < dPMin Then
                            If zDefault = "" Or i = 1 Then
                                zCol(i - 1) = zLow
                            Else
                                zCol(i - 1) = zCol(i - 2)
                            End If
                            qChange = True
                        End If
                    End If
                Next i
            Else
                If Not String.IsNullOrEmpty(zHigh) Then     ' check high value only
                    dPMax = Val(zHigh)
                    For i = 1 To n
                        If IsNumeric(zCol(i - 1)) Then
                            dp = Val(zCol(i - 1))
                            If dp > dPMax Then
                                If zDefault = "" Then
                                    zCol(i - 1) = zHigh
                                Else
                                    zCol(i - 1) = zDefault
                                End If
                                qChange = True
                            End If
                        End If
                    Next i
                End If
            End If
        End If

        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - checkTableColumn", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Rebuilds zTable so that column iColx holds the values of xNew and every other column is
    ''' interpolated at those x values between the two old rows that straddle each new x. The
    ''' table's column count is kept and its row count becomes the length of xNew.
    ''' </summary>
    Public Sub reSampleTable(ByRef xNew() As Double, ByRef iColx As Integer, ByRef zTable(,) As String, ByRef zPVTName As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim qX As Boolean
        Dim iFrom(), iTo() As Integer
        Dim n, index, i, nRowNew As Integer
        Dim dx As Double
        Dim dOld(0) As Double
        Dim dxold(), dyOld(), px As Double
        Dim dxCol(0), dyCol(0) As Double
        Dim zDX(,) As String

        ReDim dxold(1)
        ReDim dyOld(1)
        ' The table is passed through processEclipseTable first. If that fails, the routine
        ' returns with qOK still False and the table is not resampled.
        getEclipseData.processEclipseTable(zTable, qX)
        If Not qX Then Exit Sub

        n = UBound(zTable, 1) + 1
        nRowNew = UBound(xNew) + 1
        getTableColumnValues(zTable, iColx, dxCol, qX)   ' get input x values from the table column to be replaced 
        If Not qX Then Exit Sub

        ReDim iFrom(nRowNew - 1)
        ReDim iTo(nRowNew - 1)
        ReDim dOld(nRowNew - 1)
        For index = 1 To nRowNew
            ' iFrom and iTo receive 1-based row numbers into dxCol, which is why they are read
            ' below with a subtracted 1.
            findStraddlePoints(xNew(index - 1), dxCol, iFrom(index - 1), iTo(index - 1), qX)
            If Not qX Then Exit Sub
        Next index    ' index
        ReDim zDX(n - 1, nRowNew - 1)

        ' The x column is written from xNew as it is, not interpolated.
        putTableColumnValues(xNew, iColx, zDX, qX)    ' put new column into the new table
        If Not qX Then Exit Sub

        For i = 1 To n  ' cycle thru each column of the table and interpolate on x
            If i = iColx Then GoTo nextOne1
            getTableColumnValues(zTable, i, dyCol, qX)
            If Not qX Then Exit Sub
            For index = 1 To nRowNew
                dx = xNew(index - 1)
                dxold(0) = dxCol(iFrom(index - 1) - 1)
                dxold(1) = dxCol(iTo(index - 1) - 1)
                dyOld(0) = dyCol(iFrom(index - 1) - 1)
                dyOld(1) = dyCol(iTo(index - 1) - 1)
                ' Identical bracketing x values would give a zero-width interval, so the y at
                ' iFrom is taken as it is.
                If dxold(0) = dxold(1) Then
                    px = dyOld(0)
                Else
                    If dx = dxold(0) Then
                        px = dyOld(0)
                    ElseIf dx = dxold(1) Then
                        px = dyOld(1)
                    Else
                        ' And binds tighter than Or, so this selects column 3 of PVTG or column 2
                        ' of PVDG. For these columns the reciprocals of the two y values are
                        ' interpolated and the result is inverted back, so it differs from
                        ' interpolating y directly.
                        If zPVTName = "PVTG" And i = 3 Or zPVTName = "PVDG" And i = 2 Then
                            dyOld(0) = 1 / dyOld(0)
                            dyOld(1) = 1 / dyOld(1)
                            Call PolyInterpolate(dxold, dyOld, dx, px, 0, qX)
                            px = 1 / px
                            If Not qX Then Exit Sub
                        ElseIf zPVTName = "SWOFIMB" And i = 4 Then
                            ' For column 4 of SWOFIMB, an x beyond the upper bracket keeps that
                            ' bracket's y rather than going through PolyInterpolate.
                            If dx > dxold(1) Then
                                px = dyOld(1)
                            Else
                                Call PolyInterpolate(dxold, dyOld, dx, px, 0, qX)
                                If Not qX Then Exit Sub
                            End If
                        Else
                            Call PolyInterpolate(dxold, dyOld, dx, px, 0, qX)
                            If Not qX Then Exit Sub
                        End If
                    End If
                End If
                ' dOld is reused for every column; each pass overwrites all nRowNew entries before
                ' the column is written.
                dOld(index - 1) = px
            Next index
            putTableColumnValues(dOld, i, zDX, qX)
            If Not qX Then Exit Sub
nextOne1:
        Next i  ' each column of the table

        ' The original table is replaced only after every column has been built in zDX, so an
        ' early exit leaves zTable unchanged.
        ReDim zTable(n - 1, nRowNew - 1)
        For i = 1 To n
            For index = 1 To nRowNew
                zTable(i - 1, index - 1) = zDX(i - 1, index - 1)
            Next index
        Next i
        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - resampletable", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Copies column iColIn(k) of zInTable into column iColOut(k) of zOutTable for each k. iColOut
    ''' needs at least as many entries as iColIn.
    ''' </summary>
    Public Sub upDateTableColumns(ByRef iColIn() As Integer, ByRef zInTable(,) As String, ByRef iColOut() As Integer, ByRef zOutTable(,) As String, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo errorhandler

        Dim qX As Boolean
        Dim index, n As Integer
        n = UBound(iColIn) + 1

        For index = 1 To n
            ' The result of each single copy is not checked, so a column number out of range is
            ' skipped silently and the loop goes on.
            upDateTableColumn(iColIn(index - 1), zInTable, iColOut(index - 1), zOutTable, qX)
        Next index

        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - updatetableColumns", qX)
        Resume finish

    End Sub

    ''' <summary>
    ''' Copies one column between tables. The put step runs only if the get step found the column,
    ''' and qOK becomes True in either case.
    ''' </summary>
    Public Sub upDateTableColumn(ByRef iColIn As Integer, ByRef zInTable(,) As String, ByRef iColOut As Integer, ByRef zOutTable(,) As String, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo errorhandler

        Dim qX As Boolean
        Dim zCol(0) As String

        getTableColumn(zInTable, iColIn, zCol, qX)
        If qX Then
            putTableColumn(zCol, iColOut, zOutTable, qX)
        End If

        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - updatetableColumn", qX)
        Resume finish
    End Sub


    ''' <summary>
    ''' Passes each numeric entry of column iCol through modifyValue with the four coefficients and
    ''' stores the new value as text produced by TableFormat.
    ''' </summary>
    Public Sub modifyTableColumn(ByRef aCoef As Double, ByRef bCoef As Double, ByRef cCoef As Double, ByRef dCoef As Double, ByRef iCol As Integer, ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim qX As Boolean
        Dim r As Double
        Dim colz(0) As String
        Dim n, m As Integer
        Dim qChange As Boolean
        qChange = False
        getTableColumn(zTable, iCol, colz, qX)
        m = UBound(colz) + 1
        For n = 1 To m
            If IsNumeric(colz(n - 1)) = True Then
                r = Val(colz(n - 1))
                modifyValue(aCoef, bCoef, cCoef, dCoef, r, qX)
                ' Only values for which modifyValue reports success are replaced.
                If qX Then
                    qChange = True
                    colz(n - 1) = TableFormat(r)
                End If
            End If
        Next n

        ' The table is written back only when at least one entry changed.
        If qChange Then
            putTableColumn(colz, iCol, zTable, qX)
        End If

        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - modifytableColumn", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Replaces column 3 with a small ramp that follows the position of each row's column-1 value
    ''' between the first and last rows.
    ''' </summary>
    Public Sub modifyZeroColumn(ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim qX As Boolean
        Dim r As Double
        Dim colz(0), colx(0) As String
        Dim n, m As Integer
        Dim qChange As Boolean
        qChange = False
        getTableColumn(zTable, 3, colz, qX)
        getTableColumn(zTable, 1, colx, qX)
        m = UBound(colz) + 1
        ' The ramp is applied only when the first entry of column 3 is zero and the first and last
        ' entries of column 1 differ.
        If Val(colz(0)) = 0 And Val(colx(m - 1)) <> Val(colx(0)) Then qChange = True
        If qChange Then
            For n = 1 To m
                ' The ramp runs from 0.0001 at the first row down to 0 at the last. The string
                ' entries are converted to Double implicitly here, not through Val. Example:
                ' column 1 {0, 0.5, 1} gives {"0.0001000", "0.0000500", "0"}.
                r = 0.0001 - 0.0001 * (colx(n - 1) - colx(0)) / (colx(m - 1) - colx(0))
                colz(n - 1) = TableFormat(r)
            Next n
        End If

        If qChange Then
            putTableColumn(colz, 3, zTable, qX)
        End If

        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - modifyZeroColumn", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Reads column iCol as Doubles. dCol is resized to the row count only when iCol is in range;
    ''' otherwise it is left as it was and qOK stays False.
    ''' </summary>
    Public Sub getTableColumnValues(ByRef zTable(,) As String, ByRef iCol As Integer, ByRef dCol() As Double, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim n, i As Integer
        Dim qX As Boolean

        n = UBound(zTable, 2) + 1
        i = UBound(zTable, 1) + 1
        If iCol > 0 And iCol <= i Then
            ReDim dCol(n - 1)
            For i = 1 To n
                ' Val reads the leading number of the text and gives 0 for text such as "*".
                dCol(i - 1) = Val(zTable(iCol - 1, i - 1))
            Next i

            qOK = True
        End If

finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - gettableColumnValues", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Runs processColumnDefaults on every column and writes back only the columns it changed.
    ''' </summary>
    Public Sub processTableDefaults(ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim qdef, qX As Boolean
        Dim zCol(0) As String
        Dim i, n As Integer

        n = UBound(zTable, 1) + 1
        For i = 1 To n
            getTableColumn(zTable, i, zCol, qX)
            processColumnDefaults(zCol, qdef, qX)
            If qdef Then putTableColumn(zCol, i, zTable, qX)
        Next i

        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - processTableDefaults", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Copies column iCol into zCol, resized to the table's row count. A column number outside 1 to
    ''' the column count leaves zCol untouched and qOK False.
    ''' </summary>
    Public Sub getTableColumn(ByRef zTable(,) As String, ByRef iCol As Integer, ByRef zCol() As String, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo errorhandler

        Dim n, i As Integer
        Dim qX As Boolean

        n = UBound(zTable, 2) + 1
        i = UBound(zTable, 1) + 1
        If iCol > 0 And iCol <= i Then
            ReDim zCol(n - 1)
            For i = 1 To n
                zCol(i - 1) = zTable(iCol - 1, i - 1)
            Next i
            qOK = True
        End If

finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - getTableColumn", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Expands "*" placeholders in a column. Columns that start with "*" or end with "*" are
    ''' filled; any other column is left as it is.
    ''' </summary>
    Public Sub processColumnDefaults(ByRef zCol() As String, ByRef qChange As Boolean, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo errorhandler

        Dim n, i, startDef As Integer
        Dim qX As Boolean

        n = UBound(zCol) + 1
        qChange = False
        ' A leading "*" sets every row to "0", even rows that hold numbers.
        If zCol(0) = "*" Then
            For i = 1 To n
                zCol(i - 1) = "0"
            Next i
            qChange = True
        ElseIf zCol(n - 1) = "*" Then
            startDef = 1
            ' startDef ends on the last row before the first "*" found from row 2 on, and every
            ' later row is then overwritten with that row's value. Example: {"1","2","*","5","*"}
            ' becomes {"1","2","2","2","2"}.
            For i = 2 To n
                If zCol(i - 1) = "*" Then
                    Exit For
                End If
                startDef = i
            Next i
            For i = startDef + 1 To n
                zCol(i - 1) = zCol(startDef - 1)
            Next i
            qChange = True
        End If
        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - processColumnDefaults", qX)
        Resume finish

    End Sub

    ''' <summary>
    ''' Writes dCol into column iCol as unformatted ToString text, not through TableFormat. dCol
    ''' needs at least as many entries as the table has rows.
    ''' </summary>
    Public Sub putTableColumnValues(ByRef dCol() As Double, ByRef iCol As Integer, ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim n, i As Integer
        Dim qX As Boolean

        n = UBound(zTable, 2) + 1
        i = UBound(zTable, 1) + 1
        If iCol > 0 And iCol <= i Then
            For i = 1 To n
                ' Double.ToString follows the current culture, which InitGlobals sets so that the
                ' decimal separator is the period that Val reads.
                zTable(iCol - 1, i - 1) = dCol(i - 1).ToString
            Next i
            qOK = True
        End If

finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - puttableColumnValues", qX)
        Resume finish

    End Sub

    ''' <summary>
    ''' Writes zCol into column iCol over every row of the table. zCol needs at least as many
    ''' entries as there are rows, or the error handler ends the call with part of the column
    ''' written.
    ''' </summary>
    Public Sub putTableColumn(ByRef zCol() As String, ByRef iCol As Integer, ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim n, i As Integer
        Dim qX As Boolean

        n = UBound(zTable, 2) + 1
        i = UBound(zTable, 1) + 1

        If iCol > 0 And iCol <= i Then
            For i = 1 To n
                zTable(iCol - 1, i - 1) = zCol(i - 1)
            Next i
            qOK = True
        End If

finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - putTableColumn", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Formats a number for table output, choosing the layout by magnitude so that most values keep
    ''' about nine digits. On a runtime error the function returns Nothing.
    ''' </summary>
    Public Function TableFormat(ByRef dVal As Double) As String
        On Error GoTo errorhandler
        Dim n, i3, nLen As Integer
        Dim z As String
        Dim dVP As Double
        Dim qX As Boolean

        z = ""
        dVP = Math.Abs(dVal)
        If dVP = 0 Then
            z = "0"
        Else
            ' Whole numbers below a million go through Str, which puts a leading space before
            ' positive values; the Trim at the end removes it.
            If Fix(dVP) = dVP And dVP < 1000000 Then  ' number greater than a million displays in scientific notation
                z = Str(dVal)
            Else
                ' Magnitudes of a million or more, and nonzero ones below 1E-6, use scientific
                ' notation, for example 2500000 gives "2.500000E+06".
                If dVP >= 1000000 Or dVP < 0.000001 Then
                    z = dVal.ToString("0.000000E+00")
                Else
                    ' Each magnitude band gets a fixed pattern, for example 15.5 gives "15.500000"
                    ' and 123.456 gives "123.45600".
                    If dVP >= 100000 Then
                        z = dVal.ToString("000000.00")
                    Else
                        If dVP >= 10000 Then
                            z = dVal.ToString("00000.000")
                        Else
                            If dVP >= 1000 Then
                                z = dVal.ToString("0000.0000")
                            Else
                                If dVP >= 100 Then
                                    z = dVal.ToString("000.00000")
                                Else
                                    If dVP >= 10 Then
                                        z = dVal.ToString("00.000000")
                                    Else
                                        If dVP < 10 And dVP >= 1 Then
                                            ' A value from 1 to below 10 within 1E-5 of a whole
                                            ' number is shown as that whole number, for example
                                            ' 3.000004 gives "3". Fix truncates toward zero, so
                                            ' -2.000001 gives "-2".
                                            If Math.Abs(Fix(dVal) - dVal) < 0.00001 Then
                                                n = Fix(dVal)
                                                z = n.ToString
                                            Else
                                                z = dVal.ToString("0.0000000")
                                            End If
                                        Else
                                            z = dVal.ToString("0.0000000")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If String.IsNullOrEmpty(z) Then nLen = 0 Else nLen = z.Length

        If z.EndsWith(".") Then z = z.Insert(0, " ")
        i3 = InStr(z, ".")
        n = InStr(z, "E")
        ' InStr positions start at 1, so this branch runs when the period sits directly before the
        ' exponent letter; Remove then takes the period out.
        If i3 > 0 Then
            If i3 + 1 = n Then
                z = Remove(z, ".")
            End If
        End If

        TableFormat = z.Trim  'remove leading bank in the numeric format for the table

finish:
        Exit Function
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - TableFormat", qX)
        Resume finish

    End Function

    ''' <summary>
    ''' Copies zTable element by element into zCopy, resized to the same shape.
    ''' </summary>
    Public Sub CopyTable(ByRef zTable(,) As String, ByRef zCopy(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim irow, i As Integer
        Dim nCol, nRow As Integer
        Dim qX As Boolean

        nCol = UBound(zTable, 2) + 1
        nRow = UBound(zTable, 1) + 1

        ReDim zCopy(nRow - 1, nCol - 1)
        For i = 1 To nCol
            For irow = 1 To nRow
                zCopy(irow - 1, i - 1) = zTable(irow - 1, i - 1)
            Next irow
        Next i
        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - copytable", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Reorders the rows of zTable by the numeric values of column iCol, using the row order that
    ''' SortIndex returns.
    ''' </summary>
    Public Sub SortTable(ByRef iCol As Integer, ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim i, irow As Integer
        Dim dX() As Double
        Dim Ix() As Integer
        Dim nCol, nRow As Integer
        Dim zTCopy(,) As String
        Dim qX As Boolean

        ReDim dX(0)
        ReDim Ix(0)
        ReDim zTCopy(0, 0)

        nCol = UBound(zTable, 1) + 1
        nRow = UBound(zTable, 2) + 1

        getTableColumnValues(zTable, iCol, dX, qX)
        SortIndex(dX, Ix, qX)
        CopyTable(zTable, zTCopy, qX)

        ' Ix holds 1-based source rows, and each row is copied from the untouched copy so that
        ' rows are not overwritten while they are still being moved.
        For irow = 1 To nRow
            i = Ix(irow - 1)
            For iCol = 1 To nCol
                zTable(iCol - 1, irow - 1) = zTCopy(iCol - 1, i - 1)
            Next iCol
        Next irow
        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - SortTable", qX)
        Resume finish
    End Sub

    ''' <summary>
    ''' Replaces column iCol with a linear sequence that starts from its first value and ends at (1
    ''' + Frac) times that value. Tables with a single row are left unchanged.
    ''' </summary>
    Public Sub perturbTableColumn(ByRef iCol As Integer, ByRef Frac As Double, ByRef zTable(,) As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errorhandler

        Dim dpert, dX() As Double
        Dim nRow, irow As Integer
        Dim colz(0) As String
        Dim qX As Boolean

        ReDim dX(0)

        getTableColumn(zTable, iCol, colz, qX)   'modify this column
        nRow = UBound(colz) + 1
        If nRow > 1 Then
            ReDim dX(nRow - 1)
            dX(0) = Val(colz(0))
            ' Example: a first value of 100 with Frac 0.2 over 5 rows gives a step of 0.05, and
            ' the column becomes 100, 105, 110, 115, 120.
            dpert = Frac / (nRow - 1)
            For irow = 2 To nRow
                dX(irow - 1) = dX(0) * (1 + (irow - 1) * dpert)
            Next irow
            putTableColumnValues(dX, iCol, zTable, qX)
        End If
        qOK = True
finish:
        Exit Sub
errorhandler:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() + " in Tables - perturbtableColumn", qX)
        Resume finish
    End Sub

End Module
