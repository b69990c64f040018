''' <summary>
''' Converts an old fixed-position RUNSPEC block in the shared line array
''' EclipseDictionaryGlobals.zEclipse_AG into keyword-style RUNSPEC lines, then reloads the data set
''' from the result. checkRUNSPEC decides whether conversion runs. convertOldRUNSPEC then calls, in
''' order, initRUNSPECDefaults, getOldRUNSPEC (extracts and blanks the block), fillOldRUNSPEC
''' (splits records and applies defaults), TransLateOldRUNSPEC (builds the keyword lines) and
''' upDateRUNSPECdata (splices them in and reanalyses). postProcessRUNSPEC is a separate follow-up
''' that runs the RUNSPEC-related translations and the well-array allocation. Every routine sets its
''' last ByRef Boolean to False first, and its error handler logs a runtime error and leaves that
''' flag False.
''' </summary>
Module RUNSPECprocessor
    Public Sub upDateRUNSPECdata(ByRef zRunSpec() As String, ByRef qOK As Boolean)

        'update the main Eclipse TEXT array zEclipse_AG with the RUNSPEC data from the Eclipse DATA file

        qOK = False

        On Error GoTo FaultHandler

        Dim i, nLength As Integer
        Dim nStart As Integer = 1
        Dim nEnd As Integer
        ' Number_Lines_G is used as the count of lines in zEclipse_AG. The loops run 1-based and
        ' index the array with i - 1.
        Dim nLast As Integer = EclipseDictionaryGlobals.Number_Lines_G
        Dim newString() As String
        ' The match is on the whole line and is case-insensitive through ToUpper. If no line
        ' matches, nStart stays 1, so the first 30 lines of the array are the ones replaced.
        For i = nStart To nLast
            If EclipseDictionaryGlobals.zEclipse_AG(i - 1).ToUpper = "RUNSPEC" Then
                nStart = i
                Exit For
            End If
        Next

        Dim nInsertStart As Integer = nStart - 1
        ' nLeftover is the first 1-based line kept after the replaced block. tailLength is the
        ' number of lines from there to the end.
        Dim nLeftover As Integer = nStart + 30
        Dim tailLength As Integer = nLast - nLeftover + 1

        ' nStart is at least 1, so nInsertStart is never negative. tailLength goes negative when
        ' fewer than 30 lines follow RUNSPEC; clamping it to zero skips the tail copy.
        If nInsertStart < 1 Then nInsertStart = 0
        If tailLength < 1 Then tailLength = 0

        Dim qYES As Boolean
        ' UBound + 1 is the number of entries in zRunSpec. Example: 4 head lines, 40 RUNSPEC lines
        ' and a 66-line tail give a new array of 110 lines.
        Dim nLenRunSpec As Integer = UBound(zRunSpec) + 1
        nLength = nInsertStart + nLenRunSpec + tailLength

        newString = New String(nLength - 1) {}

        If nInsertStart > 0 Then
            For i = 1 To nInsertStart ' copy the first part of the main TEXT array
                newString(i - 1) = EclipseDictionaryGlobals.zEclipse_AG(i - 1)
            Next
        End If

        For i = 1 To nLenRunSpec ' copy the RUNSPEC data
            newString(i + nInsertStart - 1) = zRunSpec(i - 1)
        Next

        If tailLength > 0 Then
            ' nEnd is the 0-based slot just after the inserted lines. nLeftover is then reduced by
            ' one so that i = 1 reads 0-based index nStart + 29, which is line nStart + 30.
            nEnd = nInsertStart + nLenRunSpec ' start of second part of the main TEXT array
            nLeftover = nLeftover - 1
            For i = 1 To tailLength ' copy the second part of the main TEXT array
                newString(nEnd + i - 1) = EclipseDictionaryGlobals.zEclipse_AG(nLeftover + i - 1)
            Next
        End If

        ' The loader state is reset before the new array is analysed. This call's qYES is
        ' overwritten by the analysis, so only the analysis result reaches qOK.
        Call Ecl2ImexGlobals.InitialiseLoadEclipse(qYES)

        ' To analyse main TEXT array

        Call readEclipseDataSet.LoadInternalEclipseData(newString, qYES)

        qOK = qYES
ExitHere:
        Exit Sub
' Logs the runtime error text with this routine's name, then leaves through ExitHere with qOK
' still False.
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - upDateRUNSPECData", qYES)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Runs the RUNSPEC-dependent steps in order: oil key translation, START handling, DIMENS
    ''' processing, then well-array allocation sized from the NWMAXZ_G, NCWMAX_G and NGMAXZ_G
    ''' globals after the earlier steps have run. Only a failure of the first step stops the chain
    ''' and leaves qOK False. The results of the later three calls are not read, so reaching the end
    ''' sets qOK True unless a runtime error occurs.
    ''' </summary>
    Public Sub postProcessRUNSPEC(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim qYES As Boolean

        qOK = False

        On Error GoTo FaultHandler

        ' Generates variables in programGlobals
        Call ECLipse2Imex.TransLateEclipseKeysOIL(nTrans, nTransKey, qYES)
        If qYES = False Then Exit Sub


        ' Set flags if a keyword has been supplied in Eclipse data file
        Call ECLipse2Imex.TransLateEclipseKeySTART(qComments, Ecl2ImexGlobals.iSTART_G, nTrans, nTransKey, qYES)

        ' Translate eclipse card dimension data  
        Call ECLipse2Imex.processEclipseKeyDIMENS(qYES)

        ' Allocate well arrays in WELLS and SCHEDULE common statement          
        Call Eclipse2ImexSCHEDULE.AllocateWellArrays(Ecl2ImexGlobals.NWMAXZ_G, Ecl2ImexGlobals.NCWMAX_G, Ecl2ImexGlobals.NGMAXZ_G, False, qYES)

        qOK = True
ExitHere:
        Exit Sub
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - postProcessRUNSPEC", qYES)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Returns at once with qOK False and nothing converted when a DIMENS line appears at or after
    ''' the RUNSPEC line. Otherwise, if the block from RUNSPEC to the end has 30 or more lines,
    ''' convertOldRUNSPEC runs and its result becomes qOK. With fewer lines, qOK is True and the
    ''' array is unchanged.
    ''' </summary>
    Public Sub checkRUNSPEC(ByRef qOK As Boolean)

        ' this checks whether the RUNSPEC is a DATA file that needs to be converted into the more modern format

        qOK = False

        On Error GoTo FaultHandler

        Dim i, nLength As Integer
        Dim nStart As Integer = 1
        Dim nLast As Integer = EclipseDictionaryGlobals.Number_Lines_G
        ' When no RUNSPEC line exists, nStart stays 1, so the DIMENS search and the length count
        ' cover the whole array.
        For i = nStart To nLast
            If EclipseDictionaryGlobals.zEclipse_AG(i - 1).ToUpper = "RUNSPEC" Then
                nStart = i
                Exit For
            End If
        Next
        For i = nStart To nLast
            If EclipseDictionaryGlobals.zEclipse_AG(i - 1).ToUpper = "DIMENS" Then
                Exit Sub
            End If
        Next

        nLength = nLast - nStart + 1
        ' qYES starts True so that the path with too few lines reports success.
        Dim qYES As Boolean = True
        If nLength >= 30 Then
            convertOldRUNSPEC(qYES)
        End If

        qOK = qYES
ExitHere:
        Exit Sub
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - checkRUNSPEC", qYES)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Reads the fixed-position old block. The RUNSPEC line becomes record 1, and the line at block
    ''' position n (counting RUNSPEC as position 1) goes to record n for each even n from 2 to 30.
    ''' Lines at odd positions 3 to 29 are blanked but stored nowhere. Every line read after RUNSPEC
    ''' is set to an empty string in zEclipse_AG; the RUNSPEC line itself is left. Only element 0 of
    ''' each record is written, so each array must already have that element.
    ''' </summary>
    Public Sub getOldRUNSPEC(ByRef zRecord1() As String, ByRef zRecord2() As String, ByRef zRecord4() As String,
                             ByRef zRecord6() As String, ByRef zRecord8() As String, ByRef zRecord10() As String,
                             ByRef zRecord12() As String, ByRef zRecord14() As String, ByRef zRecord16() As String,
                             ByRef zRecord18() As String, ByRef zRecord20() As String, ByRef zRecord22() As String,
                             ByRef zRecord24() As String, ByRef zRecord26() As String, ByRef zRecord28() As String,
                             ByRef zRecord30() As String, ByRef qOK As Boolean)
        ' this extracts the old RUNSPEC information from the
        ' Eclipse data file and stores it in the appropriate RECORDS

        qOK = False

        On Error GoTo FaultHandler

        Dim i, nLength, nStart, nLast As Integer
        Dim qYES As Boolean
        Dim zStore As String = ""
        nStart = 1
        nLast = EclipseDictionaryGlobals.Number_Lines_G

        For i = nStart To nLast  ' firstly find RUNSPEC
            If EclipseDictionaryGlobals.zEclipse_AG(i - 1).ToUpper = "RUNSPEC" Then
                nStart = i
                Exit For
            End If
        Next

        ' If there is no RUNSPEC line, nStart is 1 and record 1 takes the first line of the array.
        zRecord1(0) = EclipseDictionaryGlobals.zEclipse_AG(nStart - 1) ' RECORD 1
        nLength = 1
        For i = nStart + 1 To nLast
            zStore = EclipseDictionaryGlobals.zEclipse_AG(i - 1)
            ' nLength is the block position, so line nStart + k has position k + 1. The first line
            ' after RUNSPEC is therefore position 2, which goes to record 2.
            nLength = nLength + 1
            EclipseDictionaryGlobals.zEclipse_AG(i - 1) = "" ' we do this so I can see what data has been removed and not taken into account

            If nLength = 2 Then
                zRecord2(0) = zStore ' RECORD 2
            ElseIf nLength = 4 Then
                zRecord4(0) = zStore ' RECORD 4
            ElseIf nLength = 6 Then
                zRecord6(0) = zStore ' RECORD 6
            ElseIf nLength = 8 Then
                zRecord8(0) = zStore ' RECORD 8
            ElseIf nLength = 10 Then
                zRecord10(0) = zStore ' RECORD 10
            ElseIf nLength = 12 Then
                zRecord12(0) = zStore ' RECORD 12
            ElseIf nLength = 14 Then
                zRecord14(0) = zStore ' RECORD 14
            ElseIf nLength = 16 Then
                zRecord16(0) = zStore ' RECORD 16
            ElseIf nLength = 18 Then
                zRecord18(0) = zStore ' RECORD 18
            ElseIf nLength = 20 Then
                zRecord20(0) = zStore ' RECORD 20
            ElseIf nLength = 22 Then
                zRecord22(0) = zStore ' RECORD 22
            ElseIf nLength = 24 Then
                zRecord24(0) = zStore ' RECORD 24
            ElseIf nLength = 26 Then
                zRecord26(0) = zStore ' RECORD 26
            ElseIf nLength = 28 Then
                zRecord28(0) = zStore ' RECORD 28
            ElseIf nLength = 30 Then
                zRecord30(0) = zStore ' RECORD 30

                ' Stops after position 30, which is line nStart + 29. If fewer lines follow, the
                ' loop ends at nLast and the remaining records keep whatever element 0 already
                ' held.
                Exit For
            End If
            If i > nStart + 2000 Then Exit For ' loop breaker
        Next
        qOK = True
ExitHere:
        Exit Sub
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - getOldRUNSPEC", qYES)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Applies fillOldRUNSPECRecord to record 4, record 6, and every even record from 10 to 30,
    ''' pairing each with the default array of the same number. Records 1, 2 and 8 are not split and
    ''' keep their whole line in element 0; their default arrays are not read here. The first record
    ''' that fails stops the sequence with qOK False, and the later records stay as single raw
    ''' lines.
    ''' </summary>
    Public Sub fillOldRUNSPEC(ByRef zDefRecord1() As String, ByRef zDefRecord2() As String, ByRef zDefRecord4() As String,
                              ByRef zDefRecord6() As String, ByRef zDefRecord8() As String, ByRef zDefRecord10() As String,
                              ByRef zDefRecord12() As String, ByRef zDefRecord14() As String, ByRef zDefRecord16() As String,
                              ByRef zDefRecord18() As String, ByRef zDefRecord20() As String, ByRef zDefRecord22() As String,
                              ByRef zDefRecord24() As String, ByRef zDefRecord26() As String, ByRef zDefRecord28() As String,
                              ByRef zDefRecord30() As String, ByRef zRecord1() As String, ByRef zRecord2() As String,
                              ByRef zRecord4() As String, ByRef zRecord6() As String, ByRef zRecord8() As String, ByRef zRecord10() As String,
                              ByRef zRecord12() As String, ByRef zRecord14() As String, ByRef zRecord16() As String, ByRef zRecord18() As String,
                              ByRef zRecord20() As String, ByRef zRecord22() As String, ByRef zRecord24() As String, ByRef zRecord26() As String,
                              ByRef zRecord28() As String, ByRef zRecord30() As String, ByRef qOK As Boolean)
        ' Fill the RUNSPEC RECORD with default values if not supplied
        Dim qYES As Boolean

        qOK = False

        On Error GoTo FaultHandler


        Call fillOldRUNSPECRecord(zDefRecord4, zRecord4, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord6, zRecord6, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord10, zRecord10, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord12, zRecord12, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord14, zRecord14, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord16, zRecord16, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord18, zRecord18, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord20, zRecord20, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord22, zRecord22, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord24, zRecord24, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord26, zRecord26, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord28, zRecord28, qYES)
        If qYES = False Then Exit Sub
        Call fillOldRUNSPECRecord(zDefRecord30, zRecord30, qYES)
        If qYES = False Then Exit Sub

        qOK = True
ExitHere:
        Exit Sub
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcssor - fillOldRUNSPEC", qYES)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Turns a record's single raw line into one field per element, padded to the length of
    ''' zDefRecord. The text returned in zFirst by SplitLeftRight with "/" is trimmed and split on
    ''' spaces into zRecord, and nLeft is taken as the field count. If there are more fields than
    ''' defaults, the sub ends with qOK False. Example: 12 defaults and the line "10 10 3 * /" give
    ''' 10, 10, 3, zDefRecord(3), then zDefRecord(4) to zDefRecord(11).
    ''' </summary>
    Public Sub fillOldRUNSPECRecord(ByRef zDefRecord() As String, ByRef zRecord() As String, ByRef qOK As Boolean)
        ' Fill the RUNSPEC RECORD with default values if not supplied
        qOK = False
        On Error GoTo FaultHandler

        Dim i, nLeft, nLastDef As Integer
        Dim zRight As String
        Dim zFirst As String = ""
        Dim qYES As Boolean
        zRight = ""
        zFirst = zRecord(0)

        ' zRight receives the other part of the split and is not used afterwards.
        Call fromLibs.SplitLeftRight(zRecord(0), zFirst, zRight, "/")
        zFirst = zFirst.Trim

        Call fromLibs.splitSeparatedStringIntoArray(zFirst, " ", zRecord, nLeft, qYES)

        nLastDef = UBound(zDefRecord) + 1 ' last default number
        If nLastDef < nLeft Then Exit Sub
        ' ReDim Preserve keeps the split fields in place and adds slots up to the default count.
        ' This lets the translation index every field position.
        ReDim Preserve zRecord(nLastDef - 1)

        For i = 1 To nLeft
            ' Only a field that is exactly "*" takes the default; any other text is kept as
            ' written.
            If zRecord(i - 1) = "*" Then zRecord(i - 1) = zDefRecord(i - 1)
        Next

        For i = nLeft + 1 To nLastDef
            zRecord(i - 1) = zDefRecord(i - 1)
        Next

        qOK = True
ExitHere:
        Exit Sub
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - fillOldRUNSPECRecord", qYES)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Builds the new RUNSPEC lines from the split records. Keywords with data become a keyword
    ''' line followed by a data line ending in " /"; flag keywords are a single line. Some keywords
    ''' draw on several records, so their values are gathered in zAquifer, zDiffusion, zLOGIC,
    ''' zMiscible, zScaling, zROCKTAB, zTracers and zVE. In each of these, setting element 0 to the
    ''' keyword marks it for output at the end. Indexing past a record's end raises an error, which
    ''' the handler logs with qOK False.
    ''' </summary>
    Public Sub TransLateOldRUNSPEC(ByRef zRecord1() As String, ByRef zRecord2() As String, ByRef zRecord4() As String, ByRef zRecord6() As String, ByRef zRecord8() As String,
                                           ByRef zRecord10() As String, ByRef zRecord12() As String, ByRef zRecord14() As String, ByRef zRecord16() As String,
                                           ByRef zRecord18() As String, ByRef zRecord20() As String, ByRef zRecord22() As String, ByRef zRecord24() As String,
                                           ByRef zRecord26() As String, ByRef zRecord28() As String, ByRef zRecord30() As String, ByRef zRunSpec() As String, ByRef qOK As Boolean)
        'Imex knows pressure whatever units are used therefore we do not transfer the SI tags 
        Dim qYES As Boolean

        qOK = False

        On Error GoTo FaultHandler

        Dim i, nRunspec As Integer
        Dim zStore, zStore1, zStore2 As String
        Dim zAquifer() As String
        Dim zROCKTAB() As String
        Dim zDiffusion() As String
        Dim zLOGIC() As String
        Dim zTracers() As String
        Dim zScaling() As String
        Dim zMiscible() As String
        Dim zVE() As String
        zStore = ""
        zStore1 = ""
        zStore2 = ""

        ' zRunSpec has room for 1000 lines, and nRunspec counts the lines used. Each append
        ' increments nRunspec and then writes slot nRunspec - 1; the array is cut to nRunspec at
        ' the end.
        ReDim zRunSpec(999)
        ' Each gathering array's upper bound is the number of data values written after its
        ' keyword; for example, zAquifer(6) carries six values.
        ReDim zAquifer(6)
        ReDim zROCKTAB(8)
        ReDim zDiffusion(3)
        ReDim zLOGIC(7)
        ReDim zTracers(5)
        ReDim zScaling(1)
        ReDim zMiscible(3)
        ReDim zVE(1)
        nRunspec = 0
        ' The gathering arrays go to InitTransLateOldRUNSPEC before any record writes to them. If
        ' it fails, the sub ends with qOK False.
        Call EclipseDictionary.InitTransLateOldRUNSPEC(zAquifer, zDiffusion, zLOGIC, zMiscible, zScaling, zROCKTAB, zTracers, zVE, qYES)
        If qYES = False Then Exit Sub

        ' RECORD 1
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = zRecord1(0) ' RECORD 1 RUNSPEC title
        ' RECORD 2
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = "TITLE" 'RECORD 2 title keyword
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = zRecord2(0) 'RECORD 2 title
        ' RECORD 4
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = "DIMENS"
        'reservoir dimensions (NX, NY, NZ)
        nRunspec = nRunspec + 1
        ' The first three fields of record 4 form the data line; for example, "10 10 3" becomes
        ' "10 10 3 /".
        zRunSpec(nRunspec - 1) = zRecord4(0) & " " & zRecord4(1) & " " & zRecord4(2) & " /"

        nRunspec = nRunspec + 1
        ' Any value other than "T", including an empty field, writes CART.
        If zRecord4(3) = "T" Then
            zRunSpec(nRunspec - 1) = "RADIAL"
        Else
            zRunSpec(nRunspec - 1) = "CART"
        End If 'geometry (T = radial, F = cartesian)
        If Val(zRecord4(4)) > 1 Then 'number of equilibrium regions
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "NUMRES"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord4(4) & " /"
        End If

        If zRecord4(5) = "F" Then ' transmissibility exceptions apply (T/F)
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "NONNC"
        End If

        ' Val of an empty field is 0, so an empty field never triggers AQUDIMS. Positions 1 and 2
        ' of zAquifer come from here; positions 3 to 6 come from record 26.
        If Val(zRecord4(6)) > 0 Or Val(zRecord4(7)) > 0 Then ' extra dimensions for aquifer model
            zAquifer(0) = "AQUDIMS"
            zAquifer(1) = zRecord4(6)
            zAquifer(2) = zRecord4(7)
        End If

        If zRecord4(8) = "T" Then ' dual porosity option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "DUALPORO"
        End If

        If zRecord4(9) = "T" Then ' dual porosity and permeability option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "DUALPERM"
        End If


        If Val(zRecord4(10)) > 0 Then 'number of reservoir regions
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "FAULTDIM"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord4(10) & " /"
        End If


        If zRecord4(11) = "T" Then ' logical grid option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "GRIDOPTS"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "'YES' /"
        End If


        ' RECORD 6
        If zRecord6(0) = "T" Then ' run model including oil phase
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "OIL"
        End If


        If zRecord6(1) = "T" Then ' include water
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "WATER"
        End If


        If zRecord6(2) = "T" Then ' include gas
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "GAS"
        End If


        If zRecord6(3) = "T" Then ' dissolved gas
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "DISGAS"
        End If


        If zRecord6(4) = "T" Then ' vaporised oil option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "VAPOIL"
        End If


        If zRecord6(5) = "T" Then ' api
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "API"
        End If


        If zRecord6(6) = "T" Then ' polymer model
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "POLYMER"
        End If

        If zRecord6(7) = "T" Then ' brine
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "BRINE"
        End If

        ' zTracers positions 1 to 3 come from record 6. Record 16 can later set position 4 and the
        ' DIFF entry in position 5.
        If Val(zRecord6(8)) > 0 Or Val(zRecord6(9)) > 0 Or Val(zRecord6(10)) > 0 Then ' tracers data
            zTracers(0) = "TRACERS"
            zTracers(1) = zRecord6(8)
            zTracers(2) = zRecord6(9)
            zTracers(3) = zRecord6(10)
        End If

        If zRecord6(11) = "T" Then
            ' This only marks MISCIBLE; its values come from record 12 further down.
            zMiscible(0) = "MISCIBLE"
        End If


        If zRecord6(12) = "T" Then ' gas injection option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "GIMODEL"
        End If

        If zRecord6(13) = "T" Then ' solvent model option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "SOLVENT"
        End If

        If zRecord6(14) = "T" Then ' Surfactant option
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "SURFACT"
        End If

        If zRecord6(15) = "T" Then 'foam model
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "FOAM"
        End If


        ' RECORD 8
        zRecord8(0) = fromLibs.Remove(zRecord8(0), "/").Trim ' field
        zRecord8(0) = fromLibs.Remove(zRecord8(0), "'").Trim ' field 
        If zRecord8(0) = "FIELD" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "FIELD"
        ElseIf zRecord8(0) = "LAB" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "LAB"
        ElseIf zRecord8(0) = "METRIC" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "METRIC"
        End If
        ' RECORD 10
        zROCKTAB(0) = "TABDIMS"
        zROCKTAB(6) = zRecord10(0) ' number of saturation functional tables
        zROCKTAB(4) = zRecord10(1) ' number of pressure functional tables
        zROCKTAB(2) = zRecord10(2)
        If zRecord10(4) = "T" Then ' don/t change from original MORE 2017.1 
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "ROCKCOMP"
            nRunspec = nRunspec + 1
            ' HYSTER takes precedence over REVERS, and IRREVERS is written when neither flag is
            ' "T". Index 3 is then appended; for example, index 3 "2", index 5 "T" and index 6 "F"
            ' give "REVERS 2 /".
            If zRecord10(6) = "T" Then ' reversible but with hysteresis
                zRunSpec(nRunspec - 1) = "HYSTER"
            ElseIf zRecord10(5) = "T" Then
                zRunSpec(nRunspec - 1) = "REVERS"
            Else
                zRunSpec(nRunspec - 1) = "IRREVERS"
            End If
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zRecord10(3) & " /"
        End If

        If zRecord10(7) = "T" Then
            ' Record 12 index 4 can also mark VE without touching zVE(1).
            zVE(0) = "VE"
            zVE(1) = "COMPRESS /"
        End If

        ' zScaling(1) accumulates quoted options, each preceded by a space, in the order SURFTENS,
        ' DIRECT, IRREVERS, HYSTER. Leading spaces are trimmed when SATOPTS is written.
        If zRecord10(8) = "T" Then ' surface tension varies with depth / composition
            zScaling(0) = "SATOPTS"
            zScaling(1) = zScaling(1) & " 'SURFTENS'"
        End If

        If zRecord10(9) = "T" Then ' diffusion
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "DIFFUSE"
        End If

        If zRecord10(10) = "T" Then ' coal bed methane
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "COAL"
        End If

        If zRecord10(11) = "T" Then ' temperature
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "TEMP"
        End If

        ' RECORD 12
        zROCKTAB(0) = "TABDIMS"
        zROCKTAB(3) = zRecord12(0) ' number of saturation nodes in saturation functional tables
        zROCKTAB(1) = zRecord12(1) ' number of pressure nodes in pressure dependent property tables

        If zRecord12(2) = "T" Then ' treat the direct end point scaling option
            zScaling(0) = "SATOPTS"
            zScaling(1) = zScaling(1) & " 'DIRECT'"
        End If

        ' The sense is inverted here: IRREVERS is added when the field is "F".
        If zRecord12(3) = "F" Then ' treat the irreversible end point scaling option
            zScaling(0) = "SATOPTS"
            zScaling(1) = zScaling(1) & " 'IRREVERS'"
        End If

        If zRecord12(5) = "T" Then ' includes hysteresis effects
            zScaling(0) = "SATOPTS"
            zScaling(1) = zScaling(1) & " 'HYSTER'"
        End If

        If zRecord12(4) = "T" Then ' variable pressure
            zVE(0) = "VE"
        End If

        If zRecord12(6) = "T" Then ' Relative permeability end point option - applies normally to OIL
            ' Example: index 7 "T", index 8 "T", index 10 "1" and index 9 "20" give the data line
            ' " DIRECT 1* 1* /". The leading space stays because this line is never trimmed.
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "ENDSCALE"
            nRunspec = nRunspec + 1
            ' This line starts from an unset entry. Field 10 is appended before field 9. An option
            ' that does not apply, or field 10 equal to 1, is written as 1* to hold its position.
            ' Field 9 is appended only when it differs from 20.
            If zRecord12(7) = "T" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " DIRECT" 'DIRECT end point scaling option (T/F)
            Else
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 1*"
            End If

            If zRecord12(8) = "F" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " IRREVERS"
            Else
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 1*"
            End If
            If Val(zRecord12(10)) <> 1 Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zRecord12(10) 'number of saturation nodes in saturation function tables default = 1
            Else
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 1*"
            End If
            If Val(zRecord12(9)) <> 20 Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zRecord12(9)  'number of pressure points
            End If
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " /"
        End If

        ' A slot that is not set here keeps its initial value. Slot 1 is set only for more than
        ' one region, and slot 2 only when the node count is not 20.
        If zMiscible(0) = "MISCIBLE" Then
            If Val(zRecord12(13)) > 1 Then  'number of miscible flooding regions
                zMiscible(1) = zRecord12(13)
            End If
            If Val(zRecord12(12)) <> 20 Then ' number of miscibility nodes 
                zMiscible(2) = zRecord12(12)
            End If
            If zRecord12(11) = "T" Then ' two point mixing table is used
                zMiscible(3) = "TWOPOINT"
            End If
        End If

        ' RECORD 14
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = "EQLDIMS"
        'number of equilibrium regions (I)
        'number of pressure nodes for capillary pressure tables (J)
        'number of depth nodes for the PVT tables (K)
        'number of salt concentration nodes for PVT tables (NTSFUN)
        'number of salt concentration nodes (NTPVT)
        nRunspec = nRunspec + 1
        ' EQLDIMS is always written, with the fields reordered to indexes 1, 2, 0, 7, 8.
        zRunSpec(nRunspec - 1) = zRecord14(1) & " " & zRecord14(2) & " " & zRecord14(0) & " " & zRecord14(7) & " " & zRecord14(8) & " /"


        ' EQLOPTS is written only when at least one option applies. Each quoted option is appended
        ' after a space to an unset entry; for example, only index 3 "T" gives " 'QUIESC' /".
        If zRecord14(3) = "T" Or zRecord14(4) = "T" Or zRecord14(5) = "F" Or zRecord14(6) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "EQLOPTS"
            nRunspec = nRunspec + 1
            If zRecord14(3) = "T" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 'QUIESC'"
            End If

            If zRecord14(4) = "T" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 'THPRES'" ' set the contact pressure in each region equal to the highest contact pressure
            End If

            If zRecord14(5) = "F" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 'IRREVERS'"
            End If

            If zRecord14(6) = "T" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " 'MOBILE'" ' mobile connate water
            End If

            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " /"
        End If
        ' RECORD 16
        If Val(zRecord16(0)) > 1 Or Val(zRecord16(1)) > 1 Or Val(zRecord16(2)) > 1 Or Val(zRecord16(3)) > 1 Then
            ' Only inside this branch does zROCKTAB slot 5 take index 0. The REGDIMS data line
            ' uses indexes 0, 7, 6 and 4, in that order.
            zROCKTAB(5) = zRecord16(0)
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "REGDIMS"
            ' not sure about order
            ' FLUXNUM->NTFIP
            ' MATNUM->NMFIPR
            ' SMRYREG->NMFIPR
            ' WRSTREG->NRPVT
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord16(0) & " " & zRecord16(7) & " " & zRecord16(6) & " " & zRecord16(4) & " /"
        End If

        If zRecord16(1) = "T" Then ' increased number of regions for gravity drainage calculations
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "GRAVDR"
        End If

        If zRecord16(2) = "T" Then ' use any reservoir regions
            ' Marks LGR and fills its last slot with INTERP. Record 18 supplies slots 1 to 6.
            zLOGIC(0) = "LGR"
            zLOGIC(7) = "INTERP"
        End If

        If zRecord16(3) = "T" Then ' use any reservoir regions
            zTracers(0) = "TRACERS"
            zTracers(5) = "DIFF"
        End If

        ' Any positive value marks TRACERS and fills slot 4.
        If Val(zRecord16(8)) > 0 Then ' use any reservoir regions
            zTracers(0) = "TRACERS"
            zTracers(4) = zRecord16(8)
        End If

        If zRecord16(5) = "T" Then ' use any reservoir regions
            zDiffusion(0) = "DISKING"
            zDiffusion(3) = "TRACER"
        End If
        If zRecord16(9) = "T" Then ' Viscoelastic delta functions
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "VISCD"
        End If

        ' RECORD 18
        nRunspec = nRunspec + 1
        ' WELLDIMS is always written from the first four fields of record 18.
        zRunSpec(nRunspec - 1) = "WELLDIMS"
        'number of wells (NWELLZ)
        'number of connections (NCONZ)
        'number of wells in any subgroup e.g. platform or field area (NGRPZ)
        'Update max group limit for a well (maximum number of subgroups for each well) (NWGMAX)
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = zRecord18(0) & " " & zRecord18(1) & " " & zRecord18(2) & " " & zRecord18(3) & " /"

        ' The LGR slots take record 18 indexes 4, 5, 6, 8, 9, 7, in that order. Any positive value
        ' among five of these fields triggers the block.
        If Val(zRecord18(4)) > 0 Or Val(zRecord18(5)) > 0 Or Val(zRecord18(6)) > 0 Or Val(zRecord18(8)) > 0 Or Val(zRecord18(9)) > 0 Then
            zLOGIC(0) = "LGR"
            zLOGIC(1) = zRecord18(4)
            zLOGIC(2) = zRecord18(5)
            zLOGIC(3) = zRecord18(6)
            zLOGIC(4) = zRecord18(8)
            zLOGIC(5) = zRecord18(9)
            zLOGIC(6) = zRecord18(7)
        End If
        ' RECORD 20
        If zRecord20(0) = "T" Then ' gas field operations
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "GASFIELD"
        End If

        If zRecord20(1) = "T" Then 'Full field model with pipe line friction
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "FRICTION"
            nRunspec = nRunspec + 1
            ' Record 20 holds no count of pipeline nodes, so FRICTION takes its defaults.
            zRunSpec(nRunspec - 1) = "/"
        End If

        ' NUPCOL is always written from record 20 index 2.
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = "NUPCOL"
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = zRecord20(2) & " /"

        ' RECORD 22

        If Val(zRecord22(0)) > 0 Or Val(zRecord22(1)) > 0 Or Val(zRecord22(2)) > 0 Or Val(zRecord22(3)) > 0 _
            Or Val(zRecord22(4)) > 0 Or Val(zRecord22(5)) > 0 Then
            ' The VFPPDIMS data line copies the six fields of record 22 in order.
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "VFPPDIMS"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord22(0) & " " & zRecord22(1) & " " & zRecord22(2) & " " & zRecord22(3) & " " & zRecord22(4) & " " & zRecord22(5) & " /"
        End If

        ' Record 24 has eight default slots, but only the first three are read here.
        If Val(zRecord24(0)) > 0 Or Val(zRecord24(1)) > 0 Or Val(zRecord24(2)) > 0 Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "VFPIDIMS"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord24(0) & " " & zRecord24(1) & " " & zRecord24(2) & " /"
        End If


        ' zAquifer slots 3 to 6 take record 26 indexes 2, 3, 0, 1, in that order.
        If Val(zRecord26(0)) > 0 Or Val(zRecord26(1)) > 0 Or Val(zRecord26(2)) > 0 Or Val(zRecord26(3)) > 0 Then ' extra dimensions for aquifer model
            zAquifer(0) = "AQUDIMS"
            zAquifer(3) = zRecord26(2)
            zAquifer(4) = zRecord26(3)
            zAquifer(5) = zRecord26(0)
            zAquifer(6) = zRecord26(1)

        End If

        ' SMRYDIMS is written when the field has text and its numeric value is not 3000.
        If Val(zRecord26(4)) <> 3000 And String.IsNullOrEmpty(zRecord26(4)) = False Then '  number of timsteps in the SUMMARY file
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "SMRYDIMS"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord26(4) & " /" '  number of timsteps in the SUMMARY file
        End If

        If zRecord26(5) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "RSSPEC"
        End If

        ' RECORD 28
        nRunspec = nRunspec + 1
        ' START is always written from the first three fields of record 28.
        zRunSpec(nRunspec - 1) = "START"
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = zRecord28(0) & " " & zRecord28(1) & " " & zRecord28(2) & " /"

        If String.IsNullOrEmpty(zRecord28(3)) = False Then ' inactive data
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "COMPS"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord28(3) & " /"
        End If

        ' The mode is matched case-insensitively. "thermal" gives TH, so THERMAL; "Black" gives
        ' BL, so BLACKOIL; a single "b" gives BLACKOIL; a single "T" writes nothing.
        zStore = ""
        ' record 28 , entry 5
        If String.IsNullOrEmpty(zRecord28(4)) = False Then ' inactive data
            If zRecord28(4).Length > 1 Then
                zStore2 = zRecord28(4).Substring(0, 2).ToUpper ' records used
                If zStore2 = "TH" Then
                    zStore = "THERMAL"
                Else
                    If zStore2.Substring(0, 1) = "B" Then
                        zStore = "BLACKOIL"
                    End If
                End If
            Else
                zStore1 = zRecord28(4).Substring(0, 1).ToUpper ' records used
                If zStore1 = "B" Then
                    zStore = "BLACKOIL"
                End If
            End If
        End If
        If String.IsNullOrEmpty(zStore) = False Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zStore
        End If

        ' record 28 , entry 6
        zStore = ""
        If String.IsNullOrEmpty(zRecord28(5)) = False Then ' inactive data
            zStore1 = zRecord28(5).Substring(0, 1).ToUpper
            If zStore1 = "I" Then
                ' no keyword unless thermal is specified
                zStore = "IMPES"
            ElseIf zStore1 = "A" Then
                zStore = "AIM"
            ElseIf zStore1 = "F" Or zStore1 = "T" Then
                zStore = "FULLIMP"
            End If
        End If
        If String.IsNullOrEmpty(zStore) = False Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zStore
        End If

        ' NOSIM is written when index 0 is "F". NSTACK is always written from index 1.
        If zRecord30(0) = "F" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "NOSIM"
        End If ' Record 30
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = "NSTACK"
        nRunspec = nRunspec + 1
        zRunSpec(nRunspec - 1) = zRecord30(1) & " /" ' number of vectors in DOUBLE PRECISION workspace (NSTACK)

        If zRecord30(2) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "FMTOUT"
        End If

        If zRecord30(3) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "FMTIN"
        End If

        If zRecord30(4) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "UNIFOUT"
        End If

        If zRecord30(5) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "UNIFIN"
        End If


        If Val(zRecord30(6)) > 0 Or Val(zRecord30(7)) > 0 Then ' multisegment well numbers
            zDiffusion(0) = "DISKING"
            zDiffusion(1) = zRecord30(6)
            zDiffusion(2) = zRecord30(7)
        End If

        If zRecord30(8) = "T" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "NOPC9"
        End If

        ' PARALLEL is written when index 9 exceeds 1; for example, "4" with index 10 "F" gives "4
        ' DISTRIBUTED /".
        If Val(zRecord30(9)) > 1 Then ' input glotal volue fractions
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "PARALLEL"
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = zRecord30(9)
            If zRecord30(10) = "F" Then
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " DISTRIBUTED"
            End If
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " /"
        End If

        ' The gathered keywords are written last, in the fixed order AQUDIMS, DISKING, LGR,
        ' MISCIBLE, SATOPTS, TABDIMS, TRACERS, VE. Each data line joins elements 1 to UBound with
        ' spaces, trims the result and adds " /". An unset element adds only its separating space,
        ' so a gap shows as repeated spaces inside the line.
        If zAquifer(0) = "AQUDIMS" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "AQUDIMS"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zAquifer, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zAquifer(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zDiffusion(0) = "DISKING" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "DISKING"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zDiffusion, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zDiffusion(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zLOGIC(0) = "LGR" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "LGR"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zLOGIC, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zLOGIC(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zMiscible(0) = "MISCIBLE" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "MISCIBLE"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zMiscible, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zMiscible(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zScaling(0) = "SATOPTS" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "SATOPTS"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zScaling, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zScaling(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zROCKTAB(0) = "TABDIMS" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "TABDIMS"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zROCKTAB, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zROCKTAB(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zTracers(0) = "TRACERS" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "TRACERS"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zTracers, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zTracers(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        If zVE(0) = "VE" Then
            nRunspec = nRunspec + 1
            zRunSpec(nRunspec - 1) = "VE"
            nRunspec = nRunspec + 1
            For i = 1 To UBound(zVE, 1)
                zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1) & " " & zVE(i)
            Next
            zRunSpec(nRunspec - 1) = zRunSpec(nRunspec - 1).Trim & " /"
        End If

        ' Cuts zRunSpec to the lines used, so that UBound + 1 in upDateRUNSPECdata counts only
        ' those lines.
        ReDim Preserve zRunSpec(nRunspec - 1)

        qOK = True
ExitHere:
        Exit Sub
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - TranslateOldRUNSPEC", qYES)
        Resume ExitHere
    End Sub
    ''' <summary>
    ''' Runs default setup, extraction, defaulting, translation and splicing in that order, because
    ''' each step consumes the arrays the previous one filled. The default array sizes set here cap
    ''' how many fields fillOldRUNSPECRecord accepts per record: 12 for record 4, 16 for record 6,
    ''' 12 for record 10, 14 for record 12, 9 for record 14, and 10 each for records 16 and 18. The
    ''' caps are 3 for record 20, 6 for record 22, 8 for record 24, 6 each for records 26 and 28,
    ''' and 11 for record 30.
    ''' </summary>
    Public Sub convertOldRUNSPEC(ByRef qOK As Boolean)


        qOK = False
        On Error GoTo FaultHandler

        Dim qYES As Boolean

        Dim zDefRecord1(0) As String
        Dim zDefRecord2(0) As String
        Dim zDefRecord4(11) As String
        Dim zDefRecord6(15) As String
        Dim zDefRecord8(0) As String
        Dim zDefRecord10() As String
        Dim zDefRecord12() As String
        Dim zDefRecord14() As String
        Dim zDefRecord16() As String
        Dim zDefRecord18() As String
        Dim zDefRecord20() As String
        Dim zDefRecord22() As String
        Dim zDefRecord24() As String
        Dim zDefRecord26() As String
        Dim zDefRecord28() As String
        Dim zDefRecord30() As String

        Dim zrecord1(0) As String
        Dim zrecord2(0) As String
        Dim zrecord4(0) As String
        Dim zrecord6(0) As String
        Dim zrecord8(0) As String
        Dim zrecord10() As String
        Dim zrecord12() As String
        Dim zrecord14() As String
        Dim zrecord16() As String
        Dim zrecord18() As String
        Dim zrecord20() As String
        Dim zrecord22() As String
        Dim zrecord24() As String
        Dim zrecord26() As String
        Dim zrecord28() As String
        Dim zrecord30() As String

        Dim zrunspec() As String
        ReDim zDefRecord10(11)
        ReDim zDefRecord12(13)
        ReDim zDefRecord14(8)
        ReDim zDefRecord16(9)
        ReDim zDefRecord18(9)
        ReDim zDefRecord20(2)
        ReDim zDefRecord22(5)
        ReDim zDefRecord24(7)
        ReDim zDefRecord26(5)
        ReDim zDefRecord28(5)
        ReDim zDefRecord30(10)

        ' Each record starts with a single element so that getOldRUNSPEC can store its raw line in
        ' element 0; fillOldRUNSPECRecord later resizes it. TransLateOldRUNSPEC resizes zrunspec.
        ReDim zrecord10(0)
        ReDim zrecord12(0)
        ReDim zrecord14(0)
        ReDim zrecord16(0)
        ReDim zrecord18(0)
        ReDim zrecord20(0)
        ReDim zrecord22(0)
        ReDim zrecord24(0)
        ReDim zrecord26(0)
        ReDim zrecord28(0)
        ReDim zrecord30(0)
        ReDim zrunspec(0)
        ' Up to translation, each step's qYES is overwritten by the next without being read, so a
        ' failed step does not stop the chain. A failed translation stops before the splice;
        ' otherwise only the splice result, or a raised error, decides qOK.
        Call EclipseDictionary.initRUNSPECDefaults(zDefRecord1, zDefRecord2, zDefRecord4, zDefRecord6, zDefRecord8, zDefRecord10,
                                                         zDefRecord12, zDefRecord14, zDefRecord16, zDefRecord18, zDefRecord20,
                                                         zDefRecord22, zDefRecord24, zDefRecord26, zDefRecord28, zDefRecord30, qYES)

        ' getOldRUNSPEC blanks the block lines in the shared array. Those blanks lie inside the 30
        ' lines that upDateRUNSPECdata later replaces.
        Call getOldRUNSPEC(zrecord1, zrecord2, zrecord4, zrecord6, zrecord8, zrecord10,
                            zrecord12, zrecord14, zrecord16, zrecord18, zrecord20,
                            zrecord22, zrecord24, zrecord26, zrecord28, zrecord30, qYES)

        Call fillOldRUNSPEC(zDefRecord1, zDefRecord2, zDefRecord4, zDefRecord6, zDefRecord8, zDefRecord10,
                                             zDefRecord12, zDefRecord14, zDefRecord16, zDefRecord18, zDefRecord20,
                                             zDefRecord22, zDefRecord24, zDefRecord26, zDefRecord28, zDefRecord30, zrecord1, zrecord2,
                                             zrecord4, zrecord6, zrecord8, zrecord10, zrecord12, zrecord14, zrecord16, zrecord18,
                                             zrecord20, zrecord22, zrecord24, zrecord26, zrecord28, zrecord30, qYES)

        Call TransLateOldRUNSPEC(zrecord1, zrecord2, zrecord4, zrecord6, zrecord8, zrecord10, zrecord12,
                             zrecord14, zrecord16, zrecord18, zrecord20, zrecord22, zrecord24, zrecord26, zrecord28, zrecord30, zrunspec, qYES)
        If qYES = False Then Exit Sub
        ' update

        Call upDateRUNSPECdata(zrunspec, qYES)
        ' qOK takes the result of the splice and reanalysis.
        qOK = qYES
ExitHere:
        Exit Sub
' Logs the runtime error with this routine's name and leaves qOK False.
FaultHandler:
        Call ECLipse2Imex.DataImporterDebug(("DEBUG"), ErrorToString() & " in RUNSPECProcessor - convertoldRUNSPEC", qYES)
        Resume ExitHere
    End Sub


End Module
