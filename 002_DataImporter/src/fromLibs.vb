' Shared helpers for a data importer. They cover growing and allocating arrays passed by
' reference, splitting and counting tokens in deck-style text lines (separator detection, quoted
' items, fixed-width fields, repeat counts written as "3*1.5"), number and file-name formatting,
' and a buffered line reader over files opened in binary mode. A FILETYPE value carries one open
' file between calls: OpenBinaryFileForInput fills it, Line_Input reads lines and advances iPos
' and iBufPos, Pause and Release save and rewind a position, and CloseFile closes it and clears it
' through Reset_Renamed. When the opened name contains "EGRID", a global flag makes Line_Input
' walk the file as big-endian binary records instead, and each record goes to StoreBinaryData,
' which decodes bytes with H2D, H2A and ConvertHexToSingle into global tables. Routines with a qOK
' argument clear it on entry and set it only after finishing; most trap runtime errors, hand a
' message to DataImporterDebug and return.
Option Strict Off
Imports System.IO
Imports System.Environment

Module fromLibs

    Public Const zQUO_CG As String = "'"
    ''' <summary>
    ''' Double-quote character that GetSeparatorToken and SplitStringIntoArrayPreserveQuotes search
    ''' for when deciding how quoted text is split.
    ''' </summary>
    Public Const zDQU_CG As String = Chr(34)
    Public Const zCOM_CG As String = ","
    Public Const zAST_CG As String = "*"

    Public Const zTAB_CG As String = vbTab

    ''' <summary>
    ''' Number of characters Line_Input reads into its text buffer per FileGet. A lone CR or LF
    ''' found at this last buffer position is not treated as a line end; the buffer is refilled
    ''' starting at it so a partner character in the next block can be paired with it.
    ''' </summary>
    Private Const BufLen_CG As Integer = 1800
    Public Const LenDbl_CG As Integer = 8
    Public Const LenSgl_CG As Integer = 4
    ''' <summary>
    ''' Largest number of characters Line_Input gathers for one line; once more are collected the
    ''' call stops with qEndofline set.
    ''' </summary>
    Private Const MaxLen_CG As Integer = 32000

    Private Const BS_FLAT As Int32 = &H8000&
    Private Const GWL_STYLE As Int16 = -16
    Private Const WS_CHILD As Int32 = &H40000000


    Public Declare Function SetWindowLong Lib "user32" _
   Alias "SetWindowLongA" (ByVal hWND As Int32, ByVal nIndex As Int32,
    ByVal dwNewLong As Int32) As Int32

    ''' <summary>
    ''' Per-file read state shared by the reader routines. iPos is the 1-based byte position of the
    ''' next FileGet, and iBufPos is the 1-based offset into Line_Input's buffer, where 0 forces a
    ''' refill. Unit is the file number from FreeFile, with 0 meaning nothing open. FileLength is
    ''' LOF at open time, Pause is the position saved by Pause(), and LastPos is set by Release.
    ''' </summary>
    Public Structure FILETYPE
        Dim iPos As Int64
        Dim iBufPos As Integer
        Dim Pause As Integer
        Dim LastPos As Integer
        Dim Unit As Short
        Dim FileLength As Int64
        Dim Filename As String

        ''' <summary>
        ''' Gives the same zeroed state as Reset_Renamed; Unit 0 tells CloseFile there is nothing to
        ''' close.
        ''' </summary>
        Public Sub Initialize()
            iPos = 0
            iBufPos = 0
            Pause = 0
            LastPos = 0
            Unit = 0
            FileLength = 0
            Filename = ""
        End Sub
    End Structure

    ''' <summary>
    ''' The wrapper takes the destination first, but UnsafeCopy is called with the source first.
    ''' cbCopy is a byte count: get3DSingleArray passes four bytes per element.
    ''' </summary>
    Public Sub CopyMemorySingle(ByRef lpvDest As Single, ByRef lpvSource As Single, ByVal cbCopy As Integer)

       UnsafeCopy.UnsafeCopy.CopyMemorySingle(lpvSource, lpvDest, cbCopy)

    End Sub

    ''' <summary>
    ''' Same argument swap as CopyMemorySingle; for Doubles the byte count is LenDbl_CG per element.
    ''' </summary>
    Public Sub CopyMemoryDouble(ByRef lpvDest As Double, ByRef lpvSource As Double, ByVal cbCopy As Integer)

        UnsafeCopy.UnsafeCopy.CopyMemoryDouble(lpvSource, lpvDest, cbCopy)

    End Sub


    ''' <summary>
    ''' Does no work beyond reporting success through qOK.
    ''' </summary>
    Public Sub InitClasses(ByRef qOK As Boolean)
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in InitClasses", qDbg)
        Resume ExitHere

    End Sub
    ''' <summary>
    ''' Rounds every cell of sArrIn in place by converting it to Integer and back. CInt rounds
    ''' halves to the even neighbour, so 2.5 becomes 2 and 3.5 becomes 4. A value outside Integer
    ''' range makes the first copy fail, and sArrIn is then left untouched.
    ''' </summary>
    Public Sub Map3DSingleArrayToLong(ByRef sArrIn As Single(,,), ByRef qOK As Boolean)
        Dim iArrOut(,,) As Integer
        Dim qOK2 As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        ' Stopping here when the first copy fails keeps the second copy from rebuilding sArrIn out
        ' of an empty Integer array.
        copy3DSingleArrayTo3DLongArray(sArrIn, iArrOut, qOK2)
        If Not qOK2 Then GoTo ExitHere
        copy3DLongArrayTo3DSingleArray(iArrOut, sArrIn, qOK2)
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - Map3dSingleArrayToLong", qOK2)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Builds iArrOut with the same shape as sArrIn and stores CInt of each cell. Sizes come from
    ''' UBound + 1, so both arrays are taken as zero-based; a 2x3x4 input gives iX=2, iY=3, iZ=4 and
    ''' a 2x3x4 output. iArrOut is recreated by ReDim, so any earlier contents are dropped.
    ''' </summary>
    Public Sub copy3DSingleArrayTo3DLongArray(ByRef sArrIn As Single(,,), ByRef iArrOut As Integer(,,), ByRef qOK As Boolean)
        Dim iX, iY, iZ, i, j, k As Integer
        Dim qDbg As Boolean


        qOK = False
        On Error GoTo ErrorHandler

        iX = UBound(sArrIn, 1) + 1
        iY = UBound(sArrIn, 2) + 1
        iZ = UBound(sArrIn, 3) + 1

        ReDim iArrOut(iX - 1, iY - 1, iZ - 1)
        For k = 1 To iZ
            For j = 1 To iY
                For i = 1 To iX
                    iArrOut(i - 1, j - 1, k - 1) = CInt(sArrIn(i - 1, j - 1, k - 1))
                Next i
            Next j
        Next k

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - copy3DVariantArrayTo3DlongArray", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Inverse of the copy above, widening each Integer to Single. Integers above 2^24 in magnitude
    ''' may not be represented exactly in a Single.
    ''' </summary>
    Public Sub copy3DLongArrayTo3DSingleArray(ByRef iArrIn As Integer(,,), ByRef sArrOut As Single(,,), ByRef qOK As Boolean)
        Dim iX, iY, iZ, i, j, k As Integer
        Dim qDbg As Boolean


        qOK = False
        On Error GoTo ErrorHandler

        iX = UBound(iArrIn, 1) + 1
        iY = UBound(iArrIn, 2) + 1
        iZ = UBound(iArrIn, 3) + 1

        ReDim sArrOut(iX - 1, iY - 1, iZ - 1)
        For k = 1 To iZ
            For j = 1 To iY
                For i = 1 To iX
                    sArrOut(i - 1, j - 1, k - 1) = iArrIn(i - 1, j - 1, k - 1)
                Next i
            Next j
        Next k

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromlibs - copy3DlongArrayTo3DSingleArray", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Grows zLines just enough before element nLines-1 is written; call it after nLines has been
    ''' raised. Nothing changes while nLines &lt;= MaxLines. Otherwise capacity grows by nInc, or to
    ''' nLines + 10 if one step of nInc is not enough. With MaxLines 100 and nInc 50, nLines 120
    ''' gives 150 and nLines 180 gives 190. MaxLines is updated for the caller.
    ''' </summary>
    Public Sub checkLoadStringArray(ByRef zLines() As String, ByRef nLines As Integer, ByRef nInc As Integer, ByRef MaxLines As Integer, ByRef qOK As Boolean)
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nLines > MaxLines Then
            If nLines > MaxLines + nInc Then
                MaxLines = nLines + 10
            Else
                MaxLines = MaxLines + nInc
            End If
            ' Preserve keeps the existing lines; only the top bound moves.
            ReDim Preserve zLines(MaxLines - 1)
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - checkLoadStringArray", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Same growth rule as checkLoadStringArray, applied to the second dimension (the line index)
    ''' of a column-by-line table.
    ''' </summary>
    Public Sub checkLoad2DStringArray(ByRef zLines(,) As String, ByRef nLines As Integer, ByRef nInc As Integer, ByRef MaxLines As Integer, ByRef qOK As Boolean)
        Dim newCol As Integer
        Dim qDbg As Boolean


        qOK = False
        On Error GoTo ErrorHandler

        If nLines > MaxLines Then
            If nLines > MaxLines + nInc Then
                MaxLines = nLines + 10
            Else
                MaxLines = MaxLines + nInc
            End If
            ' The first dimension is re-read and kept, because ReDim Preserve may change only the
            ' last dimension of a multi-dimensional array.
            newCol = UBound(zLines, 1) + 1
            ReDim Preserve zLines(newCol - 1, MaxLines - 1)
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - checkLoad2DStringArray", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Allocates nArr elements and, when qDef is set, fills them with sinit; otherwise ReDim leaves
    ''' zeros. A count of 0 still yields one element (index 0), so callers can index the array
    ''' safely afterwards. A negative count leaves sarr as it was and qOK False.
    ''' </summary>
    Public Sub AllocateSingleArray(ByRef nArr As Long, ByRef qDef As Boolean, ByRef sinit As Single, ByRef sarr() As Single, ByRef qOK As Boolean)
        Dim i As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nArr > 0 Then
            ReDim sarr(nArr - 1)
            If qDef Then
                For i = 1 To nArr
                    sarr(i - 1) = sinit
                Next i
            End If
        Else
            If nArr = 0 Then
                ReDim sarr(0)
                If qDef Then sarr(0) = sinit
            Else
                ' Leaving before qOK is set makes a negative size report failure.
                Exit Sub
            End If
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - AllocateSingleArray", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Same growth rule as checkLoad2DStringArray, for a table of Objects; only the second
    ''' dimension is extended.
    ''' </summary>
    Public Sub checkLoad2DVariantArray(ByRef vLines(,) As Object, ByRef nLines As Integer, ByRef nInc As Integer, ByRef MaxLines As Integer, ByRef qOK As Boolean)
        Dim newCol As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nLines > MaxLines Then
            If nLines > MaxLines + nInc Then
                MaxLines = nLines + 10
            Else
                MaxLines = MaxLines + nInc
            End If
            newCol = UBound(vLines, 1) + 1
            ReDim Preserve vLines(newCol - 1, MaxLines - 1)
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - checkLoad2DVariantArray", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Same growth rule as checkLoadStringArray, for a Single array.
    ''' </summary>
    Public Sub checkLoadSingleArray(ByRef sLines() As Single, ByRef nLines As Integer, ByRef nInc As Integer, ByRef MaxLines As Integer, ByRef qOK As Boolean)
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nLines > MaxLines Then
            If nLines > MaxLines + nInc Then
                MaxLines = nLines + 10
            Else
                MaxLines = MaxLines + nInc
            End If
            ReDim Preserve sLines(MaxLines - 1)
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - checkLoadSingleArray", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Same allocation rules as AllocateSingleArray: 0 gives one element and a negative count fails
    ''' without touching dArr.
    ''' </summary>
    Public Sub AllocateDoubleArray(ByRef nArr As Integer, ByRef qDef As Boolean, ByRef dInit As Double, ByRef dArr() As Double, ByRef qOK As Boolean)
        Dim i As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nArr > 0 Then
            ReDim dArr(nArr - 1)
            If qDef Then
                For i = 1 To nArr
                    dArr(i - 1) = dInit
                Next i
            End If
        Else
            If nArr = 0 Then
                ReDim dArr(0)
                If qDef Then dArr(0) = dInit
            Else
                Exit Sub
            End If
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - AllocateDoubleArray", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Same growth rule as checkLoad2DStringArray, for an Integer table.
    ''' </summary>
    Public Sub checkLoad2DLongArray(ByRef iLines(,) As Integer, ByRef nLines As Integer, ByRef nInc As Integer, ByRef MaxLines As Integer, ByRef qOK As Boolean)
        Dim newCol As Integer
        Dim qDbg As Boolean


        qOK = False
        On Error GoTo ErrorHandler

        If nLines > MaxLines Then
            If nLines > MaxLines + nInc Then
                MaxLines = nLines + 10
            Else
                MaxLines = MaxLines + nInc
            End If
            newCol = UBound(iLines, 1) + 1
            ReDim Preserve iLines(newCol - 1, MaxLines - 1)
        End If


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - checkLoad2DLongArray", qDbg)
        Resume ExitHere

    End Sub


    ''' <summary>
    ''' Same allocation rules as AllocateSingleArray, for Booleans; without qDef the elements start
    ''' False.
    ''' </summary>
    Public Sub AllocateLogicalArray(ByRef nArr As Integer, ByRef qDef As Boolean, ByRef qInit As Boolean, ByRef qArr() As Boolean, ByRef qOK As Boolean)
        Dim i As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nArr > 0 Then
            ReDim qArr(nArr - 1)
            If qDef Then
                For i = 1 To nArr
                    qArr(i - 1) = qInit
                Next i
            End If
        Else
            If nArr = 0 Then
                ReDim qArr(0)
                If qDef Then qArr(0) = qInit
            Else
                Exit Sub
            End If
        End If

        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - AllocateLogicalArray", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Splits at the first case-sensitive occurrence of ZSPLIT. "3*1.5" with "*" gives "3" and
    ''' "1.5", "*1.5" gives "" and "1.5", and a string without the separator comes back whole as
    ''' zLHS with zRHS empty. An empty or Nothing input gives two empty strings.
    ''' </summary>
    Public Sub SplitLeftRight(ByVal zStrToSplit As String, ByRef zLHS As String, ByRef zRHS As String, ByVal ZSPLIT As String)
        Dim ipos, lenstrin As Integer
        Dim qDbg As Boolean


        On Error GoTo ErrorHandler

        If String.IsNullOrEmpty(zStrToSplit) Then
            lenstrin = 0
        Else
            lenstrin = zStrToSplit.Length
        End If

        If lenstrin > 0 Then
            ipos = InStr(1, zStrToSplit, ZSPLIT, vbBinaryCompare)
            If ipos > 0 Then
                If ipos = 1 Then
                    zLHS = ""
                Else
                    zLHS = zStrToSplit.Substring(0, ipos - 1)
                End If
                If ipos = lenstrin Then
                    zRHS = ""
                Else
                    ' The right part starts one character after the match, so the routine suits
                    ' one-character separators; a trailing separator leaves zRHS empty.
                    zRHS = zStrToSplit.Substring(ipos, lenstrin - ipos)
                End If
            Else
                zLHS = zStrToSplit
                zRHS = ""
            End If
        Else
            zLHS = ""
            zRHS = ""
        End If
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in splitleftright", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Calls Show, which returns at once without waiting for the form to close; the error trap only
    ''' reports failures.
    ''' </summary>
    Public Sub ShowModalForm(ByRef iForm As Form)
        Dim iWindowHandle As Int32
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        iForm.Show()

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - ShowModalForm", qDbg)
        Resume ExitHere


    End Sub


    ''' <summary>
    ''' Appends zStr as element nArray after raising the count; mArray is the capacity and grows ten
    ''' slots at a time. With nArray 10 and mArray 10, the count becomes 11, the capacity 20, and
    ''' zStr goes to index 10.
    ''' </summary>
    Public Sub UpdateStringArray(ByRef zStr As String, ByRef zArray() As String, ByRef nArray As Integer, ByRef mArray As Integer, ByRef qOK As Boolean)
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler


        nArray = nArray + 1
        If nArray > mArray Then
            mArray = mArray + 10
            ReDim Preserve zArray(mArray - 1)
        End If

        zArray(nArray - 1) = zStr

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - UpdateStringArray", qDbg)
        Resume ExitHere


    End Sub
    ''' <summary>
    ''' Evaluates at xVal the polynomial through all points of xA and yA, which are zero-based and
    ''' equally long. It starts from the y of the nearest tabulated x and then adds one correction
    ''' per higher order, taken from the c and d difference tables. dY returns the last correction
    ''' added, a measure of the error. For xA {0,1,2}, yA {0,1,4} and xVal 1.5, the nearest point is
    ''' x=1 (ties keep the earlier point), yVal starts at 1, adds d(0)=0.5 and then c(0)=0.75, and
    ''' ends at 2.25 with dY 0.75.
    ''' </summary>
    Public Sub PolyInterpolate(ByRef xA As Double(), ByRef yA As Double(), ByRef xVal As Double, ByRef yVal As Double, ByRef dY As Double, ByRef qOK As Boolean)
        Dim m, ns As Integer
        Dim dif, dift, den, ho, hp, w As Double
        Dim c(), d() As Double
        Dim mmax As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        mmax = UBound(xA, 1) + 1
        ReDim c(mmax - 1)
        ReDim d(mmax - 1)

        ' ns is 1-based during the search; it points at the tabulated x closest to xVal, and both
        ' tables start as copies of yA.
        ns = 1
        dif = Math.Abs(xVal - xA(0))
        For m = 1 To mmax
            dift = Math.Abs(xVal - xA(m - 1))
            If dift < dif Then
                ns = m
                dif = dift
            End If
            c(m - 1) = yA(m - 1)
            d(m - 1) = yA(m - 1)
        Next m
        yVal = yA(ns - 1)
        ' From here on ns is used as a zero-based index into the tables.
        ns = ns - 1
        ' Pass m combines neighbouring entries m apart. After it, c(i-1) and d(i-1) hold the
        ' corrections that lengthen a path through the table upward or downward.
        For m = 1 To mmax - 1
            For i = 1 To mmax - m
                ho = xA(i - 1) - xVal
                hp = xA(i + m - 1) - xVal
                w = c(i) - d(i - 1)
                den = xA(i - 1) - xA(i + m - 1)
                ' Two equal xA values would divide by zero; the routine returns here with qOK
                ' still False and yVal only partly built.
                If den = 0.0 Then Return
                den = w / den
                d(i - 1) = hp * den
                c(i - 1) = ho * den
            Next i
            ' Takes the correction that keeps the path nearest the middle of the table: c when the
            ' current position is in the upper half of the remaining entries, otherwise d, moving
            ' ns down.
            If 2 * ns < mmax - m Then
                dY = c(ns)
            Else
                dY = d(ns - 1)
                ns = ns - 1
            End If
            yVal = yVal + dY
        Next m


        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - PolyInterpolate", qDbg)
        Resume ExitHere

    End Sub


    ''' <summary>
    ''' Closes the unit only when one is recorded, then clears every FILETYPE field. A second
    ''' CloseFile on the same value finds Unit 0 and does nothing but reset again.
    ''' </summary>
    Public Sub CloseFile(ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        Dim nopenfile As Integer
        Dim iFile() As Integer
        Dim zFile As String
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler


        If tFILETYPE.Unit > 0 Then
            ReDim iFile(0)
            iFile(0) = tFILETYPE.Unit
            ' FileClose takes an array of numbers, so the single unit is wrapped in a one-element
            ' array.
            FileClose(iFile)
        End If

        Reset_Renamed(tFILETYPE)



        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - CloseFile", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Tests a path by opening it for input with errors ignored, so a missing, locked or unreadable
    ''' file all report False. The number is closed afterwards either way. An empty or Nothing path
    ''' returns False without trying.
    ''' </summary>
    Public Function FileExists(path As String) As Boolean
        Dim qBack As Boolean
        Dim fnr As Short

        On Error Resume Next
        qBack = False
        If Not String.IsNullOrEmpty(path) Then
            fnr = FreeFile()
            FileOpen(fnr, path, OpenMode.Input)
            ' Under On Error Resume Next a failed FileOpen shows only in Err.Number, which is why
            ' it is read right after the open.
            If Err.Number = 0 Then
                qBack = True
            Else
                qBack = False
            End If
            Dim iFile(0) As Integer
            iFile(0) = fnr
            FileClose(iFile)
        End If
        Return qBack
    End Function

    ''' <summary>
    ''' Sets the default values of the two flags and the culture used by number parsing and
    ''' formatting.
    ''' </summary>
    Public Sub InitGlobals(ByRef qOK As Boolean)
        Dim qDbg As Boolean


        qOK = False
        On Error GoTo ErrorHandler

        qAskAboutWells_G = True
        qSortWellArrays_G = False
        ' Decks are read and written with a period as the decimal separator and English month
        ' names, whatever the machine's regional settings; new threads take the same culture.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - InitGlobals", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Breaks a full name into drive, folder, base name and a three-letter extension. For
    ''' "C:\dir\file.txt" the last separator is at 7, so driveid is "C:", path is "\dir" (the first
    ''' two characters are cut), fname is "file" and ext is "txt". The last four characters are
    ''' always treated as ".ext". An empty name leaves driveid and ext unassigned and returns fname
    ''' empty.
    ''' </summary>
    Public Sub SplitFileName(ByVal thisfile As String, ByRef driveid As String, ByRef path As String, ByRef fname As String, ByRef ext As String)
        Dim i, n As Integer
        Dim tempfile As String
        Dim isep, len As Integer
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler
        tempfile = ""
        path = ""
        fname = thisfile
        isep = 0
        If String.IsNullOrEmpty(thisfile) Then
            len = 0
        Else
            len = thisfile.Length
        End If
        If len > 0 Then
            ' Scans the whole name so isep ends at the last "\" or "/".
            For i = 1 To len
                tempfile = thisfile.Substring(i - 1, 1)
                If tempfile = "\" Or tempfile = "/" Then
                    isep = i
                End If
            Next i

            If isep > 0 Then
                ' A name that begins with "\\" gets "\\" as its drive; otherwise the first
                ' character is upper-cased and ":" is appended.
                driveid = thisfile.Substring(0, 1).ToUpper
                If thisfile.Substring(0, 2) = "\\" Then
                    driveid = "\\"
                Else
                    driveid = driveid & ":"
                End If
                path = thisfile.Substring(0, isep - 1)
                path = path.Substring(2, path.Length - 2)
                fname = thisfile.Substring(isep, len - isep)
                fname = fname.Substring(0, fname.Length - 4)
                ext = thisfile.Substring(len - 3, 3)
            Else
                driveid = ""
                path = ""
                ' Without a folder part the name is only split into base and extension, and
                ' driveid and path are emptied.
                fname = thisfile.Substring(0, len - 4)
                ext = thisfile.Substring(len - 3, 3)
            End If
        End If

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - SplitFileName", qDbg)
        Resume ExitHere


    End Sub
    ''' <summary>
    ''' Splits at the last "\" or "/" and drops that separator: "a/b/c.txt" gives "a/b" and "c.txt".
    ''' Without a separator RetPath is "" and RetFname is the whole input.
    ''' </summary>
    Public Sub file_SplitPath(ByVal OrigFile As String, ByRef RetPath As String, ByRef RetFname As String)
        Dim zTemp As String
        Dim i, lenstr As Integer
        Dim isep As Integer
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler
        zTemp = ""
        RetPath = ""
        RetFname = OrigFile
        isep = 0
        If String.IsNullOrEmpty(OrigFile) Then
            lenstr = 0
        Else
            lenstr = OrigFile.Length
            For i = 1 To lenstr
                zTemp = OrigFile.Substring(i - 1, 1)
                If zTemp = "\" Or zTemp = "/" Then
                    isep = i
                End If
            Next i
            If isep > 0 Then
                RetPath = OrigFile.Substring(0, isep - 1)
                RetFname = OrigFile.Substring(isep, lenstr - isep)
            End If
        End If

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - file_splitPath", qDbg)
        Resume ExitHere


    End Sub
    ''' <summary>
    ''' Returns zStr with every occurrence of a one-character delchar removed, so "1,000,000" with
    ''' "," gives "1000000". The scan compares single characters, so a longer delchar removes
    ''' nothing. Empty or Nothing input returns "".
    ''' </summary>
    Public Function Remove(ByVal zStr As String, ByRef delchar As String) As String
        Dim i, lenStr As Integer
        Dim zOut, zTemp As String
        Dim qOK As Boolean

        On Error GoTo ErrorHandler
        zOut = ""
        zTemp = ""
        If String.IsNullOrEmpty(zStr) Then
            lenStr = 0
        Else
            lenStr = zStr.Length
        End If
        If lenStr > 0 Then
            ' When delchar is absent the input is returned unchanged without building a new
            ' string.
            If InStr(1, zStr, delchar, vbBinaryCompare) > 0 Then
                For i = 1 To lenStr
                    zTemp = zStr.Substring(i - 1, 1)
                    If zTemp <> delchar Then
                        zOut = zOut & zTemp
                    End If
                Next i
            Else
                zOut = zStr
            End If
        End If
        Remove = zOut
ExitHere:
        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - Remove", qOK)
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Counts runs of the separator zToken outside single-quoted text, which is one less than the
    ''' number of items. Adjacent separators count once, so "a,,b" gives 1, and "'a,b',c" also gives
    ''' 1 because the comma inside the quotes is skipped. Quotes are only looked for as single
    ''' quotes.
    ''' </summary>
    Public Sub getSeparatedTokenCount(ByVal zStr As String, ByVal zToken As String, ByRef nToken As Integer, ByRef qOK As Boolean)
        Dim lenstr, ipos, i, j As Integer
        Dim zQuo As String
        Dim qMore, qOK2, qQuo As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        zQuo = ""
        nToken = 0
        If String.IsNullOrEmpty(zStr) Then
            lenstr = 0
        Else
            lenstr = zStr.Length
        End If
        zQuo = "'"
        If lenstr > 0 Then
            ipos = 1
            i = 0
            qMore = True
            ' j tracks the next quote mark still ahead; qQuo stays set while such a mark exists.
            j = InStr(1, zStr, zQuo, vbBinaryCompare)
            If j > 0 Then
                qQuo = True
            Else
                qQuo = False
            End If

            While qMore
                ipos = InStr(ipos, zStr, zToken, vbBinaryCompare)
                If qQuo Then
                    ' A separator found past the opening quote is replaced by the first separator
                    ' after the closing quote, and j then moves on to the following opening quote,
                    ' if any.
                    If ipos > j Then
                        j = InStr(j + 1, zStr, "'", vbBinaryCompare)
                        If ipos < j Then
                            ipos = j
                            ipos = InStr(ipos, zStr, zToken, vbBinaryCompare)
                        End If

                        If j < lenstr Then
                            j = InStr(j + 1, zStr, zQuo, vbBinaryCompare)
                        Else
                            j = 0
                        End If

                        If j = 0 Then
                            qQuo = False
                        End If

                    End If
                End If

                If ipos > 0 Then
                    ' A separator counts when it is the first character or is not directly after
                    ' the previous one; i remembers the previous position.
                    If ipos = 1 Or ipos - i > 1 Then
                        nToken = nToken + 1
                    End If
                    i = ipos
                    ipos = ipos + 1
                    If ipos > lenstr Then
                        qMore = False
                    End If
                Else
                    qMore = False
                End If
            End While
        End If
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - getSeperatedTokenCount", qOK2)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Finds the 1-based position of the iToken-th occurrence of zToken, counting every occurrence,
    ''' adjacent ones included, with no quote handling. For "a,b,c" and token 2 it returns 4. When
    ''' there are fewer occurrences, iPos is 0, nToken holds the number found and qOK stays False.
    ''' </summary>
    Public Sub getTokenPosition(ByVal zStr As String, ByVal zToken As String, ByVal iToken As Integer, ByRef iPos As Integer,
        ByRef nToken As Integer, ByRef qOK As Boolean)
        Dim lenStr As Integer
        Dim qMore, qOK2 As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        nToken = 0
        iPos = 0
        If String.IsNullOrEmpty(zStr) Then
            lenStr = 0
        Else
            lenStr = zStr.Length
        End If
        If lenStr > 0 Then
            ' An iToken of 0 or less is a valid request whose answer is position 0.
            If iToken > 0 Then
                qMore = True
                iPos = 1
            Else
                qMore = False
                qOK = True
                iPos = 0
            End If
            While qMore
                iPos = InStr(iPos, zStr, zToken, vbBinaryCompare)
                If iPos > 0 Then
                    nToken = nToken + 1
                    If nToken = iToken Then
                        qMore = False
                        qOK = True
                    Else
                        iPos = iPos + 1
                        If iPos > lenstr Then
                            qMore = False
                        End If
                    End If
                Else
                    iPos = 0
                    qMore = False
                End If
            End While
        End If
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - getTokenPosition", qOK2)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the last case-sensitive occurrence of zToken, or -1 when
    ''' there is none or zStr is empty. For "a.b.c" with "." the result is 4.
    ''' </summary>
    Public Function getLastPosition(ByRef zStr As String, ByRef zToken As String) As Integer
        Dim lenStr, ipos As Integer, iPosLast As Integer

        On Error GoTo ErrorHandler
        iPosLast = -1
        If String.IsNullOrEmpty(zStr) Then
            lenStr = 0
        Else
            lenStr = zStr.Length
        End If
        If lenStr > 0 Then
            ipos = InStrRev(zStr, zToken, -1, vbBinaryCompare)
            If ipos > 0 Then
                iPosLast = ipos
            End If
        End If
ExitHere:
        Return iPosLast


ErrorHandler:
        Resume ExitHere

    End Function
    ''' <summary>
    ''' Splits zStr into items at runs of zToken, leaving separators inside single quotes alone; the
    ''' quotes stay in the items. "a,,b" gives {"a","b"} and "'x,y',z" gives {"'x,y'","z"}. nArr
    ''' returns the item count. Empty or Nothing input leaves zArr and nArr as they were, with qOK
    ''' False.
    ''' </summary>
    Public Sub splitSeparatedStringIntoArray(ByRef zStr As String, ByRef zToken As String, ByRef zArr() As String, ByRef nArr As Integer, ByRef qOK As Boolean)
        Dim i, lenstr, j, iStart, iEnd, nTok2, lenTok, lenArr As Integer
        Dim zQuo As String
        Dim q2, q1, qQuo, qLoop As Boolean

        qOK = False
        On Error GoTo ErrorHandler


        zQuo = ""

        zQuo = "'"
        If String.IsNullOrEmpty(zStr) Then Exit Sub
        lenstr = zStr.Length
        ' The run count from getSeparatedTokenCount fixes the number of items (runs + 1), which
        ' also ends the loop below.
        getSeparatedTokenCount(zStr, zToken, nTok2, q1)

        If nTok2 = 0 Then
            ReDim zArr(0)
            zArr(0) = zStr
            nArr = 1
        Else
            ' ReDim gives nTok2 + 1 elements, exactly one per expected item.
            ReDim zArr(nTok2)
            iStart = 1
            lenTok = iStart
            iEnd = 1
            i = 1
            nArr = 0
            j = InStr(1, zStr, zQuo, vbBinaryCompare)
            If j > 0 Then
                qQuo = True
            Else
                qQuo = False
            End If

            q2 = True
            While q2
                If iStart <= lenstr Then
                    iStart = InStr(iStart, zStr, zToken, vbBinaryCompare)
                Else
                    iStart = 0
                End If

                ' Same quote skipping as getSeparatedTokenCount, so both routines agree on where
                ' items end.
                If qQuo Then
                    If iStart > j Then
                        j = InStr(j + 1, zStr, "'", vbBinaryCompare)
                        If iStart < j Then
                            iStart = j
                            iStart = InStr(iStart, zStr, zToken, vbBinaryCompare)
                        End If
                        If j < lenstr Then
                            j = InStr(j + 1, zStr, zQuo, vbBinaryCompare)
                        Else
                            j = 0
                        End If
                        If j = 0 Then
                            qQuo = False
                        End If
                    End If
                End If

                ' iEnd is the last character of the current item; the inner loop then swallows
                ' separators that follow directly, so a run counts as one.
                If iStart > 0 Then
                    iEnd = iStart - 1
                    lenTok = iStart
                    iStart = iStart + 1
                    qLoop = True
                    While qLoop
                        iStart = InStr(iStart, zStr, zToken, vbBinaryCompare)
                        If iStart > 0 Then
                            If iStart - lenTok = 1 Then
                                lenTok = iStart
                                iStart = iStart + 1
                            Else
                                iStart = lenTok + 1
                                qLoop = False
                            End If
                        Else
                            iStart = lenTok + 1
                            qLoop = False
                        End If
                    End While
                Else
                    ' No separator is left, so the item runs to the end of the string.
                    iEnd = lenstr
                End If
                nArr = nArr + 1
                ' i is the first character of the item; a zero or negative length, for example
                ' from a leading separator, stores an empty item.
                lenArr = iEnd - i + 1
                If lenArr > 0 Then
                    zArr(nArr - 1) = zStr.Substring(i - 1, lenArr)
                Else
                    zArr(nArr - 1) = ""
                End If
                If iStart > 0 Then i = iStart
                If nArr = nTok2 + 1 Then
                    q2 = False
                End If
            End While
        End If
        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - splitSeperatedStringIntoArray", q1)
        Resume ExitHere

    End Sub
    ''' <summary>
    ''' Counts every occurrence of zToken, stepping one character past each match, so overlapping
    ''' matches count: "aaa" with "aa" gives 2, and "a,b,,c" with "," gives 3.
    ''' </summary>
    Public Sub getTokenCount(ByVal zStr As String, ByVal zToken As String, ByRef nToken As Integer, ByRef qOK As Boolean)
        Dim lenstr, ipos As Integer
        Dim qMore, qOK2 As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        nToken = 0
        If String.IsNullOrEmpty(zStr) Then
            lenstr = 0
        Else
            lenstr = zStr.Length
        End If
        If Not String.IsNullOrEmpty(lenstr) And Not String.IsNullOrEmpty(zToken) Then
            ipos = 1
            qMore = True
            While qMore
                ipos = InStr(ipos, zStr, zToken, vbBinaryCompare)
                If ipos > 0 Then
                    nToken = nToken + 1
                    ipos = ipos + 1
                    If ipos > lenstr Then
                        qMore = False
                    End If
                Else
                    qMore = False
                End If
            End While
        End If

        qOK = True


ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - getTokenCount", qOK2)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Turns a number into short text for output. Zero gives "0". Whole numbers below 10000 in size
    ''' use Str, whose leading space is trimmed later. Sizes of 10000 and above or below 0.1 use
    ''' scientific form, so 12345 gives "1.2345E+04" and 0.05 gives "5.0000E-02". Other values get
    ''' fixed decimals that add up to eight digits: 1234.5 gives "1234.5000", 12.5 gives "12.500000"
    ''' and 0.5 gives "0.5000000".
    ''' </summary>
    Public Function MatFormat(ByRef dVal As Double) As String
        Dim lenVal As Integer
        Dim zVal As String
        Dim absVal As Double
        Dim ires As Integer
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        zVal = ""
        absVal = Math.Abs(dVal)
        If absVal = 0.0 Then
            zVal = "0"
        Else
            ' Fix equals the value only for whole numbers, so 5 gives Str(5) = " 5" and finally
            ' "5".
            If Fix(absVal) = absVal And absVal < 10000 Then
                zVal = Str(dVal)
            Else
                If absVal >= 10000 Or absVal < 0.1 Then
                    zVal = dVal.ToString("0.0000E+00")
                Else
                    If absVal >= 1000 Then
                        zVal = dVal.ToString("0000.0000")
                    Else
                        If absVal >= 100 Then
                            zVal = dVal.ToString("000.00000")
                        Else
                            If absVal >= 10 Then
                                zVal = dVal.ToString("00.000000")
                            Else
                                If absVal >= 1 Then
                                    ' Between 1 and 10, values within 0.0001 of their integer part
                                    ' print as that integer: 2.00005 gives "2", while 2.5 gives
                                    ' "2.5000000".
                                    If Math.Abs(Fix(dVal) - dVal) < 0.0001 Then
                                        ires = Fix(dVal)
                                        zVal = ires.ToString
                                    Else
                                        zVal = dVal.ToString("0.0000000")
                                    End If
                                Else
                                    zVal = dVal.ToString("0.0000000")
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        End If
        If String.IsNullOrEmpty(zVal) Then
            lenVal = 0
        Else
            lenVal = zVal.Length
            If zVal.EndsWith(".") Then zVal = zVal.Insert(0, " ")
        End If
        MatFormat = zVal.Trim

ExitHere:
        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - MatFormat", qDbg)
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Splits zStr on zSep into zArr, trims each item and returns the count in nItem; a trailing
    ''' separator adds a final empty item. Text that opens with a double quote before a separator is
    ''' kept as one item without the quotes. zArr is rebuilt from its first slot, growing 100 slots
    ''' at a time, and is cut to nItem at the end. An empty zStr gives one empty item.
    ''' </summary>
    Public Sub SplitStringIntoArrayPreserveQuotes(ByRef zStr As String, ByRef zSep As String, ByRef nItem As Integer, ByRef zArr() As String, ByRef qOK As Boolean)
        '   this routine is used for splitting generic strings 
        '   nItem is the number of items to be expected
        Dim ipos, j, k, n, ifs, ile, lenstr, lenItem, loopLen, mItems As Integer
        Dim zTemp As String
        Dim qCC, qLoop, qToken, qSpace As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        zTemp = ""
        qToken = False
        nItem = 0
        If String.IsNullOrEmpty(zStr) Then
            lenstr = 0
        Else
            lenstr = zStr.Length
        End If
        If lenstr > 0 Then
            ' zSep " " switches on whitespace mode, where a run of spaces counts as one separator.
            ' An empty zSep is detected from the text. A numeric zSep means fixed-width fields.
            If zSep <> " " Then
                qSpace = False
                If String.IsNullOrEmpty(zSep) Then
                    ' GetSeparatorToken writes the chosen separator back into zSep for the caller.
                    ' It may also replace tabs in zStr with spaces and trim it.
                    qToken = GetSeparatorToken(zStr, zSep)
                    If zSep = " " Then
                        qSpace = True
                    End If
                Else
                    If IsNumeric(zSep) Then
                        ' For example zSep "8" cuts zStr into 8-character fields; this path ends
                        ' the routine with qOK taken from the fixed split.
                        n = Val(zSep)
                        SplitFixedStringIntoArray(zStr, n, nItem, zArr, qToken)
                        qOK = qToken
                        Exit Sub
                    End If
                End If
            Else
                qSpace = True
            End If

            ipos = 1
            ifs = ipos
            qCC = True
            While qCC
                ipos = InStr(ipos, zStr, zSep, vbBinaryCompare)
                If ipos >= 1 Then
                    lenItem = ifs
                    loopLen = ipos - ifs
                    ' Moves ipos forward to the last space of the run, so "a   b" yields "a" and
                    ' then "b" rather than empty items.
                    If qSpace Then
                        For j = ipos + 1 To lenstr
                            ipos = InStr(j, zStr, zSep, vbBinaryCompare)
                            If ipos - j > 0 Then
                                ipos = j - 1
                                Exit For
                            Else
                                If ipos = 0 Then
                                    ipos = j - 1
                                    Exit For
                                End If
                            End If
                        Next j

                    End If

                    zTemp = zStr.Substring(ifs - 1, ipos - ifs)

                    ' When the text up to the first separator starts with a double quote that is
                    ' not closed before it, the item runs to the next double quote after that
                    ' separator, and the quotes are left out.
                    If InStr(zTemp, zDQU_CG, vbBinaryCompare) = 1 AndAlso InStr(2, zTemp, zDQU_CG, vbBinaryCompare) = 0 Then
                        ' For the text "a,b",c with a comma separator, the first comma is at 3,
                        ' the closing quote at 5, so loopLen is 3, ifs moves to 2 past the opening
                        ' quote, and the item taken is a,b; ipos goes to 6, past the closing
                        ' quote.
                        ile = (InStr(ipos + 1, zStr, zDQU_CG, vbBinaryCompare))
                        loopLen = ile - ifs - 1
                        ifs = ifs + 1
                        ipos = ile + 1
                    Else
                        ipos = ipos + 1
                    End If

                    ' A separator as the last character ends the loop; the empty item after it is
                    ' added below.
                    If ipos > lenstr Then
                        qCC = False
                    End If
                Else
                    lenItem = ifs
                    loopLen = lenstr - ifs + 1
                    qCC = False
                End If

                If lenItem > 0 Then
                    nItem = nItem + 1
                    If nItem > mItems Then
                        mItems = mItems + 100
                        ReDim Preserve zArr(mItems - 1)
                    End If
                    If loopLen >= 1 Then
                        zArr(nItem - 1) = zStr.Substring(ifs - 1, loopLen).Trim
                    Else
                        zArr(nItem - 1) = ""
                    End If
                    ' The next item starts just after the separator (or after the closing quote).
                    ifs = ipos
                    If ifs > lenstr Then
                        nItem = nItem + 1
                        If nItem > mItems Then
                            mItems = mItems + 100
                            ReDim Preserve zArr(mItems - 1)
                        End If
                        zArr(nItem - 1) = ""
                    End If
                End If


            End While
            ' Drops the spare slots so UBound(zArr) + 1 equals nItem.
            If nItem < mItems Then
                ReDim Preserve zArr(nItem - 1)
            End If
        Else
            ReDim zArr(0)
            nItem = 1
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        ' Error 9 (subscript out of range) rebuilds zArr with one slot and continues at the
        ' statement after the failing one; other errors end the routine with qOK False.
        Select Case Err.Number
            Case 9
                ReDim zArr(0)
                mItems = 1
                DataImporterDebug("DEBUG", ErrorToString() & " in SplitStringIntoArrayPreserveQuotes", qToken)
                Resume Next
        End Select
        DataImporterDebug("DEBUG", ErrorToString() & " in SplitStringIntoArrayPreserveQuotes", qToken)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Same splitting rules as SplitStringIntoArrayPreserveQuotes, without the double-quote
    ''' handling. zArr's current size is used as the starting capacity and grows 100 slots at a
    ''' time. "a,b" gives {"a","b"}, "a," gives {"a",""}, and "a   b" with a " " separator gives
    ''' {"a","b"}.
    ''' </summary>
    Public Sub SplitStringIntoArray(ByRef zStr As String, ByRef zSep As String, ByRef nItem As Integer, ByRef zArr() As String, ByRef qOK As Boolean)
        '   this routine is used for splitting generic strings 
        '   nItem is the number of items to be expected
        Dim ipos, n, ifs, lenstr, lenItem, loopLen, mItems As Integer
        Dim qCC, qLoop, qToken, qSpace As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        qToken = False
        nItem = 0
        ' If zArr has never been allocated, UBound fails with error 9; the handler then gives it
        ' one slot, and execution carries on from the next statement with mItems 1.
        mItems = UBound(zArr, 1) + 1
        If String.IsNullOrEmpty(zStr) Then
            lenstr = 0
        Else
            lenstr = zStr.Length
        End If
        If lenstr > 0 Then
            If zSep <> " " Then
                qSpace = False
                If String.IsNullOrEmpty(zSep) Then
                    qToken = GetSeparatorToken(zStr, zSep)
                    If zSep = " " Then
                        qSpace = True
                    End If
                Else
                    If IsNumeric(zSep) Then
                        n = Val(zSep)
                        SplitFixedStringIntoArray(zStr, n, nItem, zArr, qToken)
                        qOK = qToken
                        Exit Sub
                    End If
                End If

            Else
                qSpace = True
            End If

            n = 1
            ifs = n
            qCC = True
            While qCC
                n = InStr(n, zStr, zSep, vbBinaryCompare)
                If n >= 1 Then
                    lenItem = ifs
                    loopLen = n - ifs
                    ' Whitespace mode: n is moved to the last space of the run before the item
                    ' ends. For "a   b", n goes from 2 to 4, so the next item starts at 5.
                    If qSpace Then
                        For i = n + 1 To lenstr
                            n = InStr(i, zStr, zSep, vbBinaryCompare)
                            If n - i > 0 Then
                                n = i - 1
                                Exit For
                            Else
                                If n = 0 Then
                                    n = i - 1
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    n = n + 1
                    If n > lenstr Then
                        qCC = False
                    End If
                Else
                    lenItem = ifs
                    loopLen = lenstr - ifs + 1
                    qCC = False
                End If

                If lenItem > 0 Then
                    nItem = nItem + 1
                    If nItem > mItems Then
                        mItems = mItems + 100
                        ReDim Preserve zArr(mItems - 1)
                    End If
                    If loopLen >= 1 Then
                        zArr(nItem - 1) = zStr.Substring(ifs - 1, loopLen).Trim
                    Else
                        zArr(nItem - 1) = ""
                    End If
                    ' n points just past the separator, which is where the next item begins.
                    ifs = n
                    If ifs > lenstr Then
                        nItem = nItem + 1
                        If nItem > mItems Then
                            mItems = mItems + 100
                            ReDim Preserve zArr(mItems - 1)
                        End If
                        zArr(nItem - 1) = ""
                    End If
                End If

            End While

            If nItem < mItems Then
                ReDim Preserve zArr(nItem - 1)
            End If
        Else
            ReDim zArr(0)
            nItem = 1
        End If

        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        Select Case Err.Number
            Case 9
                ReDim zArr(0)
                mItems = 1
                Resume Next
        End Select
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - splitstringintoarray", qToken)
        Resume ExitHere

    End Sub


    ''' <summary>
    ''' Returns the next line of a file opened by OpenBinaryFileForInput. Text is gathered from a
    ''' 1800-character buffer until a CR, LF or CR-LF or LF-CR pair, the end of file, or the
    ''' MaxLen_CG limit; the line-end characters are consumed but not returned. qEndofline is set
    ''' only when the line was cut at the limit, and the rest of it comes back on the next call.
    ''' Progress is stored in tFILETYPE.iPos and iBufPos.
    ''' </summary>
    Public Function Line_Input(ByRef tFILETYPE As FILETYPE, ByRef qEndofline As Boolean) As String
        Dim zTemp As String
        ' zBuffer is Static and so shared by every FILETYPE. A file's iBufPos only means something
        ' while the buffer still holds that file's block; setting iBufPos to 0, as Release does,
        ' forces a fresh read.
        Static zBuffer As String
        Dim zData As String
        Dim nItem As Integer
        Dim pTemp As Integer
        Dim lTemp As Integer
        Dim iTemp As Integer
        Dim iStep As Integer
        Dim iItems As Integer
        Dim qTemp2 As Boolean
        Dim iQuery As Short
        Dim fPos As Int64
        Dim bPos As Integer
        Dim i, j, k, m, nLoop, nRead As Integer
        Dim qLoop, qChk, qFilled, qRep, qMore, qOK As Boolean
        Static newBinaryData() As Byte
        Dim size As Integer
        Dim fLenght As Long
        Dim startPos As Integer

        Dim zItem As String
        Dim zDecimal As String

        On Error GoTo ErrorHandler

        zTemp = ""
        zItem = ""
        zData = ""
        zDecimal = ""

        qEndofline = False
        qChk = True
        qFilled = False
        qRep = False
        qLoop = True
        nItem = 0
        nRead = MaxLen_CG


        ' Works on local copies of the position, which are written back at ExitHere; the error
        ' handler also resumes there, so a failed call still records how far it got.
        fPos = tFILETYPE.iPos
        bPos = tFILETYPE.iBufPos
        fLenght = tFILETYPE.FileLength
        iQuery = tFILETYPE.Unit

        While qLoop

            ' bPos 0 means the buffer must be refilled from file position fPos before searching
            ' it.
            If bPos = 0 Then
                bPos = 1
                ' With QEGRID_AG set, the file is not read as text: the bytes from fPos are loaded
                ' into newBinaryData and walked record by record, and zBuffer is not refilled in
                ' this branch.
                If Not QEGRID_AG Then
                    zBuffer = Space(BufLen_CG)
                    FileGet(iQuery, zBuffer, fPos)
                Else
                    '   get some values of the binary array
                    ReDim newBinaryData(LOF(iQuery) - 1)
                    ' The byte array is sized to the whole file (LOF), so a read starting at
                    ' position 1 takes all of it.
                    FileGet(iQuery, newBinaryData, fPos)

                    size = newBinaryData.Length
                    qMore = True
                    startPos = 1
                    While qMore
                        '   get the first 
                        For i = startPos To startPos + 3
                            ' Each pass first turns four bytes at startPos into eight upper-case
                            ' hex digits in zDecimal, zero-padded per byte, so the header can be
                            ' compared as text.
                            zDecimal = zDecimal + Right("0" & Hex(newBinaryData(i - 1)), 2)
                        Next
                        ' convert 
                        If zDecimal = "00000010" Then
                            ' For a matching header, the name bytes go through H2A into zItem, the
                            ' next four bytes give the value count iItems, four more bytes give
                            ' the type text zData, and four more are read after that.
                            nLoop = H2D(zDecimal)
                            For j = i To i + (nLoop / 2) - 1
                                zDecimal = Right("0" & Hex(newBinaryData(j - 1)), 2)
                                zItem = zItem + H2A(zDecimal)
                            Next j
                            zDecimal = ""
                            '   this should be the length
                            For k = j To j + 3
                                zDecimal = zDecimal & Right("0" & Hex(newBinaryData(k - 1)), 2)
                            Next k
                            iItems = H2D(zDecimal)
                            For m = k To k + 3
                                zDecimal = Right("0" & Hex(newBinaryData(m - 1)), 2)
                                zData = zData + H2A(zDecimal)
                            Next m

                            zDecimal = ""
                            '   this should be the same as the length of data
                            For i = m To m + 3
                                zDecimal = zDecimal & Right("0" & Hex(newBinaryData(i - 1)), 2)
                            Next i

                            If zDecimal = "00000010" Then
                                qMore = True
                            End If
                            startPos = i
                            ' StoreBinaryData reads the record's values and moves startPos past
                            ' them; the walk ends when startPos reaches the end of the array.
                            StoreBinaryData(zItem, iItems, zData, newBinaryData, startPos, qOK)
                            If startPos >= size Then
                                qMore = False
                            End If
                        Else
                            ' Any other four-byte header ends the walk.
                            qMore = False
                        End If
                        zDecimal = ""
                        zItem = ""
                        zData = ""
                    End While
                End If

                qRep = False
            End If
            ' The search for line ends starts at bPos, so text before it that was already returned
            ' is ignored.
            pTemp = InStr(bPos, zBuffer, DirectCast(vbCr, String), vbBinaryCompare)
            lTemp = InStr(bPos, zBuffer, DirectCast(vbLf, String), vbBinaryCompare)
            qTemp2 = True

            If pTemp > 0 Then
                If lTemp > 0 Then
                    ' A CR directly followed by LF, or an LF directly followed by CR, ends the
                    ' line; iStep skips the text plus both characters.
                    If lTemp = pTemp + 1 Then
                        iTemp = pTemp - bPos
                        iStep = iTemp + 2
                    Else
                        If lTemp = pTemp - 1 Then
                            iTemp = lTemp - bPos
                            iStep = iTemp + 2
                        Else
                            ' When the CR and LF are apart, the earlier one ends the line and only
                            ' it is skipped; the later one is found again by a later call.
                            If lTemp < pTemp Then
                                iTemp = lTemp - bPos
                                iStep = iTemp + 1
                            Else
                                iTemp = pTemp - bPos
                                iStep = iTemp + 1
                            End If
                        End If
                    End If
                Else
                    iTemp = pTemp - bPos
                    ' A lone CR at the last buffer position is not consumed. The text before it is
                    ' kept, fPos stops on it, and the refill starts with the CR, so an LF in the
                    ' next block still pairs with it.
                    If pTemp < BufLen_CG Then
                        iStep = iTemp + 1
                    Else
                        qTemp2 = False
                        qRep = True
                        iStep = iTemp
                    End If
                End If
            Else
                If lTemp > 0 Then
                    iTemp = lTemp - bPos
                    ' Same rule for an LF in the last buffer position.
                    If lTemp < BufLen_CG Then
                        iStep = iTemp + 1
                    Else
                        qTemp2 = False
                        iStep = iTemp
                        qRep = True
                    End If
                Else
                    ' Without any line end in the buffer, the rest of it is taken and the loop
                    ' refills and keeps adding to the same line. The length is clipped at the end
                    ' of file: with fPos 4000 and length 4500, the 1800 characters become 501.
                    iTemp = BufLen_CG - bPos + 1
                    If fPos + iTemp > fLenght Then
                        iTemp = fLenght - fPos + 1
                    End If
                    iStep = iTemp
                    qTemp2 = False
                    qRep = True
                End If
            End If

            If iTemp > 0 Then
                If qChk Then
                    If qFilled Then
                        zTemp = zTemp & zBuffer.Substring(bPos - 1, iTemp)
                    Else
                        zTemp = zBuffer.Substring(bPos - 1, iTemp)
                        qFilled = True
                    End If
                End If
            End If
            qLoop = Not qTemp2

            ' qRep makes the next pass, or the next call, refill the buffer from the new fPos.
            If qRep Then
                bPos = 0
            Else
                bPos = bPos + iStep
            End If
            ' fPos moves by the consumed text and line-end characters, so it stays the file
            ' position of the next unread byte.
            fPos = fPos + iStep
            nItem = nItem + iTemp
            If fPos > fLenght Then qLoop = False

            ' nItem counts the collected characters; past MaxLen_CG the call ends early and flags
            ' qEndofline.
            If nItem > nRead Then
                qChk = False
                qLoop = False
                qEndofline = True
            End If
        End While
ExitHere:
        Line_Input = zTemp
        tFILETYPE.iPos = fPos
        tFILETYPE.iBufPos = bPos

        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - Line_Input", qOK)
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Stores one binary record whose name is zKey. Names accepted by checkIfEGRIDArray become a
    ''' numeric array registered with AddEGRIDArray and filled with itemNumber values. Other names
    ''' are stored as a name/text pair in tEGRIDChar. pointer is a 1-based position into zBinary. It
    ''' is taken at the first block header and returned just past the data, so Line_Input can
    ''' continue from there.
    ''' </summary>
    Public Sub StoreBinaryData(ByRef zKey As String, ByRef itemNumber As Integer, ByRef DataType As String, ByRef zBinary() As Byte, ByRef pointer As Integer, ByRef qOKL As Boolean)
        Dim lenItem, i, j, k As Integer
        Dim zItem As String
        Dim zDecimal As String
        Dim qFound As Boolean
        Dim itemData As Integer
        Dim ripristina32 As Single
        Dim qeqit, qChk As Boolean

        On Error GoTo ErrorHandler

        zDecimal = ""
        qFound = False

        j = 0
        ' checkIfEGRIDArray strips spaces from zKey in place, so the stripped name is what
        ' AddEGRIDArray and tEGRIDChar receive.
        If checkIfEGRIDArray(zKey) Then
            qFound = True
        End If

        If qFound Then
            '   store data in an eclipse array
            AddEGRIDArray(zKey, DataType, itemNumber, tEGRIDArrayData_AG, nEGRIDArrayData_G, mEGRIDArrayData_G, qOKL, qeqit, ripristina32)

            ' Values may span several blocks; j counts the values stored so far across blocks and
            ' the loop runs until itemNumber have been stored. Each block is a four-byte prefix,
            ' lenItem bytes of four-byte values, then a four-byte suffix.
            While j < itemNumber
                '   get the first 
                For i = pointer To pointer + 3
                    ' The prefix is kept as hex text in zItem for comparing with the suffix, and
                    ' its H2D value is the block's byte count lenItem.
                    zDecimal = zDecimal + Right("0" & Hex(zBinary(i - 1)), 2)
                Next
                zItem = zDecimal
                ' convert 
                lenItem = H2D(zDecimal)
                zDecimal = ""
                For k = 1 To lenItem Step 4
                    ' After the prefix loop, i sits just past the prefix, so with k = 1 the four
                    ' bytes zBinary(i-1) to zBinary(i+2) are the first value, read most
                    ' significant byte first.
                    zDecimal = Right("0" & Hex(zBinary(i + k - 2)), 2) +
                        Right("0" & Hex(zBinary(i + k - 1)), 2) + Right("0" & Hex(zBinary(i + k)), 2) +
                        Right("0" & Hex(zBinary(i + k + 1)), 2)
                    j = j + 1
                    ' INTE values are read as unsigned hex through H2D and REAL values as
                    ' single-precision floats; any other type stores nothing, but j still
                    ' advances.
                    Select Case DataType
                        Case "INTE"
                            tEGRIDArrayData_AG(nEGRIDArrayData_G - 1).sArray(j - 1) = H2D(zDecimal)
                        Case "REAL"
                            tEGRIDArrayData_AG(nEGRIDArrayData_G - 1).sArray(j - 1) = ConvertHexToSingle(zDecimal)
                    End Select
                    zDecimal = ""
                Next

                ' With pointer 1 and lenItem 8, the prefix is bytes 1 to 4, i is 5, k ends at 9,
                ' and pointer becomes 13, the start of the suffix.
                pointer = k + i - 1

                '   this should be the same as the length of data
                For i = pointer To pointer + 3
                    zDecimal = zDecimal + Right("0" & Hex(zBinary(i - 1)), 2)
                Next
                ' The pointer moves past the suffix only when it repeats the prefix; otherwise it
                ' stays on the suffix.
                If zDecimal = zItem Then
                    pointer = i
                End If
                zDecimal = ""

            End While

            ' COORD and ZCORN records also set QCORNR_G and hand the stored array to their
            ' loaders.
            If zKey = "COORD" Then
                QCORNR_G = True
                recordEclipseKeysCORNER(zKey, 10000, qChk)
                loadEGRIDCOORD(qChk)
            Else
                If zKey = "ZCORN" Then
                    QCORNR_G = True
                    loadEGRIDZCORN(qChk)
                    recordEclipseKeysCORNER(zKey, 10001, qChk)
                End If
            End If

        Else
            '   the keyword is a character keyword
            For i = pointer To pointer + 3
                zDecimal = zDecimal + Right("0" & Hex(zBinary(i - 1)), 2)
            Next
            ' Character records have one block: the prefix gives the byte count, and each byte
            ' becomes one character through H2A.
            pointer = i
            zItem = zDecimal
            lenItem = H2D(zDecimal)
            zDecimal = ""
            For k = 1 To lenItem
                zDecimal = zDecimal + H2A(Right("0" & Hex(zBinary(pointer + k - 2)), 2))
            Next
            ' nEGRIDChar is the number of stored pairs; row 0 of tEGRIDChar holds the name and row
            ' 1 the text. The table is not grown here, so it must already have room for the next
            ' column.
            nEGRIDChar = nEGRIDChar + 1
            tEGRIDChar(0, nEGRIDChar - 1) = zKey
            tEGRIDChar(1, nEGRIDChar - 1) = zDecimal
            zDecimal = ""

            ' Same suffix check as for numeric blocks: pointer ends past the suffix only when it
            ' matches the prefix.
            pointer = k + pointer - 1

            '   this should be the same as the length of data
            For i = pointer To pointer + 3
                zDecimal = zDecimal + Right("0" & Hex(zBinary(i - 1)), 2)
            Next
            If zDecimal = zItem Then
                pointer = i
            End If

        End If


ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - StoreBinaryData", qOKL)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Says whether a record name belongs to the fixed set that StoreBinaryData stores as a numeric
    ''' array.
    ''' </summary>
    Public Function checkIfEGRIDArray(ByRef zKey As String) As Boolean
        Dim qBack As Boolean
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        qBack = False
        ' zKey is ByRef, so the caller's name also loses its spaces. The comparisons below are
        ' exact and case-sensitive.
        zKey = zKey.Replace(" ", "").Trim

        ' head arrays
        If zKey = "FILEHEAD" Or zKey = "MAPAXES" Then
            qBack = True
        Else
            '  grid arrays
            If zKey = "GRIDHEAD" Or zKey = "ENDGRID" Or zKey = "ENDLGR" Then
                qBack = True
            Else
                If zKey = "COORD" Or zKey = "COORDSYS" Or zKey = "BOXORIG" Or zKey = "ZCORN" Or
                    zKey = "ACTNUM" Or zKey = "CORSNUM" Or zKey = "HOSTNUM" Then
                    qBack = True
                Else
                    If zKey = "NNCHEAD" Or zKey = "NNC1" Or zKey = "NNC2" Or
                    zKey = "NNCL" Or zKey = "NNCG" Or zKey = "NNCHEAD" Or
                    zKey = "NNA1" Or zKey = "NNA2" Then
                        qBack = True
                    End If
                End If
            End If
        End If

        checkIfEGRIDArray = qBack

ExitHere:
        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in CommonProcessor - checkIfEGRIDArray", qDbg)
        Resume ExitHere


    End Function

    ''' <summary>
    ''' Converts hex text to a number by adding each digit times 16 to the power of its place,
    ''' rightmost first: "1A" gives 10 + 1*16 = 26 and "00FF" gives 255. Lower case is accepted
    ''' through UCase. A character outside 0-9 and A-F adds nothing but still takes a place.
    ''' </summary>
    Public Function H2D(ByVal hexValue As String) As Long
        Dim i As Long
        Dim power As Long
        Dim Char1 As String
        Dim lenStr As Integer
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        hexValue = UCase(hexValue)

        For i = 1 To Len(hexValue)
            Char1 = Mid(hexValue, Len(hexValue) - i + 1, 1)
            Select Case Char1
                Case "0"
                    H2D = H2D + (16 ^ (i - 1)) * 0
                Case "1"
                    H2D = H2D + (16 ^ (i - 1)) * 1
                Case "2"
                    H2D = H2D + (16 ^ (i - 1)) * 2
                Case "3"
                    H2D = H2D + (16 ^ (i - 1)) * 3
                Case "4"
                    H2D = H2D + (16 ^ (i - 1)) * 4
                Case "5"
                    H2D = H2D + (16 ^ (i - 1)) * 5
                Case "6"
                    H2D = H2D + (16 ^ (i - 1)) * 6
                Case "7"
                    H2D = H2D + (16 ^ (i - 1)) * 7
                Case "8"
                    H2D = H2D + (16 ^ (i - 1)) * 8
                Case "9"
                    H2D = H2D + (16 ^ (i - 1)) * 9
                Case "A"
                    H2D = H2D + (16 ^ (i - 1)) * 10
                Case "B"
                    H2D = H2D + (16 ^ (i - 1)) * 11
                Case "C"
                    H2D = H2D + (16 ^ (i - 1)) * 12
                Case "D"
                    H2D = H2D + (16 ^ (i - 1)) * 13
                Case "E"
                    H2D = H2D + (16 ^ (i - 1)) * 14
                Case "F"
                    H2D = H2D + (16 ^ (i - 1)) * 15
            End Select
        Next i

ExitHere:
        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - H2D", qDbg)
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Turns two hex digits into the character with that code through Chr, so "41" gives "A".
    ''' </summary>
    Public Function H2A(ByVal hexValue As String) As String
        Dim convert As String
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        convert = CStr(Chr(Val("&H" & hexValue)))

ExitHere:
        Return convert

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - H2A", qDbg)
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Reads eight hex digits as four bytes in text order, reverses them because BitConverter reads
    ''' the machine's little-endian order, and returns the single-precision value: "3F800000" gives
    ''' 1.0. An odd number of digits, more than eight, or a non-hex digit is rethrown as a
    ''' FormatException carrying the original error.
    ''' </summary>
    Function ConvertHexToSingle(ByVal hexValue As String) As Single
        Dim bytes() As Byte
        Dim position As Integer
        Dim i As Integer

        Try
            position = 0
            i = 0
            bytes = New Byte(3) {}

            While (position <= (hexValue.Length - 1))
                bytes(i) = Byte.Parse(CStr(hexValue(position)) & CStr(hexValue(position + 1)), Globalization.NumberStyles.HexNumber)
                i = i + 1
                position = position + 2
            End While

            Array.Reverse(bytes)

            Return BitConverter.ToSingle(bytes, 0)
        Catch ex As Exception
            Throw New FormatException("The supplied hex value is either empty or in an incorrect format. Use the following format: 00000000", ex)
        End Try
    End Function

    ''' <summary>
    ''' True while iPos lies between 1 and FileLength. A cleared FILETYPE (iPos 0) or a position
    ''' past the last byte, such as 101 for a 100-byte file, gives False.
    ''' </summary>
    Public Function ReadStatus(ByRef tFILETYPE As FILETYPE) As Boolean
        Dim qOK, qQuery As Boolean

        On Error GoTo ErrorHandler

        If tFILETYPE.iPos > tFILETYPE.FileLength Or tFILETYPE.iPos = 0 Then
            qQuery = False
        Else
            qQuery = True
        End If
ExitHere:
        Return qQuery

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - ReadStatus", qOK)
        Resume ExitHere


    End Function

    ''' <summary>
    ''' Saves the current position so Release can rewind to it later.
    ''' </summary>
    Public Sub Pause(ByRef tFILETYPE As FILETYPE)
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        tFILETYPE.Pause = tFILETYPE.iPos

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - Pause", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Opens an existing file for raw reads and prepares tFILETYPE for Line_Input. A missing file
    ''' leaves tFILETYPE untouched and qOK False.
    ''' </summary>
    Public Sub OpenBinaryFileForInput(ByVal zFile As String, ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        Dim idx As Integer
        Dim fnr As Short
        Dim lenFile As Int64
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler
        If FileExists(zFile) Then
            fnr = FreeFile()
            FileOpen(fnr, zFile, OpenMode.Binary, OpenAccess.Read)
            tFILETYPE.Filename = zFile
            tFILETYPE.Unit = fnr
            ' FileGet positions are 1-based, so reading starts at 1; iBufPos 0 forces the first
            ' Line_Input call to fill its buffer.
            tFILETYPE.iPos = 1
            lenFile = LOF(fnr)
            tFILETYPE.FileLength = LOF(fnr)
            tFILETYPE.iBufPos = 0
            qOK = True
            ' The test is case-sensitive and only ever sets the global flag, so it stays on for
            ' later opens until other code clears it.
            idx = InStr(1, zFile, "EGRID", vbBinaryCompare)
            If idx > 0 Then QEGRID_AG = True
        End If


ExitHere:
        Exit Sub


ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - OpenBinaryFileForInput", qDbg)
        Resume ExitHere

    End Sub


    Public Sub Release(ByRef tFILETYPE As FILETYPE)
        '   releases the file pause
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        ' Rewinds to the position saved by Pause; with no earlier Pause this is 0, which
        ' ReadStatus reports as not readable.
        tFILETYPE.iPos = tFILETYPE.Pause
        tFILETYPE.LastPos = tFILETYPE.iPos
        ' The shared buffer still holds text from the old position, so bPos 0 makes Line_Input
        ' read it again from the rewound position.
        tFILETYPE.iBufPos = 0


ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - Release", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Appends zEntry to zRow as a fixed-width column as wide as zDefault, joined by one space.
    ''' LSet pads or cuts the entry: with zDefault "xxxxx", "ab" becomes "ab   " and "abcdefg"
    ''' becomes "abcde". An empty zDefault adds an empty column.
    ''' </summary>
    Public Sub upDateTableRow(ByRef zEntry As String, ByRef zDefault As String, ByRef zRow As String, ByRef qOK As Boolean)
        Dim lenStr As Integer
        Dim zTemp2 As String
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        zTemp2 = ""

        zTemp2 = zDefault
        If String.IsNullOrEmpty(zTemp2) Then
            lenStr = 0
        Else
            lenStr = zTemp2.Length
        End If
        zTemp2 = LSet(zEntry, lenStr)
        If zRow = "" Then
            zRow = zTemp2
        Else
            zRow = zRow & " " & zTemp2
        End If

        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - UpdateTableRow", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Turns a flat Single array into a 3D array indexed (x, y, z). Rectangular arrays keep their
    ''' last index fastest in memory, so a block copy into sarr3 sized (Nz, Ny, Nx) places flat
    ''' element x + Nx*(y + Ny*z) at sarr3(z, y, x), and the loops then swap the indices. With Nx 2,
    ''' Ny 1, Nz 1, {a, b} gives sArr3d(0,0,0) = a and sArr3d(1,0,0) = b. sarr needs at least
    ''' Nx*Ny*Nz elements.
    ''' </summary>
    Public Sub get3DSingleArray(ByRef sarr As Single(), ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer,
        ByRef sArr3d(,,) As Single, ByRef qOK As Boolean)
        Dim i, j, k, mbytes As Integer
        Dim qok2 As Boolean
        Dim sarr3(,,) As Single


        qOK = False
        On Error GoTo ErrorHandler

        ReDim sArr3d(Nx - 1, Ny - 1, Nz - 1)
        mbytes = Nx * Ny * Nz * 4

        ReDim sarr3(Nz - 1, Ny - 1, Nx - 1)

        ' The byte count is four per Single, matching LenSgl_CG.
        CopyMemorySingle(sarr3(0, 0, 0), sarr(0), mbytes)

        For i = 0 To Nx - 1
            For j = 0 To Ny - 1
                For k = 0 To Nz - 1
                    sArr3d(i, j, k) = sarr3(k, j, i)
                Next
            Next
        Next

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromlibs - get3DSingleArray", qok2)
        Resume ExitHere


    End Sub
    ''' <summary>
    ''' Clears every field without closing the file; CloseFile calls it after FileClose, and Unit 0
    ''' then marks the value as closed.
    ''' </summary>
    Public Sub Reset_Renamed(ByRef tFILETYPE As FILETYPE)
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        tFILETYPE.FileLength = 0
        tFILETYPE.Filename = ""
        tFILETYPE.iPos = 0
        tFILETYPE.LastPos = 0
        tFILETYPE.Pause = 0
        tFILETYPE.Unit = 0
        tFILETYPE.iBufPos = 0

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - Reset", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Same allocation rules as AllocateSingleArray, for Integers.
    ''' </summary>
    Public Sub AllocateLongArray(ByRef nArr As Integer, ByRef qDef As Boolean, ByRef iInit As Integer, ByRef lArr() As Integer, ByRef qOK As Boolean)
        Dim i As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        If nArr > 0 Then
            ReDim lArr(nArr - 1)
            If qDef Then
                For i = 1 To nArr
                    lArr(i - 1) = iInit
                Next i
            End If
        Else
            If nArr = 0 Then
                ReDim lArr(0)
                If qDef Then lArr(0) = iInit
            Else
                Exit Sub
            End If
        End If


        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - AllocateLongArray", qDbg)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Creates or truncates zFile for text output and records the unit and name. The position
    ''' fields of tFILETYPE are left as they were.
    ''' </summary>
    Public Sub OpenFileForOutput(ByVal zFile As String, ByRef tFILETYPE As FILETYPE, ByRef qOK As Boolean)
        Dim fnr As Short
        Dim qDbg As Boolean

        qOK = False

        On Error GoTo ErrorHandler

        fnr = FreeFile()

        FileOpen(fnr, zFile, OpenMode.Output)
        tFILETYPE.Unit = fnr
        tFILETYPE.Filename = zFile

        qOK = True

ExitHere:
        Exit Sub


ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - OpenFileForOutput", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Replaces the field after the iToken-th separator of zStr with zInsert, where a field runs up
    ''' to the next separator. Separators are counted one by one, with no quote handling. For
    ''' "a,b,c" with ",", token 1 gives "a,X,c" and token 0 replaces the first field, giving
    ''' "X,b,c". Token 3 is past the two existing separators, so one separator is added and the
    ''' result is "a,b,c,X".
    ''' </summary>
    Public Sub upDateTokenString(ByVal zInsert As String, ByVal iToken As Integer, ByVal zToken As String,
        ByRef zStr As String, ByRef qOK As Boolean)
        Dim lenStr, iStartToken, jStartToken, nTokens As Integer
        Dim zBefore, zAfter, zStart As String
        Dim qChk As Boolean
        Dim i As Integer

        qOK = False

        On Error GoTo ErrorHandler
        zBefore = ""
        zAfter = ""
        zStart = ""
        getTokenCount(zStr, zToken, nTokens, qChk)

        If nTokens < iToken Then
            zBefore = zStr
            zAfter = zInsert
            zStart = ""

            ' Adds the missing separators before the new field: one for each token number from
            ' nTokens + 1 up to iToken.
            For i = nTokens + 1 To iToken
                zStart = zStart & zToken
            Next i
        Else
            getTokenPosition(zStr, zToken, iToken, iStartToken, nTokens, qChk)
            '       find out the position of the string
            If String.IsNullOrEmpty(zStr) Then
                lenStr = 0
            Else
                lenStr = zStr.Length
            End If
            If iStartToken > 0 Then
                ' zBefore keeps everything up to and including the chosen separator.
                zBefore = zStr.Substring(0, iStartToken)
            Else
                zBefore = ""
            End If

            If iStartToken < lenStr Then
                zAfter = zStr.Substring(iStartToken, lenStr - iStartToken).Trim
            Else
                zAfter = ""
            End If

            If String.IsNullOrEmpty(zAfter) Then
                lenStr = 0
            Else
                lenStr = zAfter.Length
            End If
            If lenStr > 0 Then
                ' Skips the old field up to the next separator, which is kept, together with the
                ' rest of the line.
                jStartToken = InStr(1, zAfter, zToken, vbBinaryCompare)
                If jStartToken > 1 Then
                    zAfter = zAfter.Substring(jStartToken - 1, lenStr - jStartToken + 1).Trim
                Else
                    ' Without a later separator the old field was the last one, so nothing remains
                    ' after the insert.
                    If jStartToken = 0 Then
                        zAfter = ""
                    End If
                End If
            End If

            zStart = zInsert
        End If

        '       put it all together
        zStr = zBefore & zStart & zAfter
        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - UpdateTokenString", qChk)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Interprets one argument, expanding a repeat written as count*value. "2*1.5" gives nArgs 2
    ''' and {"1.5","1.5"}, and "3*" gives three "*" entries. Text that starts with a letter, or that
    ''' held single quotes and begins or ends with "*", is kept as one argument and needs zArgs to
    ''' have at least one slot. If the part before "*" is not numeric, nArgs and zArgs are left
    ''' unchanged and qOK is still set.
    ''' </summary>
    Public Sub InterPretMultipleArgs(ByRef zStr As String, ByRef zArgs() As String, ByRef nArgs As Integer, ByRef qOK As Boolean)
        Dim ipos, i As Integer
        Dim zTemp, zTemp2 As String
        Dim qTemp, q2 As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        zTemp = ""
        zTemp2 = ""

        ' Single quotes are replaced by spaces in the caller's zStr before anything else is
        ' checked.
        q2 = InStr(1, zStr, "'", vbBinaryCompare) > 0

        If q2 Then
            zStr = zStr.Replace("'", " ").Trim
        End If

        If String.IsNullOrEmpty(zStr) Then
            zTemp = ""
        Else
            zTemp = zStr.Substring(0, 1)
        End If

        If zTemp Like "[A-Za-z']" Or (q2 And zStr.Substring(zStr.Length - 1, 1) = "*") Or (q2 And zStr.Substring(0, 1) = "*") Then
            nArgs = 1
            zArgs(nArgs - 1) = zStr
        Else
            SplitLeftRight(zStr, zTemp, zTemp2, "*")
            If IsNumeric(zTemp) Then
                zTemp2 = zTemp2.Trim
                ' An empty value after "*" is stored as "*".
                If zTemp2 = "" Then
                    zTemp2 = "*"
                End If
                nArgs = Val(zTemp)
                ' zArgs is recreated, losing its contents, only when it is too small; otherwise it
                ' is overwritten from the start and slots after nArgs keep their old values.
                If UBound(zArgs, 1) + 1 < nArgs Then ReDim zArgs(nArgs - 1)
                For i = 1 To nArgs
                    zArgs(i - 1) = zTemp2
                Next i
            End If
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - InterpretMultipleArgs", qTemp)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Gets a free file number, opens zFile for text output (creating or truncating it) and returns
    ''' the number in iFile for CloseOutputFile.
    ''' </summary>
    Public Sub OpenOutputFile(ByRef zFile As String, ByRef iFile As Short, ByRef qOK As Boolean)
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        iFile = FreeFile()
        FileOpen(iFile, zFile, OpenMode.Output)

        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - OpenOutputFile", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Closes a number returned by OpenOutputFile; FileClose needs the number wrapped in an array.
    ''' </summary>
    Public Sub CloseOutputFile(ByRef iFile As Short, ByRef qOK As Boolean)
        Dim ifile2() As Integer
        Dim qDbg As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        ReDim ifile2(0)
        ifile2(0) = iFile
        FileClose(ifile2)

        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - CloseOutputFile", qDbg)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Maps a month name to 1 to 12 using its first three letters in any case, so "january" and
    ''' "Jan" give 1; "JLY" is also read as 7. Anything shorter or unknown gives 0, and so does a
    ''' Nothing input, through the error trap.
    ''' </summary>
    Public Function MonthIndex(ByVal zMonth As String) As Integer
        Dim lenStr As Integer
        Dim qDbg As Boolean

        On Error GoTo ErrorHandler

        MonthIndex = 0
        zMonth = zMonth.ToUpper
        If String.IsNullOrEmpty(zMonth) Then
            lenStr = 0
        Else
            lenStr = zMonth.Length
        End If
        If lenStr > 2 Then
            zMonth = zMonth.Substring(0, 3)
            If zMonth = "JAN" Then
                MonthIndex = 1
            Else
                If zMonth = "FEB" Then
                    MonthIndex = 2
                Else
                    If zMonth = "MAR" Then
                        MonthIndex = 3
                    Else
                        If zMonth = "APR" Then
                            MonthIndex = 4
                        Else
                            If zMonth = "MAY" Then
                                MonthIndex = 5
                            Else
                                If zMonth = "JUN" Then
                                    MonthIndex = 6
                                Else
                                    If zMonth = "JUL" Or zMonth = "JLY" Then
                                        MonthIndex = 7
                                    Else
                                        If zMonth = "AUG" Then
                                            MonthIndex = 8
                                        Else
                                            If zMonth = "SEP" Then
                                                MonthIndex = 9
                                            Else
                                                If zMonth = "OCT" Then
                                                    MonthIndex = 10
                                                Else
                                                    If zMonth = "NOV" Then
                                                        MonthIndex = 11
                                                    Else
                                                        If zMonth = "DEC" Then
                                                            MonthIndex = 12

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

ExitHere:
        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - MonthIndex", qDbg)
        Resume ExitHere


    End Function

    ''' <summary>
    ''' Splits zStr at spaces into zArr; trimming the rest after each cut makes runs of spaces act
    ''' as one, so "a  b c" gives {"a","b","c"}. A leading space yields an empty first item, and
    ''' tabs are not separators. zArr must already be allocated and grows ten slots at a time. Only
    ''' nArr entries are meaningful.
    ''' </summary>
    Public Sub splitSSVLineIntoArray(ByVal zStr As String, ByRef zArr() As String, ByRef nArr As Integer, ByRef qOK As Boolean)
        Dim ipos, lenstr, mItems As Integer
        Dim qChk, qChk3 As Boolean
        Dim zItem As String

        qOK = False
        On Error GoTo ErrorHandler

        zItem = ""
        If String.IsNullOrEmpty(zStr) Then
            lenstr = 0
        Else
            lenstr = zStr.Length
        End If
        nArr = 0
        mItems = UBound(zArr, 1) + 1
        If lenstr > 0 Then
            nArr = 0
            qChk3 = True
            While qChk3
                ' zStr is a ByVal copy, so shortening it here does not change the caller's string.
                ipos = InStr(1, zStr, " ", vbBinaryCompare)
                If ipos > 0 Then
                    zItem = zStr.Substring(0, ipos - 1)
                    lenstr = zStr.Length
                    zStr = zStr.Substring(ipos, lenstr - ipos)
                Else
                    zItem = zStr
                    zStr = ""
                End If
                zStr = zStr.Trim

                nArr = nArr + 1
                If nArr > mItems Then
                    mItems = mItems + 10
                    ReDim Preserve zArr(mItems - 1)
                End If

                zArr(nArr - 1) = zItem
                If zStr = "" Then qChk3 = False
            End While
        End If
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in splitSSVLineIntoArray", qChk)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Writes the values of one line of tokens into sOut, starting at index iPos. A token "n*v"
    ''' writes v n times, and "n*" or a non-numeric v writes n zeros; a plain token writes its
    ''' value, or 0 if it is not numeric. nArr comes back as the number of values written. Tokens
    ''' {"2*1.5","7"} at iPos 0 give 1.5, 1.5, 7 and nArr 3. sOut must be allocated beforehand.
    ''' </summary>
    Public Sub copyEclipseArrayLine(ByRef zIn() As String, ByRef nArr As Integer, ByRef iPos As Integer,
        ByRef sOut() As Single, ByRef qOK As Boolean)
        Dim i, j, iloop, nloop, itotal As Integer
        Dim qChk As Boolean
        Dim v, w As Single
        Dim zCount, zValue As String

        qOK = False
        On Error GoTo ErrorHandler

        zCount = ""
        zValue = ""
        itotal = 0
        j = iPos

        For i = 1 To nArr
            If InStr(1, zIn(i - 1), "*", vbBinaryCompare) > 0 Then
                SplitLeftRight(zIn(i - 1), zCount, zValue, "*")
                nloop = Val(zCount)
                ' For a repeat, sOut grows just enough for its last value, keeping the existing
                ' values.
                If j + nloop > UBound(sOut, 1) Then
                    ReDim Preserve sOut(j + nloop - 1)
                End If
                If IsNumeric(zValue) And Not String.IsNullOrEmpty(zValue) Then
                    v = Val(zValue)
                    For iloop = 1 To nloop
                        sOut(j + iloop - 1) = v
                    Next
                Else
                    For iloop = 1 To nloop
                        sOut(j + iloop - 1) = 0
                    Next
                End If
                itotal = itotal + nloop
            Else
                ' For a single value, sOut grows with about 100 spare slots so later tokens seldom
                ' cause a resize.
                If j + 1 > UBound(sOut, 1) Then ReDim Preserve sOut(j + 100)
                itotal = itotal + 1
                If IsNumeric(zIn(i - 1)) Then
                    sOut(j) = Val(zIn(i - 1))
                Else
                    sOut(j) = 0
                End If
            End If
            ' j is always recomputed from iPos and the running total, so after each token it
            ' points at the next free slot.
            j = iPos + itotal
        Next i

        nArr = itotal
        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - copyEclipseArrayLine", qChk)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Cuts zStr into LenRec-wide fields and trims each one; the last field may be shorter.
    ''' "abcdefghij" with width 4 gives "abcd", "efgh" and "ij". A width of 0 or less does nothing
    ''' and still reports success.
    ''' </summary>
    Private Sub SplitFixedStringIntoArray(ByRef zStr As String, ByRef LenRec As Integer, ByRef nItem As Integer, ByRef zArr() As String, ByRef qOK As Boolean)
        Dim i, lenStr As Integer
        Dim iStart(), iEnd() As Integer
        Dim qChk As Boolean

        qOK = False
        On Error GoTo ErrorHandler

        ReDim iStart(0)
        ReDim iEnd(0)

        If LenRec > 0 Then
            If String.IsNullOrEmpty(zStr) Then
                lenStr = 0
            Else
                lenStr = zStr.Length
            End If
            ' getFixedTokenPositions keeps the last length and width in Static variables and skips
            ' the work when both repeat. The empty call clears them so the positions are filled in
            ' for the fresh iStart and iEnd arrays.
            getFixedTokenPositions("", 0, nItem, iStart, iEnd, qChk)
            getFixedTokenPositions(zStr, LenRec, nItem, iStart, iEnd, qChk)
            If nItem > 0 Then
                ' zArr is recreated only when its size differs from the field count; otherwise its
                ' slots are overwritten.
                If UBound(zArr, 1) + 1 <> nItem Then
                    ReDim zArr(nItem - 1)
                End If
                For i = 1 To nItem
                    lenStr = iEnd(i - 1) - iStart(i - 1) + 1
                    zArr(i - 1) = zStr.Substring(iStart(i - 1) - 1, lenStr).Trim
                Next i
            End If
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - SplitFixedStringIntoArray", qChk)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Computes 1-based start and end positions of LenRec-wide fields, with the remainder as a
    ''' shorter last field. For length 10 and width 4, the starts are 1, 5, 9 and the ends 4, 8, 10,
    ''' with nRead 3. Empty text resets the remembered length and width and returns nRead 0. A width
    ''' of 0 on non-empty text raises division by zero and ends in the handler with qOK False.
    ''' </summary>
    Private Sub getFixedTokenPositions(ByRef zStr As String, ByVal LenRec As Integer, ByRef nRead As Integer, ByRef iStart() As Integer, ByRef iEnd() As Integer, ByRef qOK As Boolean)
        Dim lenStr, iL2 As Integer
        Static iL0, iL1 As Integer
        Dim qLoop As Boolean
        Dim newLength As Integer
        Dim newMod As Integer
        Dim iMax As Integer
        Dim j, jStop As Integer

        '   this routine returns the length of the
        '   the string and splits the string into elements of LenRec

        qOK = False
        On Error GoTo ErrorHandler

        If String.IsNullOrEmpty(zStr) Then
            lenStr = 0
        Else
            lenStr = zStr.Length
        End If
        If lenStr = 0 Then
            '       nothing checks out
            nRead = 0
            iL0 = 0
            iL1 = 0
        Else
            ' When the length and width match the previous call, iStart, iEnd and nRead are left
            ' as the caller passed them.
            If lenStr <> iL0 Or LenRec <> iL1 Then
                newMod = lenStr Mod LenRec
                newLength = lenStr \ LenRec
                If newMod = 0 Then
                    jStop = newLength
                Else
                    jStop = newLength + 1
                End If
                ReDim iStart(jStop - 1)
                ReDim iEnd(jStop - 1)

                For j = 1 To newLength
                    iStart(j - 1) = (j - 1) * LenRec + 1
                    iEnd(j - 1) = j * LenRec
                Next j
                If newMod > 0 Then
                    iStart(jStop - 1) = newLength * LenRec + 1
                    iEnd(jStop - 1) = lenStr
                End If
                nRead = jStop
                iL0 = lenStr
                iL1 = LenRec
            End If
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - getFixedTokenPositions", qLoop)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Decides whether a line's items are separated by commas or spaces and writes "," or " " into
    ''' zSep. No comma gives " ". A comma with no quote marks, or a comma before a quote mark, gives
    ''' ",". Otherwise the characters just past the closing quote are checked, or just before the
    ''' opening quote when the closing quote ends the line. Spaces are skipped, a comma there gives
    ''' ",", and any other character leaves the last choice. When that check never runs, zSep stays
    ''' "none". Returns True once finished.
    ''' </summary>
    Public Function GetSeparatorToken(ByRef zIn As String, ByRef zSep As String) As Boolean
        Dim i, j, lenDelim, iChk3, iComma As Integer
        Dim zTemp, zDelim As String
        Dim qComma, qSlash, qQuote, qFound, qChk3, qChk10 As Boolean

        GetSeparatorToken = False
        On Error GoTo ErrorHandler

        zTemp = ""
        zDelim = ""
        zSep = "none"

        zTemp = zIn.Trim
        If String.IsNullOrEmpty(zTemp) Then
            lenDelim = 0
        Else
            lenDelim = zTemp.Length
        End If

        ' Tabs are turned into spaces in the caller's zIn, which is also trimmed, so later
        ' splitting sees spaces only.
        qChk10 = InStr(1, zTemp, vbTab, vbBinaryCompare) > 0

        If qChk10 Then
            zIn = zIn.Replace(vbTab, " ")
            zIn = zIn.Trim
            zTemp = zIn
            lenDelim = zTemp.Length
            qChk10 = False
        End If

        qSlash = InStr(1, zTemp, " ", vbBinaryCompare) > 0
        iChk3 = InStr(1, zTemp, "'", vbBinaryCompare)
        j = InStr(1, zTemp, zDQU_CG, vbBinaryCompare)
        qQuote = (iChk3 > 0 Or j > 0)
        iComma = InStr(1, zTemp, ",", vbBinaryCompare)
        qComma = iComma > 0

        If qComma Then
            If qQuote Then
                ' The comparison only looks at quote marks that are present; a missing one has
                ' position 0, which no comma position is below.
                If iComma < iChk3 Or iComma < j Then
                    zSep = ","
                Else
                    qChk3 = True
                    If iChk3 > 0 Then
                        zDelim = "'"
                        i = iChk3
                    Else
                        If j > 0 Then
                            zDelim = zDQU_CG
                            i = j
                            iChk3 = j
                        End If
                    End If
                    '                   try and figure out if ifs a separator or not
                    If i < lenDelim Then
                        ' i becomes the closing quote. With text after it the scan moves forward
                        ' (j = 1); when the closing quote ends the line, the scan moves backward
                        ' from the opening quote (j = -1).
                        i = InStr(i + 1, zTemp, zDelim, vbBinaryCompare)
                        If iChk3 > 1 Or i < lenDelim Then
                            If i < lenDelim Then
                                j = 1
                            Else
                                j = -1
                                i = iChk3
                            End If
                            i = i + j
                            qChk3 = True
                            ' In "'a,b' c" the comma sits inside the quotes. The scan after the
                            ' closing quote first meets a space and sets " ", then meets "c" and
                            ' stops, so spaces are the separator. In "'a b', c" it meets the comma
                            ' first and chooses ",".
                            While qChk3
                                zDelim = zTemp.Substring(i - 1, 1)
                                If zDelim = "," Then
                                    zSep = ","
                                    qChk3 = False
                                Else
                                    If zDelim = " " Then
                                        zSep = " "
                                        i = i + j
                                        '                                   test and see if it actually is
                                        If j > 0 Then
                                            If i > lenDelim Then
                                                qChk3 = False
                                            End If
                                        Else
                                            If i < 1 Then
                                                qChk3 = False
                                            End If
                                        End If
                                    Else
                                        qChk3 = False
                                    End If
                                End If
                            End While
                        End If
                    End If
                End If
            Else
                zSep = ","
            End If
        Else
            If qSlash Then
                '       the delimiter is a " "
                zSep = " "
            Else
                zSep = " "
            End If
        End If
        GetSeparatorToken = True

ExitHere:
        Exit Function

ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in fromLibs - getSeparatorToken", qFound)
        Resume ExitHere

    End Function

End Module
