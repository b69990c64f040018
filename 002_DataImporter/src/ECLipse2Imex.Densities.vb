' Translates density-related ECLIPSE keywords into IMEX text, covering oil, water and gas
' densities or gravities, API-grouped density tables, pinch-out tolerance, PRVD tables and PORV,
' and also writes IMEX section banners. Most routines follow the same path:
' getEclipseKeywordLimits gives the 1-based range of data lines in zEclipse_AG,
' FlagKeywordAsTransLated marks the keyword, and each line is handled in turn. Comment lines go to
' TransLateCommentsToImex, data lines are split by processEclipseArgumentLine and flagged with
' FlagLineAsTransLated, and the results go out through InsertLines. Behaviour is driven by
' module-level state such as NTPVT_G, zUnits_G, QE300_G and the phase flags. Every routine leaves
' qOK False unless it reaches its end; a runtime error is logged through DataImporterDebug, and
' the routine then returns.
Option Strict Off
Option Explicit On

Partial Module ECLipse2Imex


'//////////////////////////////////////////////////////////////////////////////
' INPUT DATA SECTION //
    '//////////////////////////////////////////////////////////////////////////////
    Public Sub TransLateEclipseKeysDENSITY(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, _
     ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' qOK is set True only at the end. A runtime error, for example CDbl on a field that is
        ' not a number, jumps to ErrorHandler, which logs the error and returns through WrapUp
        ' with qOK still False.
        qOK = False
        On Error GoTo ErrorHandler
        Dim iCount As Integer
        Dim iDum As Integer
        Dim iLine As Integer
        Dim iLine1 As Integer
        Dim m As Integer
        Dim n As Integer
        Dim nArg As Integer
        Dim nArgc As Integer
        Dim qTrans As Boolean
        Dim zArg() As String
        Dim zArgc() As String
        Dim zArgs() As String
        Dim zLine As String
        Dim z2ndArgs() As String
        Dim zms As String 'message displayed when there's a mismatch
        Dim zOil As String = "" 'for OIL line
        Dim zWater As String = "" 'for WATER line
        Dim zGas As String = "" 'for GAS line
        ReDim zArgc(0)
        Dim density As Double

        ' The second out value (iDum) identifies the keyword for FlagKeywordAsTransLated, m and n
        ' bound the data lines, and nArg decides whether any table is built. When nArg is 0, only
        ' the keyword is flagged.
        Call getEclipseKeywordLimits(iPos, iDum, m, n, nArg, qTrans)
        Call FlagKeywordAsTransLated(iPos, iDum, nTrans, nTransKey, qTrans)

        If nArg > 0 Then

            '     Determine size of all tables (all must be of same size)
            iCount = NTPVT_G
            ' There is one slot per PVT region. Slot k-1 holds region k's oil line (zArg), water
            ' line (z2ndArgs) and gas line (zArgs). Slots that are never filled stay Nothing but
            ' are still handed to InsertLines.
            ReDim z2ndArgs(iCount - 1)
            ReDim zArgs(iCount - 1)
            ReDim zArg(iCount - 1)
            iLine = 0

            '     Process all entries
            For iLine1 = m To n

                zLine = zEclipse_AG(iLine1 - 1)
                If checkIfCommentLine(zLine) Then
                    ' Comment lines go to the zImexIO_AG buffer and do not advance iLine, so they
                    ' never consume a slot.
                    Call TransLateCommentsToImex(qComments, iLine1 + 1, iLine1, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, qTrans)
                Else
                    ' The fields in zArgc are used below by position: index 0 as oil, 1 as water
                    ' and 2 as gas.
                    Call processEclipseArgumentLine(zLine, zArgc, nArgc, qTrans)

                    ' A lone "/" copies the latest oil, water and gas strings into the next slot.
                    ' This happens only after at least one record has been stored and while
                    ' slots remain, and the copy uses up a slot.
                    If zLine = "/" Then
                        '     Look for Duplicates
                        If iLine > 0 Then
                            If iLine < iCount Then
                                iLine = iLine + 1
                                If zOil <> "" Then
                                    zArg(iLine - 1) = zOil
                                End If
                                If zWater <> "" Then
                                    z2ndArgs(iLine - 1) = zWater
                                End If
                                If zGas <> "" Then
                                    zArgs(iLine - 1) = zGas
                                End If
                            End If
                        End If
                    Else

                        ' Each ordinary record takes the next slot. Records past NTPVT_G fill
                        ' nothing and only raise the message below, which is shown in a box unless
                        ' qSilent_G is set and is always logged.
                        If iLine < iCount Then

                            iLine = iLine + 1

                            ' Under GRAVITY the oil field goes through convertValue from API for
                            ' zUnits_G, and "*" takes 45.5 first. Under DENSITY a numeric field is
                            ' kept as typed, and only "*" gets a unit-system default. For example,
                            ' DENSITY "* 64 0.06" under FIELD gives oil "37.457".
                            If nArgc >= 1 Then
                                If zKey = "GRAVITY" Then
                                    If zArgc(0) = "*" Then
                                        density = 45.5
                                    Else
                                        density = CDbl(zArgc(0))
                                    End If
                                    density = convertValue("API", "OILDENSITY", zUnits_G, density)
                                    zArgc(0) = density.ToString
                                End If
                                If zKey = "DENSITY" Then
                                    If zArgc(0) = "*" Then
                                        If zUnits_G = "FIELD" Then
                                            density = 37.457
                                        ElseIf zUnits_G = "METRIC" Then
                                            density = 600.0
                                        End If
                                        zArgc(0) = density.ToString
                                    End If
                                End If
                                ' With QE300_G set, no oil line is stored and zOil is never
                                ' assigned. A later "/" therefore copies no oil line either.
                                If Not QE300_G Then
                                    zOil = "*DENSITY *OIL " + zArgc(0)
                                    zArg(iLine - 1) = zOil
                                End If
                            End If

                            If nArgc >= 2 Then
                                If zKey = "GRAVITY" Then
                                    If zArgc(1) = "*" Then
                                        density = 1.0
                                    Else
                                        density = CDbl(zArgc(1))
                                    End If
                                    density = convertValue("GRAVITY", "WATERDENSITY", zUnits_G, density)
                                    zArgc(1) = density.ToString
                                End If
                                If zKey = "DENSITY" Then
                                    If zArgc(1) = "*" Then
                                        If zUnits_G = "FIELD" Then
                                            density = 62.366
                                        ElseIf zUnits_G = "METRIC" Then
                                            density = 999.014
                                        End If
                                        zArgc(1) = density.ToString
                                    End If
                                End If
                                ' A water line is emitted whenever a second field exists. Only its
                                ' keyword form depends on QE300_G: "*DENWS value" in one case and
                                ' "*DENSITY *WATER value" in the other.
                                If QE300_G Then
                                    zWater = "*DENWS " + zArgc(1)
                                    z2ndArgs(iLine - 1) = zWater
                                Else
                                    zWater = "*DENSITY *WATER " + zArgc(1)
                                    z2ndArgs(iLine - 1) = zWater
                                End If
                            End If

                            ' Gas follows the oil pattern. It is emitted only without QE300_G, and
                            ' under GRAVITY "*" starts from 0.7773 before conversion.
                            If nArgc >= 3 Then
                                If zKey = "GRAVITY" Then
                                    If zArgc(2) = "*" Then
                                        density = 0.7773
                                    Else
                                        density = CDbl(zArgc(2))
                                    End If
                                    density = convertValue("GRAVITY", "GASDENSITY", zUnits_G, density)
                                    zArgc(2) = density.ToString
                                End If
                                If zKey = "DENSITY" Then
                                    If zArgc(2) = "*" Then
                                        If zUnits_G = "FIELD" Then
                                            density = 0.0624268
                                        ElseIf zUnits_G = "METRIC" Then
                                            density = 1.0
                                        End If
                                        zArgc(2) = density.ToString
                                    End If
                                End If
                                If Not QE300_G Then
                                    zGas = "*DENSITY *GAS " + zArgc(2)
                                    zArgs(iLine - 1) = zGas
                                End If
                            End If

                        Else
                            zms = "ERROR: GRAVITY records are more than NTPVT defined in the TABDIMS keyword. Please check."
                            If Not qSilent_G Then MsgBox(zms)
                            Call DataImporterDebug("DEBUG", zms, qTrans)
                        End If
                    End If
                    ' The line is flagged as translated even when its record overflowed the slots
                    ' and produced only the message.
                    Call FlagLineAsTransLated(iLine1, nTrans, qTrans)
                End If
            Next iLine1

            ' Oil lines are inserted only under this combination of phase flags. The gas and water
            ' arrays are always inserted, each with all iCount slots, so the output appears
            ' grouped by phase in the order oil, gas, water rather than record by record.
            If (QPHASE_AG(0) Or QDIGAS_G Or QGCOND_G) Or Not (QPHASE_AG(1) And QPHASE_AG(2)) Then
                Call InsertLines(zArg, iCount, 3, qTrans)
            End If
            Call InsertLines(zArgs, iCount, 3, qTrans)
            Call InsertLines(z2ndArgs, iCount, 3, qTrans)

        End If

        qOK = True

WrapUp:
        Return

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeyDENSITY", qTrans)
        Resume WrapUp

    End Sub

    ''' <summary>
    ''' Reads the same oil/water/gas records as the DENSITY routine but inserts no lines. It stores
    ''' numeric oil values in zAPIOIL and "*DENSITY *WATER"/"*DENSITY *GAS" strings in zAPIWATER and
    ''' zAPIGAS. It also splits the rows into groups in DensityPointer, starting a new group
    ''' wherever the oil value drops.
    ''' </summary>
    Public Sub TransLateEclipseKeysAPIDENSITY(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, _
     ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim iCount As Integer
        Dim iDum As Integer
        Dim iLine As Integer
        Dim iLine1 As Integer
        Dim m As Integer
        Dim n As Integer
        Dim nArg As Integer
        Dim nArgc As Integer
        Dim nTemp As Integer
        Dim qTrans As Boolean
        Dim zLine As String
        Dim zwatAPI As String = "" 'for WATER line
        Dim zOil As String = "" 'for OIL line
        Dim zWater As String = "" 'for WATER line
        Dim zGas As String = "" 'for GAS line
        Dim zArgc(0) As String
        Dim density As Double

        Call getEclipseKeywordLimits(iPos, iDum, m, n, nArg, qTrans)
        Call FlagKeywordAsTransLated(iPos, iDum, nTrans, nTransKey, qTrans)

        If nArg > 0 Then
            '     Determine size of all tables (all must be of same size)
            iCount = NTPVT_G

            'APIOIL is an array
            'APIGAS is a single part gravity vector
            'APIWATER is a single part gravity vector

            ReDim zAPIOIL(iCount - 1)
            ReDim zAPIGAS(iCount - 1)
            ReDim zAPIWATER(iCount - 1)

            ' nAPIGROUP sets how many groups DensityPointer can describe. It is forced to at least
            ' 1 so the array has one column.
            If nAPIGROUP = 0 Then
                nAPIGROUP = 1
            End If

            iLine = 0
            nTemp = 0

            ' DensityPointer(0,g) holds the first and DensityPointer(1,g) the last 1-based row of
            ' group g. The first group starts at row 1 and the last ends at NTPVT_G; inner
            ' boundaries are filled in as the loop finds them.
            ReDim DensityPointer(1, nAPIGROUP - 1)
            DensityPointer(0, 0) = 1
            DensityPointer(1, nAPIGROUP - 1) = NTPVT_G

            '     Process all entries
            For iLine1 = m To n
                zLine = zEclipse_AG(iLine1 - 1)
                If checkIfCommentLine(zLine) Then
                    'TransLate the comments into IMEX format
                    Call TransLateCommentsToImex(qComments, iLine1 + 1, iLine1, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, qTrans)
                Else

                    'process un-commented data lines: grab and preserve arguments!
                    Call processEclipseArgumentLine(zLine, zArgc, nArgc, qTrans)

                    ' There is no "/" test and no cap at iCount here. Every non-comment line,
                    ' including a lone "/", advances the row. A row past NTPVT_G, or more drops
                    ' than nAPIGROUP-1, indexes past the arrays and ends in ErrorHandler with qOK
                    ' False.
                    iLine = iLine + 1

                    If nArgc >= 1 Then
                        If zKey = "GRAVITY" Then
                            If zArgc(0) = "*" Then
                                density = 45.5
                            Else
                                density = CDbl(zArgc(0))
                            End If
                            density = convertValue("API", "OILDENSITY", zUnits_G, density)
                            zArgc(0) = density.ToString
                        End If

                        'creating the APIOIL table: KEYWORD: "APIOIL" or gravity of oil UNITS: "API"

                        If iLine > 1 Then
                            ' Each drop below the previous row's oil value closes one group and
                            ' opens the next. With NTPVT_G=4 and oil values 30, 35, 25, 28, row 3
                            ' has 25 < 35. nTemp becomes 1, DensityPointer(1,0)=2 and
                            ' DensityPointer(0,1)=3, giving groups of rows 1-2 and 3-4. This needs
                            ' nAPIGROUP of at least 2.
                            If CDbl(zArgc(0)) < zAPIOIL(iLine - 2) Then
                                nTemp = nTemp + 1
                                DensityPointer(1, nTemp - 1) = iLine - 1
                                DensityPointer(0, nTemp) = iLine
                            End If
                        End If

                        ' The value is stored as a Double, after conversion under GRAVITY or as
                        ' typed under DENSITY. The next row is compared against it.
                        zAPIOIL(iLine - 1) = CDbl(zArgc(0))

                    End If

                    If nArgc >= 2 Then
                        If zKey = "GRAVITY" Then
                            If zArgc(1) = "*" Then
                                density = 1.0
                            Else
                                density = CDbl(zArgc(1))
                            End If
                            density = convertValue("GRAVITY", "WATERDENSITY", zUnits_G, density)
                            zArgc(1) = density.ToString
                        End If
                        'creating the table for water
                        zwatAPI = "*DENSITY *WATER " + zArgc(1)
                        zAPIWATER(iLine - 1) = zwatAPI

                    End If

                    If nArgc >= 3 Then
                        If zKey = "GRAVITY" Then
                            If zArgc(2) = "*" Then
                                density = 0.7773
                            Else
                                density = CDbl(zArgc(2))
                            End If
                            density = convertValue("GRAVITY", "GASDENSITY", zUnits_G, density)
                            zArgc(2) = density.ToString
                        End If
                        'creating the table for gas
                        zGas = "*DENSITY *GAS " + zArgc(2)
                        zAPIGAS(iLine - 1) = zGas

                    End If

                    ' Each data line is flagged as translated, whether or not it carried all three
                    ' fields.
                    Call FlagLineAsTransLated(iLine1, nTrans, qTrans)
                End If
            Next iLine1
        End If

        qOK = True

WrapUp:
        Return

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeysAPIDENSITY", qTrans)
        Resume WrapUp

    End Sub

    ''' <summary>
    ''' Writes a seven-line banner to file number iFile with PrintLine: a blank line, a row of
    ''' asterisks, the section name indented between two "**" lines, another asterisk row and a
    ''' blank line.
    ''' </summary>
    Public Sub WriteImexSectionHeader(ByRef iFile As Short, ByRef zImexSect As String, ByRef qOK As Boolean)
        '//////////////////////////////////////////////////////////////////////////////
        'write the section header in the IMEX file

        ' DATA VARIABLES:
        '       iFile - file handle
        '       zImexSect - Imex section name

        'OUTPUT VARIABLES:
        '       qOK - when O.K. then TRUE

        '--------------------------------------------------------------------------------
        qOK = False
        On Error GoTo ErrorHandler


        Dim qTrans As Boolean

        Dim zBlank As String = ""
        Dim zLine1 As String

        zBlank = ""
        zLine1 = "****************************************************************************"
        PrintLine(iFile, zBlank)
        PrintLine(iFile, zLine1)
        PrintLine(iFile, "**")
        PrintLine(iFile, "**              " + zImexSect)
        PrintLine(iFile, "**")
        PrintLine(iFile, zLine1)
        PrintLine(iFile, zBlank)

        qOK = True

WrapUp:
        Return

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - writeImexSectionHeader", qTrans)
        Resume WrapUp

    End Sub

    ''' <summary>
    ''' Sets the module-level PinchThickness, PinchOption, MaxGap and QPINCH_G and emits an IMEX
    ''' pinch-out tolerance line with optional warning lines. PINCHOUT needs no data lines, while
    ''' PINCH reads its records.
    ''' </summary>
    Public Sub TransLateEclipseKeysPINCH(ByRef zKey As String, ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        '//////////////////////////////////////////////////////////////////////////////

        'if pinch keyword does not exist, then use the same value as the PINCHOUT-TOL

        'if the pinchout-tol does not exist, it would create one, using the same value or using default

        'what we want is a general tolerance for pinch and pinchout.  Therefore only specification of the pinchout tolerance
        'is necessary.

        '//////////////////////////////////////////////////////////////////////////////


        qOK = False

        On Error GoTo ErrorHandler

        Dim iArg As Integer
        Dim iCount As Integer
        Dim iLine As Integer
        Dim iFpos As Integer

        Dim j As Integer
        Dim k As Integer

        Dim qFound As Boolean
        Dim qTrans As Boolean

        Dim zArg() As String
        Dim zArgc() As String
        Dim nArgc As Integer
        Dim zLine As String
        Dim zPinchOut As String

        Dim LrgVal As Single
        Dim nWarning As Integer

        ReDim zArg(9)
        ReDim zArgc(0)

        zLine = ""
        zPinchOut = ""

        LrgVal = 0.001

        nWarning = 0


        ' These defaults are applied before any record is read. PINCHOUT keeps them, so it always
        ' emits "*PINCHOUT-TOL" with LrgVal at 0.001.
        PinchThickness = 0.001
        PinchOption = "GAP"
        QPINCH_G = True

        qFound = False

        If zKey = "PINCHOUT" Then

            qFound = True

        ElseIf zKey = "PINCH" Then

            Call getEclipseKeywordLimits(iPos, k, j, iCount, iFpos, qTrans)
            Call FlagKeywordAsTransLated(iPos, k, nTrans, nTransKey, qTrans)

            ' iFpos receives the same out value that the other routines call nArg. When it is 0,
            ' no PINCH line is read and the defaults remain.
            If iFpos > 0 Then
                For iLine = j To iCount

                    zLine = zEclipse_AG(iLine - 1)

                    If checkIfCommentLine(zLine) Then
                        Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qTrans)
                    Else

                        If zLine = "/" Then
                            Continue For
                        Else
                            Call processEclipseArgumentLine(zLine, zArgc, nArgc, qTrans)

                            ' Every non-"/" data line is parsed and flagged, but only the first
                            ' one sets LrgVal and nWarning; qFound then blocks later records.
                            If Not qFound Then

                                If nArgc >= 1 Then

                                    If zArgc(0) <> "*" Then
                                        LrgVal = CSng(zArgc(0))
                                    End If

                                    If nArgc > 1 Then

                                        ' nWarning is the argument position after which the
                                        ' warning text reports further arguments. It is 2 when the
                                        ' second field is NOGAP, otherwise 3 when a third field
                                        ' exists.
                                        If zArgc(1) = "NOGAP" Then
                                            nWarning = 2
                                        End If

                                        If nArgc > 2 Then
                                            If nWarning = 0 Then
                                                nWarning = 3
                                            End If
                                        End If
                                    End If
                                End If

                                qFound = True

                            End If

                        End If

                        Call FlagLineAsTransLated(iLine, nTrans, qTrans)
                    End If

                Next iLine

            End If

        End If

        PinchThickness = LrgVal

        ' These read zArgc and nArgc as the last parsed line left them, which need not be the
        ' first record. For PINCHOUT nothing was parsed, nArgc stays 0 and both blocks are
        ' skipped.
        If nArgc > 1 Then
            If zArgc(1) = "NOGAP" Then
                PinchOption = zArgc(1)
            End If

        End If

        If nArgc > 2 Then

            If (zArgc(2) <> "") And (zArgc(2) <> "*") Then

                MaxGap = CDbl(zArgc(2))

            End If

        End If

        'if both pinchout and pinch is specified, then only take into account the pinchout which has default
        'value. The pinch might not have any value. If so we should ignore the pinch then. But need to print
        'warning
        '     Write header for record in GRID Block.

        If qFound = True Then


            If zKey = "PINCHOUT" Then

                iArg = 1
                zArg(iArg - 1) = ""
                iArg = iArg + 1
                zArg(iArg - 1) = "*PINCHOUT-TOL " + LrgVal.ToString
            End If

            ' Trace for PINCH "0.5 NOGAP 10": LrgVal becomes 0.5, nWarning 2, PinchOption "NOGAP"
            ' and MaxGap 10. zArg then holds "", "*PINCHOUT-TOL 0.5", "" and the warning naming
            ' number 2, so iArg is 4.
            If zKey = "PINCH" Then

                If zArgc(1) = "NOGAP" And nArgc > 2 Then

                    iArg = 1
                    zArg(iArg - 1) = ""
                    iArg = iArg + 1
                    zArg(iArg - 1) = "*PINCHOUT-TOL " + LrgVal.ToString
                End If
            End If

            ' The warning pair goes after whatever iArg already counts. Without a tolerance line
            ' it lands in zArg(0) and zArg(1).
            If nWarning > 0 Then

                iArg = iArg + 1
                zArg(iArg - 1) = ""
                iArg = iArg + 1
                zArg(iArg - 1) = "**C   ECLIPSE KEYWORD - " + zKey + " arguments after number " + nWarning.ToString

            End If

            ' Only the first iArg entries are inserted. A PINCH record without NOGAP and with at
            ' most two fields leaves iArg at 0.
            Call InsertLines(zArg, iArg, 2, qTrans)
            If nWarning > 0 Then
                Call InsertWarning(1, 2, qTrans)
            End If

        End If

        qOK = True

WrapUp:
        Return

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeysPINCH", qTrans)
        Resume WrapUp

    End Sub

    Public Sub TransLateEclipseKeyPRVD(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        'purpose : PRVD keyword translation
        qOK = False

        On Error GoTo ErrorHandler
        Dim iEqul As Integer
        Dim iDum1 As Integer
        Dim iDum2 As Integer
        Dim iDum3 As Integer
        Dim nCol As Integer
        Dim nRow As Integer = 0
        Dim qDum As Boolean
        Dim qTrans As Boolean
        Dim zTable(,) As String
        Dim zTitle As String

        nCol = 0

        ' One PRVD table is read per equilibration region 1..NTEQUL_G, located through that
        ' region's entry in iEQUILA_AG.
        For iEqul = 1 To NTEQUL_G
            Call getEclipseTable(iPRVDKey_G, iEQUILA_AG(iEqul - 1), 1, True, iPRVD_AG, zEclipse_AG, nRow, nCol, zTable, iDum1, iDum2, iDum3, qDum, qTrans)
            ' The table holds rows in its second dimension and columns in its first. nRow decides
            ' whether region iEqul is translated under the title "PRVD n".
            nRow = UBound(zTable, 2) + 1
            nCol = UBound(zTable, 1) + 1
            If nRow > 0 Then
                zTitle = "PRVD " + iEqul.ToString
                Call TransLateEclipseTable(qComments, zTitle, iEQUILA_AG(iEqul - 1), 1, iPRVDKey_G, True, iPRVD_AG, zEclipse_AG, True, nTrans, qTrans)
            End If
            ' A blank line is inserted after every region, including one whose table has no rows.
            Call InsertLines(New String() {""}, 1, 5, qTrans)
        Next iEqul

        qOK = True

WrapUp:
        Return

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyPRVD", qTrans)
        Resume WrapUp

    End Sub
    Public Sub TransLateEclipseKeyPORV(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        'purpose : PORV
        '        C     Initialize Variables.
        qOK = False

        On Error GoTo ErrorHandler
        Dim iCount As Integer
        Dim iDum As Integer
        Dim m As Integer
        Dim n As Integer


        Dim qTrans As Boolean

        ' The second out value (m here) is what FlagKeywordAsTransLated receives, matching iDum in
        ' the DENSITY routine and k in the PINCH routine.
        Call getEclipseKeywordLimits(iPos, m, n, iCount, iDum, qTrans)
        Call FlagKeywordAsTransLated(iPos, m, nTrans, nTransKey, qTrans)

        ' No data lines are parsed here. recordEclipseByArray receives the keyword name, its
        ' position and zGrid_G, and the routine then reports success.
        Call recordEclipseByArray("PORV", iPos, zGrid_G, 3, qTrans)
        qOK = True

WrapUp:
        Return

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeyPORV", qTrans)
        Resume WrapUp

    End Sub

End Module
