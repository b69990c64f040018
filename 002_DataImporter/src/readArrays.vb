' Reads Eclipse-style keyword arrays from a text deck, or takes them from already loaded EGRID
' arrays, and expands repeat counts such as 3*0.2. It stores the results either as keyed property
' arrays in tArrayData_AG or as corner-point pillar (COORD) and depth (ZCORN) data in
' tCORNERDATA_AG. loadEclipseArray dispatches on the keyword. Each loader takes the current grid
' from Ecl2ImexGlobals.zGrid_G with its dimensions and active box, reads values through
' readEclipseSingleArray or readEclipseDoubleArray, and reports count mismatches through
' ArrayValueCount. It then places the values, copying a whole-grid box in one block and a partial
' box value by value. allocateCORNERDATA must run before corner data is written, and
' checkArrayData or checkEGRIDArrayData grow the shared tables in steps of 100 before each append.
' Every routine traps runtime errors, logs them through DataImporterDebug and ends early, leaving
' qOK False, or -1 from ArrayIndex.
Option Explicit On
Imports MemoryCopy.fromLibs
Module ReadArrays
    ''' <summary>
    ''' Reads one keyword's values from tFILETYPE into sArr, line by line. Reading stops at a lone
    ''' "/" line, at a data line that contains "/", or when ReadStatus returns False. nArr is the
    ''' expected count. nData returns the number of values seen, which can exceed nArr because
    ''' counting goes on after copying stops. If Line_Input reports termination, the sub returns at
    ''' once with qOK False.
    ''' </summary>
    Public Sub readEclipseSingleArray(ByRef nArr As Integer, ByRef tFILETYPE As FILETYPE, ByRef sArr() As Single, ByRef nData As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim iPos As Integer, iPosDiv As Integer
        Dim zBuffer As String, zLine As String, zData As String
        Dim z() As String
        Dim qLoop As Boolean, qCopy As Boolean, qTerm As Boolean
        Dim iLine As Integer, iCount As Integer, nRead As Integer, nChars As Integer
        Dim iCheck As Integer
        Dim qLocalFail As Boolean
        zBuffer = ""
        zLine = ""
        zData = ""
        ReDim z(0)
        qLoop = True
        qCopy = True
        iLine = 0
        nData = 0
        nRead = 0
        nChars = 0
        ' sArr is allocated for nArr values before any line is read, with the default flag set and
        ' -99999 passed as the default.
        AllocateSingleArray(nArr, True, -99999, sArr, qLocalFail)
        Do While qLoop
            zBuffer = Line_Input(tFILETYPE, qTerm)
            If (qTerm) Then
                Exit Sub
            End If
            ' Each line goes through readEclipseDataSet.processLine first. A result of exactly "/"
            ' is the keyword terminator and ends the loop without touching sArr.
            zLine = readEclipseDataSet.processLine(zBuffer)
            If zLine = "/" Then
                qLoop = False
            Else
                If checkIfCommentLine(zLine) Then
                Else
                    ' Only the text before the first "/" is data. For example, "1.0 2.0 /" yields
                    ' "1.0 2.0", while a line starting with "/" yields no data.
                    iPosDiv = InStr(1, zLine, "/")
                    If iPosDiv > 0 Then
                        If iPosDiv = 1 Then
                            zData = ""
                        Else
                            zData = zLine.Substring(0, iPosDiv - 1).Trim
                        End If
                    Else
                        zData = zLine.Trim
                    End If
                    If Not String.IsNullOrEmpty(zData) Then
                        ' iLine comes back from the split as a token count. When copying is on,
                        ' copyEclipseSingleArrayLine replaces it with the count after repeat
                        ' expansion and writes the values from offset nData. For example, "3*0.2
                        ' 1.5" gives 4.
                        SplitStringIntoArray(zData, "", iLine, z, qLocalFail)
                        If qCopy Then
                            copyEclipseSingleArrayLine(z, iLine, nData, sArr, qLocalFail)
                        End If
                        ' Copying stops once nArr values are held, but lines are still read and
                        ' counted so that ArrayValueCount can report excess data. Those later
                        ' lines add iLine as SplitStringIntoArray left it, because repeat
                        ' expansion happens only inside the copy routine.
                        nData = nData + iLine
                        If nData >= nArr Then
                            qCopy = False
                        End If
                    End If
                End If
            End If
            ' A slash on a data line ends the keyword after that line's values are taken. On
            ' comment or terminator lines iPosDiv keeps its previous value, and an earlier
            ' positive value would already have stopped the loop.
            If iPosDiv > 0 Then
                qLoop = False
                nChars = 99
            End If

            ' Setting nChars to 99 on the last pass makes the increment below reach 100. The
            ' progress bar is therefore refreshed once more before the loop ends.
            If Not ReadStatus(tFILETYPE) Then
                qLoop = False
                nChars = 99
            End If
            If Not qSilent_G Then
                nChars = nChars + 1
                If Not String.IsNullOrEmpty(zBuffer) Then
                    nRead = nRead + zBuffer.Length
                End If
                Math.DivRem(nChars, 100, iCheck)
                If iCheck = 0 Then
                    PercentUpdate.UpdatePercentBar(tFILETYPE.iPos, tFILETYPE.FileLength, True, frmECL, "")
                    nRead = 0
                End If
            End If
        Loop
        ' qOK reports only that the loop finished. Failures of the helper calls stay in qLocalFail
        ' and are not passed on.
        qOK = True
Exit_Renamed:
        Exit Sub

' A runtime error is logged, and the sub exits with qOK False and sArr and nData as they were at
' the time.
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseSingleArray", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Expands one line's tokens into sOut, starting at the zero-based offset iPos, following
    ''' Eclipse repeat notation. A plain token writes one value; "N*v" writes v into N consecutive
    ''' slots. nArr enters as the token count and leaves as the number of values written. iPos
    ''' itself is not advanced; the caller adds nArr to it. Writing past the end of sOut raises an
    ''' error, which is logged and leaves nArr unchanged.
    ''' </summary>
    Public Sub copyEclipseSingleArrayLine(ByRef zIn() As String, ByRef nArr As Integer, ByRef iPos As Integer, ByRef sOut() As Single, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim i As Integer, index As Integer, j As Integer
        Dim zBuffer1 As String, zBuffer2 As String
        Dim iLen As Integer, iadd As Integer
        Dim sVal As Single
        Dim qLocalFail As Boolean
        zBuffer1 = ""
        zBuffer2 = ""
        index = 0
        j = iPos
        For i = 1 To nArr
            ' Blank tokens are skipped and do not advance the write position.
            If Len(zIn(i - 1).Trim) = 0 Then
            Else
                ' A token whose first "*" is also its last character gets "-1" appended. For
                ' example, "5*" becomes "5*-1" and fills five slots with -1.
                If zIn(i - 1).Length = InStr(1, zIn(i - 1), "*") Then
                    zIn(i - 1) = zIn(i - 1) & "-1"
                End If
                If InStr(1, zIn(i - 1), "*") > 0 Then
                    SplitLeftRight(zIn(i - 1), zBuffer1, zBuffer2, "*")
                    ' Val parses the leading number of each side. For example, "3*0.25" gives iLen
                    ' 3 and sVal 0.25, filling sOut(j), sOut(j+1) and sOut(j+2). A count that
                    ' parses to 0 writes nothing and does not advance index.
                    iLen = Val(zBuffer1)
                    If Not String.IsNullOrEmpty(zBuffer2) Then
                        sVal = Val(zBuffer2)
                        For iadd = 1 To iLen
                            sOut(j + iadd - 1) = sVal
                        Next
                    Else
                        For iadd = 1 To iLen
                            sOut(j + iadd - 1) = 0
                        Next
                    End If
                    index = index + iLen
                Else
                    index = index + 1
                    sVal = Val(zIn(i - 1))
                    sOut(j) = sVal
                End If
                ' j is recomputed from iPos rather than incremented, so it always equals iPos plus
                ' the values written so far on this line.
                j = iPos + index
            End If
        Next
        nArr = index
        qOK = True
Exit_Renamed:
        Exit Sub

Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in copyEclipseSingleArrayLine", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Double-precision twin of copyEclipseSingleArrayLine, with the same offset and count rules.
    ''' The one difference is that a token like "5*" is not rewritten: it goes straight to
    ''' SplitLeftRight, and if the right part comes back empty, the five slots are set to 0.
    ''' </summary>
    Public Sub copyEclipseDoubleArrayLine(ByRef zIn() As String, ByRef nArr As Integer, ByRef iPos As Integer, ByRef dOut() As Double, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim i As Integer, index As Integer, j As Integer
        Dim zBuffer1 As String, zBuffer2 As String
        Dim iLen As Integer, iadd As Integer
        Dim dVal As Double
        Dim qLocalFail As Boolean
        zBuffer1 = ""
        zBuffer2 = ""
        index = 0
        j = iPos
        For i = 1 To nArr
            If Len(zIn(i - 1).Trim) = 0 Then
            Else
                If InStr(1, zIn(i - 1), "*") > 0 Then
                    SplitLeftRight(zIn(i - 1), zBuffer1, zBuffer2, "*")
                    iLen = Val(zBuffer1)
                    If Not String.IsNullOrEmpty(zBuffer2) Then
                        dVal = Val(zBuffer2)
                        For iadd = 1 To iLen
                            dOut(j + iadd - 1) = dVal
                        Next
                    Else
                        For iadd = 1 To iLen
                            dOut(j + iadd - 1) = 0
                        Next
                    End If
                    index = index + iLen
                Else
                    index = index + 1
                    dVal = Val(zIn(i - 1))
                    dOut(j) = dVal
                End If
                j = iPos + index
            End If
        Next
        nArr = index
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in copyEclipseDoubleArrayLine", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Same line loop as readEclipseSingleArray, but it fills a Double array, expands lines with
    ''' copyEclipseDoubleArrayLine, and is the reader used for COORD.
    ''' </summary>
    Public Sub readEclipseDoubleArray(ByRef nArr As Integer, ByRef tFILETYPE As FILETYPE, ByRef dArr() As Double, ByRef nData As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim iPos As Integer, iPosDiv As Integer
        Dim zBuffer As String, zLine As String, zData As String
        Dim z() As String
        Dim qLoop As Boolean, qCopy As Boolean, qTerm As Boolean, qLocalFail As Boolean
        Dim iLine As Integer, iCount As Integer, nRead As Integer, nChars As Integer
        zBuffer = ""
        zLine = ""
        zData = ""
        ReDim z(0)
        qLoop = True
        qCopy = True
        iLine = 0
        nData = 0
        nRead = 0
        nChars = 0
        AllocateDoubleArray(nArr, True, -99999, dArr, qLocalFail)
        Do While qLoop
            zBuffer = Line_Input(tFILETYPE, qTerm)
            If qTerm Then
                Exit Sub
            End If
            zLine = readEclipseDataSet.processLine(zBuffer)
            If zLine = "/" Then
                qLoop = False
            Else
                If checkIfCommentLine(zLine) Then
                Else
                    iPosDiv = InStr(1, zLine, "/")
                    If iPosDiv > 0 Then
                        If iPosDiv = 1 Then
                            zData = ""
                        Else
                            zData = zLine.Substring(0, iPosDiv - 1).Trim
                        End If
                    Else
                        zData = zLine.Trim
                    End If
                    If Not String.IsNullOrEmpty(zData) Then
                        SplitStringIntoArray(zData, "", iLine, z, qLocalFail)
                        If qCopy Then
                            copyEclipseDoubleArrayLine(z, iLine, nData, dArr, qLocalFail)
                        End If
                        nData = nData + iLine
                        If nData >= nArr Then
                            qCopy = False
                        End If
                    End If
                End If
            End If
            If iPosDiv > 0 Then
                qLoop = False
                nChars = 99
            End If

            If Not ReadStatus(tFILETYPE) Then
                qLoop = False
                nChars = 99
            End If
            If Not qSilent_G Then
                nChars = nChars + 1
                If Not String.IsNullOrEmpty(zBuffer) Then
                    nRead = nRead + zBuffer.Length
                End If
                ' Here iPos only holds the remainder. The bar updates on every 100th line, and
                ' once more on the last pass because nChars is forced to 99 above.
                Math.DivRem(nChars, 100, iPos)
                If iPos = 0 Then
                    PercentUpdate.UpdatePercentBar(tFILETYPE.iPos, tFILETYPE.FileLength, True, frmECL, "")
                    nRead = 0
                End If
            End If


        Loop
        qOK = True
Exit_Renamed:
        Exit Sub

Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDoubleArray", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Loads an ordinary grid property keyword for the current grid and box. It registers a new
    ''' entry in tArrayData_AG, reads the values from tFILETYPE and copies them into that entry. The
    ''' entry is added before reading, so each call that passes the box check appends one entry even
    ''' if the deck supplies too few values.
    ''' </summary>
    Public Sub loadArray(ByRef zKey As String, ByRef iType As Integer, ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim nArr As Integer, nData As Integer
        Dim iL As Integer, iU As Integer, jL As Integer, jU As Integer, kL As Integer, kU As Integer, i As Integer
        Dim Nx As Integer, Ny As Integer, Nz As Integer
        Dim sData() As Single
        Dim load3D As Boolean
        Dim qLocalFail As Boolean
        Dim sDefault As Single
        Dim zGrid As String = ""
        Dim zBuffer As String = ""
        zGrid = Ecl2ImexGlobals.zGrid_G
        getGridDimensions(zGrid, zBuffer, Nx, Ny, Nz, qLocalFail)
        getBoxLimits(iL, iU, jL, jU, kL, kU, qLocalFail)
        ' The expected count is the number of cells in the box. For example, I 1..10, J 1..5, K
        ' 1..2 gives 10*5*2 = 100.
        nArr = (kU - kL + 1) * (jU - jL + 1) * (iU - iL + 1)
        If Ecl2ImexGlobals.QDPORO_G Then
            If zKey = "SIGMATH" Then
                ' With QDPORO_G set, SIGMATH expects half the box. The Double quotient is rounded
                ' when assigned to Integer, rounding halves to even: 100 gives 50, 7 gives 4 and 5
                ' gives 2.
                nArr = nArr / 2
            End If
        End If
        ' An invalid box exits with qOK False before anything is registered, and before any line
        ' of the keyword is read here.
        If Not checkBoxLimits(iL, iU, jL, jU, kL, kU, Nx, Ny, Nz) Then
            Exit Sub
        End If
        ' Arrays that CheckIfSpecialArray accepts for the current section get default 1; all
        ' others get -99999. load3D is True on both branches and is passed as AddArray's default
        ' flag.
        If CommonProcessor.CheckIfSpecialArray(zKey, iSection_G) Then
            sDefault = 1
            load3D = True
        Else
            sDefault = -99999
            load3D = True
        End If
        ' AddArray returns the new entry's 1-based position in i, which is used below as
        ' tArrayData_AG(i - 1). Number_KeyWords_G and Number_Lines_G are stored as the entry's key
        ' position and line position.
        AddArray(zKey, zGrid, iType, Number_KeyWords_G, Number_Lines_G, nArr, tArrayData_AG, nArrayData_G, mArrayData_G, i, qLocalFail, load3D, sDefault)


        ' sData is allocated inside readEclipseSingleArray. nData returns how many values the deck
        ' actually gave.
        readEclipseSingleArray(nArr, tFILETYPE, sData, nData, qLocalFail)
        ArrayValueCount(zKey, nArr, nData, qLocalFail)

        ' Copies nArr values, the expected count rather than nData, from the start of sData into
        ' the start of the entry's array.
        AddArraySegment(sData, nArr, iL, iU, jL, jU, kL, kU, Nx, Ny, Nz, tArrayData_AG(i - 1).sArray, qLocalFail)
        qOK = True
Exit_Renamed:
        Exit Sub

Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - loadArray", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Block-copies the first nData Single values of sData into sArray, starting at element 0 of
    ''' both. The box bounds only gate the copy through checkBoxLimits; they do not decide where
    ''' values land inside sArray.
    ''' </summary>
    Private Sub AddArraySegment(ByRef sData() As Single, ByRef nData As Integer, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, ByRef sArray() As Single, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim nx2 As Integer, ny2 As Integer, nz2 As Integer, total As Integer
        Dim nseg As Integer
        Dim qLocalFail As Boolean

        nx2 = iU - iL + 1
        ny2 = jU - jL + 1
        nz2 = kU - kL + 1
        total = nx2 * ny2 * nz2
        If Not checkBoxLimits(iL, iU, jL, jU, kL, kU, Nx, Ny, Nz) Then
            Exit Sub
        End If

        ' BlockCopy counts bytes, four per Single, so 100 values means 400 bytes. A byte count
        ' larger than either array makes BlockCopy throw, and the handler logs it.
        nseg = nData * 4
        System.Buffer.BlockCopy(sData, 0, sArray, 0, nseg)
        qOK = True

Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - AddArraySegment", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Reads ZCORN corner depths for the current box into the grid's sCorner array. That array
    ''' holds two corner depths per cell along each axis: 2Nx by 2Ny values per depth layer, across
    ''' 2Nz layers.
    ''' </summary>
    Public Sub loadZCORN(ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim iX As Integer, iXU As Integer, iY As Integer, iYU As Integer, iZ As Integer, iZU As Integer
        Dim iXC As Integer, iYC As Integer, iZC As Integer, iseg As Integer, j1 As Integer
        Dim pos As Integer, ipos0 As Integer
        Dim iRes As Integer, iarr As Integer
        Dim Nx As Integer, Ny As Integer, Nz As Integer
        Dim sData() As Single, iData As Integer, qLoad As Boolean
        Dim qLocalFail As Boolean
        Dim iopt As Integer
        Dim i As Integer, k As Integer, jData As Integer, kData As Integer, iCol As Integer
        Dim iLayer As Integer, iRowLen As Integer
        Dim zGrid As String = ""
        Dim zBuffer As String = ""
        zGrid = Ecl2ImexGlobals.zGrid_G
        getGridDimensions(zGrid, zBuffer, Nx, Ny, Nz, qLocalFail)

        iRes = getGridIndex(zGrid)
        getBoxLimits(iX, iXU, iY, iYU, iZ, iZU, qLocalFail)
        ' Each cell has eight corner depths. For example, a 2 by 2 by 1 box expects 32 values.
        iData = (iZU - iZ + 1) * (iYU - iY + 1) * (iXU - iX + 1) * 8
        If Not checkBoxLimits(iX, iXU, iY, iYU, iZ, iZU, Nx, Ny, Nz) Then
            Exit Sub
        End If

        readEclipseSingleArray(iData, tFILETYPE, sData, iseg, qLocalFail)
        ' The count check is skipped when QDPORO_G is set.
        If Not Ecl2ImexGlobals.QDPORO_G Then
            ArrayValueCount("ZCORN", iData, iseg, qLocalFail)
        End If
        ' allocateCORNERDATA must run before any write so that sCorner exists at the grid's size.
        allocateCORNERDATA(qLocalFail)
        qLoad = False
        If iX = 1 Then
            If iXU = Nx Then
                If iY = 1 Then
                    If iYU = Ny Then
                        If iZ = 1 Then
                            If iZU = Nz Then
                                qLoad = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' A box covering the whole grid is copied in one block of 8*Nx*Ny*Nz values, at four bytes
        ' each.
        If qLoad Then
            j1 = 8 * Nx * Ny * Nz * 4
            System.Buffer.BlockCopy(sData, 0, tCORNERDATA_AG(iRes - 1).sCorner, 0, j1)
        Else
            ' Otherwise each value is placed individually. sData is consumed in order through
            ' iopt, while the loops walk cell layers, the two corner layers of each, cell rows,
            ' the two corner rows of each, then cells and the two corners of each, so x varies
            ' fastest. The input order must match this nesting.
            iopt = 1
            iarr = 4 * Nx * Ny
            iRowLen = 2 * Nx
            For iZC = iZ To iZU
                For jData = 0 To 1
                    iLayer = jData + 1 + 2 * (iZC - 1)
                    pos = iarr * (iLayer - 1)
                    For iYC = iY To iYU
                        For k = 0 To 1
                            kData = k + 1 + 2 * (iYC - 1)
                            ipos0 = iRowLen * (kData - 1)
                            j1 = pos + ipos0
                            For iXC = iX To iXU
                                For i = 0 To 1
                                    ' Worked example with Nx=3 and Ny=2, for cell (2,2,1), second
                                    ' corner layer, first corner row, second corner. iLayer is 2,
                                    ' pos is 24, kData is 3, ipos0 is 12, j1 is 36 and iCol is 4,
                                    ' so the value lands in sCorner(39).
                                    iCol = i + 1 + 2 * (iXC - 1)
                                    tCORNERDATA_AG(iRes - 1).sCorner(j1 + iCol - 1) = sData(iopt - 1)
                                    iopt = iopt + 1
                                Next
                            Next
                        Next
                    Next
                Next
            Next
        End If
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - loadZCORN", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Same placement as loadZCORN, but the values come from the most recent entry of
    ''' tEGRIDArrayData_AG instead of the input file. The first iData values are copied into a local
    ''' buffer before the box is checked.
    ''' </summary>
    Public Sub loadEGRIDZCORN(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed

        Dim iX As Integer, iXU As Integer, iY As Integer, iYU As Integer, iZ As Integer, iZU As Integer
        Dim iXC As Integer, iYC As Integer, iZC As Integer, iseg As Integer, j1 As Integer
        Dim ipos0 As Integer, pos As Integer
        Dim iRes As Integer, iarr As Integer
        Dim Nx As Integer, Ny As Integer, Nz As Integer
        Dim iArray() As Single, iData As Integer, qLoad As Boolean
        Dim qLocalFail As Boolean
        Dim iopt As Integer
        Dim i As Integer, k As Integer, jData As Integer, kData As Integer, iCol As Integer
        Dim iLayer As Integer, iRowLen As Integer
        Dim zGrid As String = ""
        Dim zBuffer As String = ""
        zGrid = Ecl2ImexGlobals.zGrid_G
        getGridDimensions(zGrid, zBuffer, Nx, Ny, Nz, qLocalFail)
        iRes = getGridIndex(zGrid)
        getBoxLimits(iX, iXU, iY, iYU, iZ, iZU, qLocalFail)
        iData = (iZU - iZ + 1) * (iYU - iY + 1) * (iXU - iX + 1) * 8
        ReDim iArray(iData - 1)
        For j1 = 1 To iData
            ' Reading past the end of the EGRID entry's array raises an error, which ends the
            ' routine through the handler.
            iArray(j1 - 1) = tEGRIDArrayData_AG(nEGRIDArrayData_G - 1).sArray(j1 - 1)
        Next
        If Not checkBoxLimits(iX, iXU, iY, iYU, iZ, iZU, Nx, Ny, Nz) Then

            Exit Sub
        End If
        If Not Ecl2ImexGlobals.QDPORO_G Then
            ' Both counts passed here are iData, so this check can report neither a shortfall nor
            ' an excess.
            ArrayValueCount("ZCORN", iData, iData, qLocalFail)
        End If
        allocateCORNERDATA(qLocalFail)
        qLoad = False
        If iX = 1 Then
            If iXU = Nx Then
                If iY = 1 Then
                    If iYU = Ny Then
                        If iZ = 1 Then
                            If iZU = Nz Then
                                qLoad = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If qLoad Then
            j1 = 8 * Nx * Ny * Nz * 4
            System.Buffer.BlockCopy(iArray, 0, tCORNERDATA_AG(iRes - 1).sCorner, 0, j1)
        Else
            iopt = 1
            iarr = 4 * Nx * Ny
            iRowLen = 2 * Nx
            For iZC = iZ To iZU
                For jData = 0 To 1
                    iLayer = jData + 1 + 2 * (iZC - 1)
                    pos = iarr * (iLayer - 1)
                    For iYC = iY To iYU
                        For k = 0 To 1
                            kData = k + 1 + 2 * (iYC - 1)
                            ipos0 = iRowLen * (kData - 1)
                            j1 = pos + ipos0
                            For iXC = iX To iXU
                                For i = 0 To 1
                                    iCol = i + 1 + 2 * (iXC - 1)
                                    tCORNERDATA_AG(iRes - 1).sCorner(j1 + iCol - 1) = iArray(iopt - 1)
                                    iopt = iopt + 1
                                Next
                            Next
                        Next
                    Next
                Next
            Next
        End If
        qOK = True
Exit_Renamed:
        Exit Sub

Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - loadEGRIDZCORN", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Compares the values read (nData) with the values expected (nArr) and reports a shortfall or
    ''' an excess. The report goes to a message box, or to the debug log when qSilent_G is set.
    ''' TOPS, SIGMAV and ACTNUM are exempt, compared case-insensitively. It only reports; processing
    ''' continues and qOK is True either way. For example, 96 read against 100 expected gives "96
    ''' values found - but 100 values expected".
    ''' </summary>
    Private Sub ArrayValueCount(ByRef zArray As String, ByRef nArr As Integer, ByRef nData As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim qLocalFail As Boolean
        Dim zBuffer As String = ""
        If zArray.ToUpper <> "TOPS" And zArray.ToUpper <> "SIGMAV" And zArray.ToUpper <> "ACTNUM" Then
            If nData < nArr Then
                zBuffer = "***** FATAL ERROR ********" & Environment.NewLine & "Insufficient data for " & zArray & " keyword" & Environment.NewLine & nData.ToString & " values found - but " & nArr.ToString & " values expected" & Environment.NewLine & "Please check the Eclipse data set"
                If Not qSilent_G Then
                    MsgBox(zBuffer)
                Else
                    DataImporterDebug("DEBUG", zBuffer & "  in ReadArrays - ArrayValueCount", qLocalFail)
                End If
            ElseIf nData > nArr Then
                zBuffer = "Excess data for " & zArray & " keyword" & Environment.NewLine & nData.ToString & " values found - but " & nArr.ToString & " values supplied" & Environment.NewLine & "Please check the Eclipse data set"
                If Not qSilent_G Then
                    MsgBox(zBuffer)
                Else
                    DataImporterDebug("DEBUG", zBuffer & "  in ReadArrays - ArrayValueCount", qLocalFail)
                End If
            End If
        End If
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - ArrayValueCount", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Reads COORD pillar data for the current box into the grid's sCoords array, six Doubles per
    ''' pillar. It then works out X and Y offsets from the pillar coordinates and appends a
    ''' tCOORD_AG record describing the box and offsets.
    ''' </summary>
    Public Sub loadCOORD(ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim iX As Integer, iXU As Integer, iY As Integer, iYU As Integer, iZ As Integer, iZU As Integer
        Dim ip As Integer, iseg As Integer, j1 As Integer
        Dim iRes As Integer, iarr As Integer, iData As Integer
        Dim iType As Integer
        Dim ncx As Integer, ncy As Integer, ncz As Integer
        Dim Nx As Integer, Ny As Integer, Nz As Integer
        Dim i As Integer, jData As Integer, kData As Integer
        Dim iseg1 As Integer, iadd As Integer
        Dim iOld As Integer, qFound As Boolean
        Dim iarradd As Integer
        Dim dArray() As Double, qLocalFail As Boolean
        Dim Xmin As Double, Yminter As Double, Ymin As Double, Xminter As Double
        Dim OffsetX As Double, OffsetY As Double, OffsetZ As Double
        Dim iKX As Integer, iRes1 As Integer
        Dim iRes2 As Integer
        Dim zGrid As String = ""
        Dim zBuffer As String = ""
        OffsetX = 0
        OffsetY = 0
        OffsetZ = 0
        zGrid = Ecl2ImexGlobals.zGrid_G
        getGridDimensions(zGrid, zBuffer, Nx, Ny, Nz, qLocalFail)
        ncx = Nx + 1
        ncy = Ny + 1
        iRes = getGridIndex(zGrid)
        getBoxLimits(iX, iXU, iY, iYU, iZ, iZU, qLocalFail)
        ' A box of nx by ny cells has (nx+1) by (ny+1) pillars. For example, 3 by 2 cells gives
        ' 4*3*6 = 72 values.
        iData = ((iYU - iY + 1) + 1) * ((iXU - iX + 1) + 1) * 6
        If Not checkBoxLimits(iX, iXU, iY, iYU, iZ, iZU, Nx, Ny, Nz) Then
            Exit Sub
        End If

        ' When mvar_iRes is not positive and more than one reservoir exists, one pillar set per
        ' reservoir is expected, so the count is multiplied by NUMRES_G.
        If mvar_iRes <= 0 And NUMRES_G > 1 Then
            iData = iData * NUMRES_G
        End If
        readEclipseDoubleArray(iData, tFILETYPE, dArray, ip, qLocalFail)
        ArrayValueCount("COORD", iData, ip, qLocalFail)
        allocateCORNERDATA(qLocalFail)
        qFound = False
        If iX = 1 Then
            If iXU = Nx Then
                If iY = 1 Then
                    If iYU = Ny Then
                        If iZ = 1 Then
                            If iZU = Nz Then
                                qFound = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        iRes1 = mvar_iRes
        If qFound Then
            If iRes1 <= 0 Then
                ' Whole-grid box with no single reservoir chosen: all NUMRES_G blocks are copied,
                ' at eight bytes per Double.
                iseg = 6 * ncx * ncy * NUMRES_G * 8
                System.Buffer.BlockCopy(dArray, 0, tCORNERDATA_AG(iRes - 1).sCoords, 0, iseg)
                j1 = (6 * ncx * ncy) * NUMRES_G
                gridOffSet(dArray, j1, OffsetX, OffsetY, qLocalFail)
            Else
                ' Single reservoir iRes1: its block goes at byte offset 6*ncx*ncy*(iRes1-1)*8. For
                ' example, ncx=4, ncy=3 and iRes1=2 give 576. Per allocateCORNERDATA, sCoords has
                ' room for more than one block only for grid index 1.
                iseg1 = 6 * ncx * ncy * (iRes1 - 1) + 1 'iarradd is 1
                iseg = 6 * ncx * ncy * 8
                System.Buffer.BlockCopy(dArray, 0, tCORNERDATA_AG(iRes - 1).sCoords, (iseg1 - 1) * 8, iseg)
                j1 = (6 * ncx * ncy)
                gridOffSet(dArray, j1, OffsetX, OffsetY, qLocalFail)
            End If
        Else
            ' Partial box: the loops track the smallest and largest X and Y over the pillars read.
            ' Xminter and Yminter end up holding the largest values.
            Xmin = 1.0E+20
            Xminter = -1.0E+20
            Ymin = 1.0E+20
            Yminter = -1.0E+20
            If iRes1 <= 0 Then
                iRes2 = 1
                iarr = NUMRES_G
            Else
                iRes2 = iRes1
                iarr = iRes1
            End If
            j1 = 48
            ip = 1
            For iRes1 = iRes2 To iarr
                For jData = iY To iYU + 1
                    For iKX = iX To iXU + 1
                        ' iseg1 is the 1-based start of the pillar in the full array. For example,
                        ' ncx=4, ncy=3, reservoir 1, pillar row 2 and pillar column 3 give 0 + 24
                        ' + 12 + 1 = 37.
                        iseg1 = (iRes1 - 1) * 6 * ncx * ncy + (jData - 1) * ncx * 6 + (iKX - 1) * 6 + 1
                        ' 48 bytes is one pillar of six Doubles. The X and Y tested below are the
                        ' first two of those six in dArray.
                        CopyMemoryDouble(tCORNERDATA_AG(iRes - 1).sCoords(iseg1 - 1), dArray(ip - 1), j1)
                        If Xmin > dArray(ip - 1) Then
                            Xmin = dArray(ip - 1)
                        End If
                        If Xminter < dArray(ip - 1) Then
                            Xminter = dArray(ip - 1)
                        End If
                        If Ymin > dArray(ip) Then
                            Ymin = dArray(ip)
                        End If
                        If Yminter < dArray(ip) Then
                            Yminter = dArray(ip)
                        End If
                        ip = ip + 6
                    Next
                Next
            Next
            ' The offset is the value nearest zero when all coordinates share a sign, and stays 0
            ' when they span zero. X from 1000 to 2000 gives 1000; X from -500 to -100 gives -100.
            If Xminter < 0 Then
                OffsetX = Xminter
            ElseIf 0 < Xmin Then
                OffsetX = Xmin
            End If
            If Yminter < 0 Then
                OffsetY = Yminter
            ElseIf 0 < Ymin Then
                OffsetY = Ymin
            End If
        End If
        ' tCOORD_AG grows one entry at a time, and each successful call appends one record. OffZ
        ' is always 0 from this routine.
        nCOORD_G = nCOORD_G + 1
        If nCOORD_G > mCOORD_G Then
            mCOORD_G = nCOORD_G
            ReDim Preserve tCOORD_AG(mCOORD_G - 1)
        End If
        With tCOORD_AG(nCOORD_G - 1)
            .iXL = iX
            .iXU = iXU
            .jYL = iY
            .jYU = iYU
            .kZL = iZ
            .kZU = iZU
            .OffX = OffsetX
            .OffY = OffsetY
            .OffZ = OffsetZ
        End With
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - loadCOORD", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Same as loadCOORD, but the values come from the most recent entry of tEGRIDArrayData_AG.
    ''' Because the count check receives iData twice, it never reports a mismatch.
    ''' </summary>
    Public Sub loadEGRIDCOORD(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim iX As Integer, iXU As Integer, iY As Integer, iYU As Integer, iZ As Integer, iZU As Integer
        Dim ip As Integer, iseg As Integer, j1 As Integer
        Dim iRes As Integer, iarr As Integer, iData As Integer
        Dim iType As Integer
        Dim ncx As Integer, ncy As Integer, ncz As Integer
        Dim Nx As Integer, Ny As Integer, Nz As Integer
        Dim i As Integer, jData As Integer, kData As Integer
        Dim iseg1 As Integer, iadd As Integer
        Dim iOld As Integer, qFound As Boolean
        Dim iarradd As Integer
        Dim qLocalFail As Boolean, iArray() As Double
        Dim Xmin As Double, Yminter As Double, Ymin As Double, Xminter As Double
        Dim OffsetX As Double, OffsetY As Double, OffsetZ As Double
        Dim iKX As Integer, iRes1 As Integer
        Dim iRes2 As Integer
        Dim zGrid As String = ""
        Dim zBuffer As String = ""
        OffsetX = 0
        OffsetY = 0
        OffsetZ = 0
        zGrid = Ecl2ImexGlobals.zGrid_G
        getGridDimensions(zGrid, zBuffer, Nx, Ny, Nz, qLocalFail)
        ncx = Nx + 1
        ncy = Ny + 1
        iRes = getGridIndex(zGrid)
        getBoxLimits(iX, iXU, iY, iYU, iZ, iZU, qLocalFail)
        iData = ((iYU - iY + 1) + 1) * ((iXU - iX + 1) + 1) * 6
        If mvar_iRes <= 0 And NUMRES_G > 1 Then
            iData = iData * NUMRES_G
        End If
        ReDim iArray(iData - 1)
        For iseg1 = 1 To iData
            iArray(iseg1 - 1) = tEGRIDArrayData_AG(nEGRIDArrayData_G - 1).sArray(iseg1 - 1)
        Next
        If Not checkBoxLimits(iX, iXU, iY, iYU, iZ, iZU, Nx, Ny, Nz) Then
            Exit Sub
        End If

        ArrayValueCount("COORD", iData, iData, qLocalFail)
        allocateCORNERDATA(qLocalFail)
        qFound = False
        If iX = 1 Then
            If iXU = Nx Then
                If iY = 1 Then
                    If iYU = Ny Then
                        If iZ = 1 Then
                            If iZU = Nz Then
                                qFound = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        iRes1 = mvar_iRes
        If qFound Then
            If iRes1 <= 0 Then
                iseg = 6 * ncx * ncy * NUMRES_G * 8
                System.Buffer.BlockCopy(iArray, 0, tCORNERDATA_AG(iRes - 1).sCoords, 0, iseg)
                j1 = (6 * ncx * ncy) * NUMRES_G
                gridOffSet(iArray, j1, OffsetX, OffsetY, qLocalFail)
            Else
                iseg1 = 6 * ncx * ncy * (iRes1 - 1) + 1 'iarradd is 1
                iseg = 6 * ncx * ncy * 8
                System.Buffer.BlockCopy(iArray, 0, tCORNERDATA_AG(iRes - 1).sCoords, (iseg1 - 1) * 8, iseg)
                j1 = (6 * ncx * ncy)
                gridOffSet(iArray, j1, OffsetX, OffsetY, qLocalFail)
            End If
        Else
            Xmin = 1.0E+20
            Xminter = -1.0E+20
            Ymin = 1.0E+20
            Yminter = -1.0E+20
            If iRes1 <= 0 Then
                iRes2 = 1
                iarr = NUMRES_G
            Else
                iRes2 = iRes1
                iarr = iRes1
            End If
            j1 = 48
            ip = 1
            For iRes1 = iRes2 To iarr
                For jData = iY To iYU + 1
                    For iKX = iX To iXU + 1
                        iseg1 = (iRes1 - 1) * 6 * ncx * ncy + (jData - 1) * ncx * 6 + (iKX - 1) * 6 + 1
                        CopyMemoryDouble(tCORNERDATA_AG(iRes - 1).sCoords(iseg1 - 1), iArray(ip - 1), j1)
                        If Xmin > iArray(ip - 1) Then
                            Xmin = iArray(ip - 1)
                        End If
                        If Xminter < iArray(ip - 1) Then
                            Xminter = iArray(ip - 1)
                        End If
                        If Ymin > iArray(ip) Then
                            Ymin = iArray(ip)
                        End If
                        If Yminter < iArray(ip) Then
                            Yminter = iArray(ip)
                        End If
                        ip = ip + 6
                    Next
                Next
            Next
            If Xminter < 0 Then
                OffsetX = Xminter
            ElseIf 0 < Xmin Then
                OffsetX = Xmin
            End If
            If Yminter < 0 Then
                OffsetY = Yminter
            ElseIf 0 < Ymin Then
                OffsetY = Ymin
            End If
        End If
        nCOORD_G = nCOORD_G + 1
        If nCOORD_G > mCOORD_G Then
            mCOORD_G = nCOORD_G
            ReDim Preserve tCOORD_AG(mCOORD_G - 1)
        End If
        With tCOORD_AG(nCOORD_G - 1)
            .iXL = iX
            .iXU = iXU
            .jYL = iY
            .jYU = iYU
            .kZL = iZ
            .kZU = iZU
            .OffX = OffsetX
            .OffY = OffsetY
            .OffZ = OffsetZ
        End With
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - loadEGRIDCOORD", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Routes COORD and ZCORN to their corner-point loaders and every other keyword to loadArray.
    ''' The comparison is case-sensitive, so lowercase names take the loadArray path.
    ''' </summary>
    Public Sub loadEclipseArray(ByRef zKey As String, ByRef iType As Integer, ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        Dim qLocalFail As Boolean
        qOK = False
        On Error GoTo Err_Renamed
        If zKey = "COORD" Then
            loadCOORD(tFILETYPE, qLocalFail)
        ElseIf zKey = "ZCORN" Then
            loadZCORN(tFILETYPE, qLocalFail)
        Else
            loadArray(zKey, iType, tFILETYPE, qLocalFail)
        End If
        ' qLocalFail holds the callee's qOK here, so True means the loader succeeded.
        qOK = qLocalFail
Exit_Renamed:
        Exit Sub

Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - loadEclipseArray", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Ensures tArrayData has room for entry nData+1, growing the capacity mData in steps of 100
    ''' and calling Initialize on the new entries. When nData is 0, the array is rebuilt at 100
    ''' entries without Preserve, which drops any earlier contents. For example, nData 100 and mData
    ''' 100 grow to 200 and initialize indices 100 to 199.
    ''' </summary>
    Public Sub checkArrayData(ByRef nData As Integer, ByRef mData As Integer, ByRef tArrayData() As ARRAYDATA, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim i As Integer
        Dim qRedim As Boolean = False
        Dim qLocalFail As Boolean
        If nData = 0 Then
            mData = 100
            qRedim = True
        ElseIf nData + 1 > mData Then
            mData = mData + 100
            qRedim = True
        End If
        If qRedim Then
            If nData = 0 Then
                ReDim tArrayData(mData - 1)
            Else
                ReDim Preserve tArrayData(mData - 1)
            End If

            For i = nData + 1 To mData
                tArrayData(i - 1).Initialize()
            Next
        End If
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - checkArrayData", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' EGRID counterpart of checkArrayData, with the same sizing rules.
    ''' </summary>
    Public Sub checkEGRIDArrayData(ByRef nData As Integer, ByRef mData As Integer, ByRef tArrayData() As EGRIDARRAYDATA, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim i As Integer
        Dim qRedim As Boolean = False
        Dim qLocalFail As Boolean
        If nData = 0 Then
            mData = 100
            qRedim = True
        ElseIf nData + 1 > mData Then
            mData = mData + 100
            qRedim = True
        End If
        If qRedim Then
            If nData = 0 Then
                ReDim tArrayData(mData - 1)
            Else
                ReDim Preserve tArrayData(mData - 1)
            End If

            For i = nData + 1 To mData
                tArrayData(i - 1).Initialize()
            Next
        End If
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - checkEGRIDArrayData", qLocalFail)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Returns the 1-based index of the first entry that matches every supplied criterion. The
    ''' criteria are the upper-cased array name, the upper-cased grid name, and iKeyPos compared
    ''' against the entry's iPos field. An empty name or grid, or an iKeyPos below 1, acts as a
    ''' wildcard. The result is -1 when nothing matches, when nArrayData is 0, or when all three
    ''' criteria are wildcards.
    ''' </summary>
    Public Function ArrayIndex(ByRef zArray As String, ByRef iKeyPos As Integer, ByRef zGrid As String, ByRef tArrayData() As ARRAYDATA, ByRef nArrayData As Integer) As Integer
        ArrayIndex = -1 ' change 17/02/17
        On Error GoTo Err_Renamed
        Dim i As Integer, zTary As Boolean, zTgrid As Boolean
        Dim ztest As Boolean, zGtest As Boolean, iTest As Boolean, qOK As Boolean
        Dim qLocalFail As Boolean
        Dim zLocalArray As String = ""
        Dim zLocalGrid As String = ""
        If nArrayData > 0 Then
            ztest = True
            zGtest = True
            iTest = True
            zTary = False
            zTgrid = False
            qOK = False
            If String.IsNullOrEmpty(zArray) Then
                zTary = True
                ztest = False
            End If
            If String.IsNullOrEmpty(zGrid) Then
                zTgrid = True
                zGtest = False
            End If
            If iKeyPos < 1 Then
                qOK = True
                iTest = False
            End If
            ' Case-insensitive matching relies on AddArray storing names upper-cased. A Nothing
            ' argument makes ToUpper throw, and the handler then returns -1.
            zLocalArray = zArray.ToUpper
            zLocalGrid = zGrid.ToUpper


            If zTary And zTgrid And qOK Then
            Else
                For i = 1 To nArrayData
                    If ztest Then
                        If zLocalArray = tArrayData(i - 1).zArray Then
                            zTary = True
                        End If
                    End If
                    If zGtest Then
                        If zLocalGrid = tArrayData(i - 1).zGrid Then
                            zTgrid = True
                        End If
                    End If
                    If iTest Then
                        If iKeyPos = tArrayData(i - 1).iPos Then
                            qOK = True
                        End If
                    End If
                    If zTary And zTgrid And qOK Then
                        ArrayIndex = i
                        Exit For
                    End If
                    ' After each miss, only the flags being tested are reset, so wildcard flags
                    ' stay True for the next entry.
                    If ztest Then
                        zTary = False
                    End If
                    If zGtest Then
                        zTgrid = False
                    End If
                    If iTest Then
                        qOK = False
                    End If
                Next
            End If
        End If
Exit_Renamed:
        Exit Function
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - ArrayIndex", qLocalFail)
        Resume Exit_Renamed
    End Function
    ''' <summary>
    ''' Appends an entry to tArrayData after checkArrayData makes room. It allocates the entry's
    ''' sArray for nArr values with the given default flag and value, stores the upper-cased names
    ''' and positions, and returns the new 1-based index in iArray. The count is raised before
    ''' allocation, so a failed allocation still leaves nArrayData one higher with that entry's
    ''' fields unset.
    ''' </summary>
    Private Sub AddArray(ByRef zArray As String, ByRef zGrid As String, ByRef iType As Integer, ByRef iKeyPos As Integer, ByRef iPos As Integer, ByRef nArr As Integer, ByRef tArrayData() As ARRAYDATA, ByRef nArrayData As Integer, ByRef mArraydata As Integer, ByRef iArray As Integer, ByRef qOK As Boolean, Optional ByRef qDefault As Boolean = False, Optional ByRef sDefault As Single = -99999)
        qOK = False
        On Error GoTo Err_Renamed
        Dim qLOK As Boolean

        checkArrayData(nArrayData, mArraydata, tArrayData, qLOK)
        If Not qLOK Then
            Exit Sub
        End If
        nArrayData = nArrayData + 1
        AllocateSingleArray(nArr, qDefault, sDefault, tArrayData(nArrayData - 1).sArray, qLOK)
        If Not qLOK Then
            Exit Sub
        End If
        tArrayData(nArrayData - 1).zArray = zArray.ToUpper
        tArrayData(nArrayData - 1).zGrid = zGrid.ToUpper
        tArrayData(nArrayData - 1).nArray = nArr
        tArrayData(nArrayData - 1).iType = iType
        tArrayData(nArrayData - 1).iKeyPos = iKeyPos
        tArrayData(nArrayData - 1).iPos = iPos
        tArrayData(nArrayData - 1).qData = True
        iArray = nArrayData
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - AddArray", qLOK)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Same append as AddArray for EGRID entries, with no grid name or positions. loadEGRIDZCORN
    ''' and loadEGRIDCOORD read the last entry of tEGRIDArrayData_AG, so the data they need must be
    ''' the most recent append.
    ''' </summary>
    Public Sub AddEGRIDArray(ByRef zArray As String, ByRef iType As String, ByRef nArr As Integer, ByRef tArrayData() As EGRIDARRAYDATA, ByRef nEGRIDArrayData As Integer, ByRef mEGRIDArraydata As Integer, ByRef qOK As Boolean, Optional ByRef qDefault As Boolean = False, Optional ByRef sDefault As Single = -99999)
        qOK = False
        On Error GoTo Err_Renamed
        Dim qLOK As Boolean

        checkEGRIDArrayData(nEGRIDArrayData, mEGRIDArraydata, tArrayData, qLOK)
        If Not qLOK Then
            Exit Sub
        End If
        nEGRIDArrayData = nEGRIDArrayData + 1
        AllocateSingleArray(nArr, qDefault, sDefault, tArrayData(nEGRIDArrayData - 1).sArray, qLOK)
        If Not qLOK Then
            Exit Sub
        End If
        tArrayData(nEGRIDArrayData - 1).zArray = zArray.ToUpper
        tArrayData(nEGRIDArrayData - 1).nArray = nArr
        tArrayData(nEGRIDArrayData - 1).iType = iType
        tArrayData(nEGRIDArrayData - 1).qData = True
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in ReadArrays - AddEGRIDArray", qLOK)
        Resume Exit_Renamed
    End Sub
    ''' <summary>
    ''' Makes sure the current grid's corner-point slot exists and, on first use, sizes its sCoords
    ''' and sCorner arrays from the grid dimensions. Later calls keep the stored data and only reset
    ''' nCount to 0.
    ''' </summary>
    Public Sub allocateCORNERDATA(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_Renamed
        Dim i As Integer, iseg As Integer, j1 As Integer, k As Integer, nx1 As Integer
        Dim Nx As Integer, Ny As Integer, Nz As Integer
        Dim qExpand As Boolean
        Dim qLocalFail As Boolean
        Dim zBuffer As String = ""
        Dim zGrid As String = ""
        zGrid = Ecl2ImexGlobals.zGrid_G
        iseg = getGridIndex(zGrid)
        ' Capacity grows to the grid index plus 10, and the slots from nCorner_G+1 up are marked
        ' unallocated. For example, index 3 with capacity 0 gives 13 slots.
        If iseg > mCorner_G Then
            mCorner_G = iseg + 10
            ReDim Preserve tCORNERDATA_AG(mCorner_G - 1)
            For i = nCorner_G + 1 To mCorner_G
                tCORNERDATA_AG(i - 1).qCorner = False
            Next
            nCorner_G = iseg
        ElseIf iseg > nCorner_G Then
            nCorner_G = iseg
        End If
        getGridDimensions(zGrid, zBuffer, Nx, Ny, Nz, qLocalFail)
        If Not tCORNERDATA_AG(iseg - 1).qCorner Then
            ' Only grid index 1 reserves one pillar block per reservoir (NUMRES_G). Other grids
            ' get one block, and k never drops below 1.
            If iseg > 1 Then
                k = 1
            Else
                k = NUMRES_G
            End If
            If k < 1 Then
                k = 1
            End If
            '------------
            'CornerData Arrays
            '============
            nx1 = 6 * (Nx + 1) * (Ny + 1) * k
            ' Example sizes: Nx=3, Ny=2, Nz=1 and k=1 give 6*4*3 = 72 coordinates and 8*3*2*1 = 48
            ' corner depths.
            ReDim tCORNERDATA_AG(iseg - 1).sCoords(nx1 - 1)
            tCORNERDATA_AG(iseg - 1).nCoords = nx1
            j1 = 8 * Nx * Ny * Nz
            ReDim tCORNERDATA_AG(iseg - 1).sCorner(j1 - 1)
            tCORNERDATA_AG(iseg - 1).nCorner = j1
            tCORNERDATA_AG(iseg - 1).Nx = Nx
            tCORNERDATA_AG(iseg - 1).Ny = Ny
            tCORNERDATA_AG(iseg - 1).Nz = Nz
            tCORNERDATA_AG(iseg - 1).zGrid = zGrid
            tCORNERDATA_AG(iseg - 1).qCorner = True
        End If
        tCORNERDATA_AG(iseg - 1).nCount = 0
        qOK = True
Exit_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() & " in readArrays - allocateCORNERDATA", qLocalFail)
        Resume Exit_Renamed
    End Sub
End Module
