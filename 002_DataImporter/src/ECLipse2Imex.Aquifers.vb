Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math
Partial Module ECLipse2Imex

    ''' <summary>
    ''' Translates each AQUFETP record into *AQUIFER followed by the Fetkovich keys, always in the
    ''' order *AQUIFER, *AQMETHOD, *AQPINIT, *AQVISC, *AQCOMP, *AQPROP-FET, *AQLEAK. *AQPINIT and
    ''' *AQVISC are written only under the conditions tested below.
    ''' </summary>
    Public Sub TransLateEclipseKeyAQUFET(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef iAquifer As Integer,
                                         ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        'To Handle This Keyword:
        '----------------------
        'AQUFETP
        '-- Keyword to define an analytical aquifer.
        '-- min arguments: 7; max arguments: 10

        '-- 1: INTEGER (>0 <=NumAquifers) - Aquifer ID number.
        '-- 2: REAL (>=0) - Aquifer size (e.g. pore volume).
        '-- 3: REAL (>=0) - Initial pressure.
        '-- 4: REAL (>=0) - Aquifer total compressibility.
        '-- 5: REAL (>=0) - Productivity index.
        '-- 6: INTEGER (>0) - Number of tabulated influence function to be used.
        '-- 7: INTEGER (>=1 <=7) - Grid block I-coordinate
        '-- 8: INTEGER (>=1 <=7) - Grid block J-coordinate
        '-- 9: INTEGER (>=1 <=7) - Grid block K-coordinate
        '-- 10: CHARACTER (=I, J or K) -- reactorientation of aquifer connection

        'Need Extra Keywords For Aquifers
        '--------------------------------
        'AQUIFER
        '-- Identify analytic aquifer.

        '-- Required in version: 1.0 and later

        '-- 1. INTEGER (>0) -- Aquifer ID number
        '-- 2. (REAL/INTEGER) Range (>=1, <=MAXISLX) -- X grid index of first location in aquifer grid to which aquifer is connected
        '-- 3. (REAL/INTEGER) Range (>=1, <=MAXISLY) -- Y grid index of first location in aquifer grid to which aquifer is connected
        '-- 4. (REAL/INTEGER) Range (>=1, <=MAXISLZ) -- Z grid index of first location in aquifer grid to which aquifer is connected
        '-- 5. (REAL/INTEGER) Range (>=1, <=MAXISLX) -- X grid index of last location
        '-- 6. (REAL/INTEGER) Range (>=1, <=MAXISLY) -- Y grid index of last location
        '-- 7. (REAL/INTEGER) Range (>=1, <=7) -- Z grid index of last location
        '-- 8. CHARACTER ["X", "Y" or "Z"]-- Direction in which aquifer is connected to the reservoir grid.

        '-- Minimum arguments: 7
        '-- Maximum arguments: 10

        '-- 9. REAL (>=0) -- Total aquifer compressibility
        '-- 10. REAL (>=0) -- Reference pressure

        qOK = False

        On Error GoTo ErrorFound

        Dim zData(0) As String
        Dim iXP, nArgs, KK, iXP0, iXP9, i0, nAr, iTrans, iOffset, nCount, iTable As Integer
        Dim zLine, zWork, zKey, zCount, zDir As String
        Dim qTransLated As Boolean
        Dim AquPinit, AquInFluxRate, AquCompressibility, AquMobility, AquRefP As Single
        Dim AquViscosity As Double
        Dim K1, K2, J1, J2, i1, i2 As Integer

        'Initialize

        zLine = ""
        zCount = ""
        zKey = ""
        zWork = ""
        zDir = ""

        'Locate The Keyword And Check If Thiss Keyword Has Been Translated

        Call getEclipseKeywordLimits(iPos, iXP0, iXP, iXP9, nAr, qTransLated)

        'Loop Over Keyword Records For Flows/Leaks And Comment Lines
        '-----------------------------------------------------------

        If (nAr > 0) Then

            ' KK counts from 1, hence the KK - 1 index into zEclipse_AG.
            For KK = iXP To iXP9

                zLine = zEclipse_AG(KK - 1)

                ' The "/" record terminator produces no output.
                If (zLine = "/") Then

                ElseIf (checkIfCommentLine(zLine) = True) Then

                    ' Comment lines are passed the keyword's start iXP0, not KK.
                    Call TransLateCommentsToImex(qComments, iXP0 + 1, iXP0, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans,
                                                 qTransLated)

                Else

                    'AQUFETP Line
                    '--------------------
                    '-- 1. INTEGER (Default =1) -- Aquifer number (3).
                    '-- 2. REAL (Default =0) -- Large enough so that AQUFET will automatically create an aquifer.
                    '-- 3. REAL (Default =0) -- Initial pressure.
                    '-- 4. REAL (Default =1.464E-6) -- Aquifer total compressibility (1/psi).
                    '-- 5. REAL (Default =0) -- Productivity index.
                    '-- 6. INTEGER (Default =37) -- Number of tabulated influence function to be used.
                    '-- 7. INTEGER (>=2, <=MAXISLX, Default =) -- REGION RANGE start  (4).
                    '-- 8. INTEGER (>=2, <=MAXISLX, Default =) -- REGION RANGE end.
                    '-- 9. INTEGER (>=2, <=MAXISLY, Default =) -- REGION RANGE start.
                    '-- 10. INTEGER (>=2, <=MAXISLY, Default =) -- REGION RANGE end.
                    '-- 11. INTEGER (>=2, <=2 or MAXISLZ/2+1, Default =2) -- REGION RANGE start.
                    '-- 12. INTEGER (>=2, <=2 or MAXISLZ/2+1, Default =2) -- REGION RANGE end.
                    '-- 13. CHARACTER (Default =J) -- Orientation.

                    'Make Argument Array
                    '---------------

                    Call processEclipseArgumentLine(zLine, zData, nArgs, qTransLated)

                    ' The locals are declared once per call, so a "*" keeps the value from the
                    ' previous record, or zero for the first record. Field 1 is stored in AquRefP
                    ' and is printed later with *AQPINIT.
                    If nArgs >= 1 Then
                        If (zData(0) <> "*") Then AquRefP = CSng(zData(0))
                    End If
                    If nArgs >= 2 Then
                        If (zData(1) <> "*") Then
                            AquPinit = CSng(zData(1))

                            AquPinit = convertValue("PRES", "", zUnits_G, AquPinit)

                        End If
                    End If
                    If nArgs >= 3 Then
                        If (zData(2) <> "*") Then
                            AquInFluxRate = CSng(zData(2))
                            ' In FIELD units this value is scaled by 5.614583, so 100 becomes
                            ' 561.4583. Other unit systems pass it through unchanged.
                            If (zUnits_G = "FIELD") Then AquInFluxRate = 5.614583 * AquInFluxRate

                        End If
                    End If
                    If nArgs >= 4 Then
                        If (zData(3) <> "*") Then
                            AquCompressibility = CSng(zData(3))

                            AquCompressibility = convertValue("COMPRESSIBILITY", "", zUnits_G, AquCompressibility)

                        End If
                    End If
                    If nArgs >= 5 Then
                        If (zData(4) <> "*") Then
                            AquMobility = CSng(zData(4))

                            AquMobility = convertValue("AQPI", "", zUnits_G, AquMobility)

                        End If
                    End If
                    If nArgs >= 6 Then
                        If (zData(5) <> "*") Then iTable = CInt(zData(5))
                    End If
                    ' The range fields have no "*" default. A non-numeric entry fails CInt and
                    ' ends the keyword at ErrorFound.
                    If nArgs >= 7 Then
                        i1 = CInt(zData(6))
                    End If
                    If nArgs >= 8 Then
                        i2 = CInt(zData(7))
                    End If
                    If nArgs >= 9 Then
                        J1 = CInt(zData(8))
                    End If
                    If nArgs >= 10 Then
                        J2 = CInt(zData(9))
                    End If
                    If nArgs >= 11 Then
                        K1 = CInt(zData(10))
                    End If
                    If nArgs >= 12 Then
                        K2 = CInt(zData(11))
                    End If


                    'Get The IMEX Version Of The Token
                    '--------------------------------
                    '*AQUIFER
                    '--------
                    '-- Identify analytic aquifer.

                    '-- Required in version: 1.0 and later

                    '-- 1. INTEGER (>0) -- Aquifer ID number
                    '-- 2. (REAL/INTEGER) Range (>=1, <=MAXISLX) -- X grid index of first location in aquifer grid to 
                    'which aquifer is connected
                    '-- 3. (REAL/INTEGER) Range (>=1, <=MAXISLY) -- Y grid index of first location in aquifer grid to 
                    'which aquifer is connected
                    '-- 4. (REAL/INTEGER) Range (>=1, <=MAXISLZ) -- Z grid index of first location in aquifer grid to 
                    'which aquifer is connected
                    '-- 5. (REAL/INTEGER) Range (>=1, <=MAXISLX) -- X grid index of last location
                    '-- 6. (REAL/INTEGER) Range (>=1, <=MAXISLY) -- Y grid index of last location
                    '-- 7. (REAL/INTEGER) Range (>=1, <=7) -- Z grid index of last location
                    '-- 8. CHARACTER ["X", "Y" or "Z"]-- Direction in which aquifer is connected to the reservoir grid.

                    '-- Minimum arguments: 7
                    '-- Maximum arguments: 10

                    '-- 9. REAL (>=0) -- Total aquifer compressibility
                    '-- 10. REAL (>=0) -- Reference pressure


                    zKey = "*AQUIFER *REGION "

                    If (i1 = i2) Then
                        zKey = zKey & zData(6)
                    Else
                        zKey = zKey & zData(6) & ":" & zData(7)
                    End If

                    If (J1 = J2) Then
                        zKey = zKey & " " & zData(8)
                    Else
                        zKey = zKey & " " & zData(8) & ":" & zData(9)
                    End If

                    ' The same folding applies as in AQUANCON. With NDIVIZ_G = 10, K = 7 becomes
                    ' 2.
                    If (QDPORO_G = True) Then
                        i0 = NDIVIZ_G \ 2
                        If K1 > i0 Then K1 = K1 - i0
                        If K2 > i0 Then K2 = K2 - i0
                    End If

                    If (K1 = K2) Then
                        zKey = zKey & " " & K1.ToString
                    Else
                        zKey = zKey & " " & K1.ToString & ":" & K2.ToString
                    End If

                    ' The direction is read from the 13th field and defaults to J when the record
                    ' omits it. Only the first letter counts, and the match is case-sensitive.
                    If nArgs >= 13 Then zDir = zData(12).Substring(0, 1) Else zDir = "J"

                    If (zDir = "I" Or zDir = "X") Then
                        zKey = zKey & " *IDIR"

                    ElseIf (zDir = "J" Or zDir = "Y") Then
                        zKey = zKey & " *JDIR"

                    ElseIf (zDir = "K" Or zDir = "Z") Then
                        zKey = zKey & " *KDIR"

                    End If

                    Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG, nImexGridKeys_G,
                                              mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iTrans, nCount,
                                              qTransLated)

                    'Get The IMEX Keywords Associated With The Eclipse Keyword
                    '--------------------------------------------------------
                    '*AQMETHOD - optional keyword - *FETKOVICH or *CARTER-TRACY - *FETKOVICH is the default
                    'AQUFETP
                    '-- Keyword to define an analytical aquifer.
                    '-- min arguments: 7; max arguments: 10

                    '-- 1: INTEGER (>0 <=NumAquifers) - Aquifer ID number.
                    '-- 2: REAL (>=0) - Aquifer size (e.g. pore volume).
                    '-- 3: REAL (>=0) - Initial pressure.
                    '-- 4: REAL (>=0) - Aquifer total compressibility.
                    '-- 5: REAL (>=0) - Productivity index.
                    '-- 6: INTEGER (>0) - Number of tabulated influence function to be used.
                    '-- 7: INTEGER (>=1 <=7) - Grid block I-coordinate
                    '-- 8: INTEGER (>=1 <=7) - Grid block J-coordinate
                    '-- 9: INTEGER (>=1 <=7) - Grid block K-coordinate
                    '-- 10: CHARACTER (=I, J or K) -- reactorientation of aquifer connection

                    zKey = "*AQMETHOD *FETKOVICH"

                    ' zWork and iOffset are cleared before each later token so its translation
                    ' starts from an empty work buffer.
                    zWork = ""
                    iOffset = 0

                    Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG, nImexGridKeys_G,
                                              mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iTrans, nCount,
                                              qTransLated)

                    '*AQPINIT
                    '--------
                    '*AQPINIT is Optional and the initial pressure used in the finate difference
                    'Fetkovich Method is automatically computed based on the block pressures

                    If (zData(1) <> "*") Then
                        ' This key is emitted only when field 2 holds a value. Values are printed
                        ' with ToString, and InitGlobals makes the decimal separator a period.
                        zKey = "*AQPINIT " & AquPinit.ToString & " " & AquRefP.ToString

                        zWork = ""
                        iOffset = 0

                        Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG,
                                                  nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G,
                                                  mImexGrid_G, iTrans, nCount, qTransLated)
                    End If

                    '*AQVISC
                    '-------
                    'Optional Keyword Water Visocity
                    'ECLIPSE Aquifer Table SNOFOAM stores the aquifer viscosity in column 9 of
                    'the table
                    '    This column is defined as VISCOSITY but is unused in ECLIPSE. IMEX uses the
                    '    value in this column as the water viscosity of the analytic aquifer
                    'IMEX Aquifer Vsicosity is Optional. Eclipse Aqiufer Input for Viscosity requires that
                    'It be put in a look up table. However IMEX Aquifer Visocstity is a real value; not a table lookup 
                    'but the Eclipse Aquifer is stored in a lookup table. The table number is the 6th argument in the
                    'AQUFETP token. To find the IMEX value locate 
                    'the row in the AQUTAB  data. The six rows are:

                    ' 1. DATUM PRESSURE (LENGTH*FORCE**-2)
                    ' 2. DEPTH (LENGTH)
                    ' 3. WATER DENSITY (MASS*LENGTH**-3)
                    ' 4. ROCK COMPRESSIBILTY (LENGTH*TIME**-2 * FORCE**-1)
                    ' 5. WATER COMPRESSIBILITY ( LENGTH * TIME**-2 * FORCE**-1)
                    ' 6. AQUIFER VISCOSITY (FORCE*TIME*LENGTH**-2)

                    If (AquiferUW IsNot Nothing) Then

                        ' This key is emitted only when AquiferUW is set. The table number from
                        ' field 6 is 1-based, so table 3 reads AquiferUW(2), and a table number of
                        ' 0 (the start value when field 6 is "*") raises an index error.
                        zKey = "*AQVISC"

                        zWork = ""
                        iOffset = 0
                        ' can read from AQUITAB or AQUCT
                        'From AQUTAB
                        AquViscosity = CDbl(AquiferUW(iTable - 1))
                        zKey = zKey & " " & AquViscosity.ToString

                        Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG,
                                                  nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G,
                                                  mImexGrid_G, iTrans, nCount, qTransLated)

                    End If

                    '*AQCOMP
                    '-------
                    'Optional keyword for aquifer compressibility

                    zKey = "*AQCOMP"

                    zWork = ""
                    iOffset = 0

                    ' This key is written even when field 4 was "*". In that case the previous
                    ' record's value, or zero, is printed.
                    zKey = zKey & " " & AquCompressibility.ToString

                    Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG, nImexGridKeys_G,
                                              mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iTrans, nCount,
                                              qTransLated)
                    '*AQPROP-FET
                    '--------------

                    zKey = "*AQPROP-FET " & AquMobility.ToString & " " & AquInFluxRate.ToString


                    zWork = ""
                    iOffset = 0

                    Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG, nImexGridKeys_G,
                                              mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iTrans, nCount,
                                              qTransLated)
                    '*AQLEAK
                    '*AQLEAK *ON (*ON is the default if *AQLEAK is present)
                    'This is used to make false aquifer grid blocks leak
                    '--------

                    zKey = "*AQLEAK *ON"

                    zWork = ""
                    iOffset = 0

                    Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG, nImexGridKeys_G,
                                              mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iTrans, nCount,
                                              qTransLated)

                End If

            Next KK
        End If

        qOK = True

Done:
        Exit Sub

' The handler logs the error and resumes at Done, so qOK stays False and the remaining records of
' the keyword are skipped.
ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAQUFET", qTransLated)
        Resume Done
    End Sub

    ''' <summary>
    ''' Handles AQUFLUX records for aquifer iAquifer only. Each matching record flags the keyword
    ''' and emits *AQMETHOD *FLUX, and no other key is produced.
    ''' </summary>
    Public Sub TransLateEclipseKeyAQUFLUX(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef iAquifer As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        'To Handle This Keyword:
        '----------------------
        ' AQUFLUX
        '--------
        '-- Keyword specifying an influx table or use of a Carter-Tracy 



        qOK = False

        On Error GoTo ErrorFound

        Dim zData(0) As String
        Dim iXP, nArgs, KK, iXP0, iXP9, nAr, iOffset, iTrans, nCount As Integer
        Dim zLine, zWork, zKey, zCount As String
        Dim qTransLated As Boolean
        Dim AquInFluxRate As Double
        Dim nArg1 As Integer

        'Initialize

        zLine = ""
        zKey = ""
        zWork = ""
        zCount = ""


        'Locate The Keyword And Check If Thiss Keyword Has Been Translated

        Call getEclipseKeywordLimits(iPos, iXP0, iXP, iXP9, nAr, qTransLated)

        'Loop Over Keyword Records
        '-------------------------

        If (nAr > 0) Then

            For KK = iXP To iXP9

                zLine = zEclipse_AG(KK - 1)

                If (zLine = "/") Then

                ElseIf (checkIfCommentLine(zLine) = True) Then

                    Call TransLateCommentsToImex(qComments, iXP0 + 1, iXP0, zImexGrid_AG, nImexGrid_G, mImexGrid_G,
                                                 nTrans, qTransLated)

                Else

                    'convert eclipse aquifer to imex aquifer
                    '---------------------------------------

                    Call processEclipseArgumentLine(zLine, zData, nArgs, qTransLated)

                    'AQNUM 
                    '-----
                    nArg1 = 1
                    ' A record with no fields counts as aquifer 1. The first field must be
                    ' numeric, because a "*" fails CInt and ends the keyword at ErrorFound.
                    If nArgs >= 1 Then
                        nArg1 = CInt(zData(0))
                    End If


                    ' The keyword is flagged once for every matching record, not once per keyword.
                    If (nArg1 = iAquifer) Then

                        If nArgs >= 2 Then
                            If (zData(1) <> "*") Then AquInFluxRate = CDbl(zData(1))
                        End If

                        'Set The Translate Flag For This zKeyword
                        '----------------------------------
                        Call FlagKeywordAsTransLated(iPos, iXP0, nTrans, nTransKey, qTransLated)

                        'Get The IMEX Keywords Associated With The Eclipse Keyword
                        '--------------------------------------------------------
                        'eclipse source: contains aquifer id (1) and constant or table number (2)
                        'IMEX values For *AQMETHOD *FLUX - If ( nArgs >=1 ) - required
                        '-------------
                        zKey = "*AQMETHOD *FLUX"

                        zWork = ""
                        iOffset = 0

                        Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG,
                                                  nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G,
                                                  mImexGrid_G, iTrans, nCount, qTransLated)

                        '*AQPROP-FLUX = No Equivlant
                        '----------------------------------------------

                        '*AQPINIT = No Eclipse Source - Always Defaulted
                        '--------------------------


                    End If



                End If

            Next KK


        End If


        qOK = True

Done:
        Exit Sub

ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAQUFLUX", qTransLated)
        Resume Done

    End Sub

    ''' <summary>
    ''' The keyword is located and flagged before its table body is translated. qOK becomes True
    ''' once TransLateEclipseTable returns without raising an error here.
    ''' </summary>
    Public Sub TransLateEclipseKeysTABLE(ByRef qComments As Boolean, ByRef zTable As String, ByRef iTable As Integer, ByRef iType As Integer, ByRef iPos As Integer, ByRef qTable As Boolean, ByRef iTabPos(,) As Integer, ByRef zData() As String, ByRef qGetTable As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim iOffset As Integer
        Dim qTransLated As Boolean
        qOK = False

        On Error GoTo ErrorFound

        Call getEclipseKeywordPosition(iPos, iOffset, qTransLated)
        Call FlagKeywordAsTransLated(iPos, iOffset, nTrans, nTransKey, qTransLated)

        '---------------------
        Call TransLateEclipseTable(qComments, zTable, iTable, iType, iPos, qTable, iTabPos, zData, qGetTable, nTrans, qTransLated)


        qOK = True

Done:
        Exit Sub

ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysTABLE", qTransLated)
        Resume Done
    End Sub

    Public Sub TransLateEclipseKeyAQUANCON(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef iAquifer As Integer,
                                           ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qKeyWord As Boolean,
                                           ByRef qOK As Boolean)


        'To Handle This Keyword:
        '----------------------
        'AQUANCON
        '--------
        '-- Keyword to define which blocks in the geometric model
        '-- are connected to an aquifer.

        '-- 1: INTEGER (>0) -- Aquifer ID number.
        '-- 2: INTEGER -- Defines the first (I) location in the block range connected to aquifer.
        '-- 3: INTEGER -- Defines the last (I) location in the block range connected to aquifer.
        '-- 4: INTEGER -- Defines the first (J) location in the block range connected to the aquifer.
        '-- 5: INTEGER -- Defines the last (J) location in the block range connected to the aquifer.
        '-- 6: INTEGER -- Defines the first (K) location in the block range connected to the aquifer.
        '-- 7: INTEGER -- Defines the last (K) location in the block range connected to the aquifer.
        '-- 8: CHARACTER -- Defines which face of the block the aquifer is connected to, and it must be one of
        '--                'I','X','J','Y','K' or 'Z'.
        '-- 9: REAL (>=0) -- Specifies direction-specific interblock transmissibility multiplier
        '-- 10: REAL (>=0) -- Scale multiplier for the cell direction "perpendicular" to the aquifer 
        '--  REAL (>=0) -- Scale multiplier for the cell direction "parallel" to the aquifer
        '-- 11: CHARACTER (Default = 'Y') -- The fault multiplier flag (not recommended for general use).
        qOK = False

        On Error GoTo ErrorFound


        Dim zData(0) As String
        Dim iXP, nArgs, KK, iXP0, iXP9, i0, nAr, nArg1, iOffset, iTrans, nCount As Integer
        Dim zLine, zWork, zKey, zCount, zDir As String
        Dim qTransLated As Boolean

        Dim K1, K2, J1, J2, i1, i2 As Integer
        Dim multi As Single
        Dim multj As Single

        'Initialize

        zCount = ""
        zDir = ""
        zKey = ""
        zLine = ""
        zWork = ""

        'Locate The Keyword And Check If Thiss Keyword Has Been Translated
        '-----------------------------------------------------------------

        Call getEclipseKeywordLimits(iPos, iXP0, iXP, iXP9, nAr, qTransLated)

        'Loop Over Keyword Records For Flows/Leaks And Comment Lines
        '-----------------------------------------------------------
        zKey = ""
        zWork = ""
        iOffset = 0

        If (nAr > 0) Then

            For KK = iXP To iXP9

                zLine = zEclipse_AG(KK - 1)

                If (zLine = "/") Then

                ElseIf (checkIfCommentLine(zLine) = True) Then

                    Call TransLateCommentsToImex(qComments, iXP0 + 1, iXP0, zImexGrid_AG, nImexGrid_G, mImexGrid_G,
                                                 nTrans, qTransLated)

                Else

                    ' These values are reset for every record. A missing or "*" aquifer number
                    ' means aquifer 1, and absent multipliers mean 1.
                    nArg1 = 1
                    multi = 1.0
                    multj = 1.0


                    'AQUANCON LINE
                    '-- 1: INTEGER (>0) -- Aquifer ID number.
                    '-- 2: INTEGER -- Defines the first (I) location in the block range connected to aquifer.
                    '-- 3: INTEGER -- Defines the last (I) location in the block range connected to aquifer.
                    '-- 4: INTEGER -- Defines the first (J) location in the block range connected to the aquifer.
                    '-- 5: INTEGER -- Defines the last (J) location in the block range connected to the aquifer.
                    '-- 6: INTEGER -- Defines the first (K) location in the block range connected to the aquifer.
                    '-- 7: INTEGER -- Defines the last (K) location in the block range connected to the aquifer.
                    '-- 8: CHARACTER -- Defines which face of the block the aquifer is connected to, and it must be one of
                    '--                'I','X','J','Y','K' or 'Z'.
                    '-- 9: REAL (>=0) -- Specifies direction-specific interblock transmissibility multiplier
                    '-- 10: REAL (>=0) -- Scale multiplier for the cell direction "perpendicular" to the aquifer 
                    '--  REAL (>=0) -- Scale multiplier for the cell direction "parallel" to the aquifer
                    '-- 11: CHARACTER (Default = 'Y') -- The fault multiplier flag (not recommended for general use).

                    Call processEclipseArgumentLine(zLine, zData, nArgs, qTransLated)

                    If nArgs >= 1 Then
                        If (zData(0) <> "*") Then nArg1 = CInt(zData(0))

                    End If

                    ' Records for other aquifers produce nothing, and their lines are not flagged
                    ' as translated.
                    If (nArg1 = iAquifer) Then
                    Else
                        GoTo SkipThis
                    End If

                    ' These fields must be numeric, because a "*" fails CInt and jumps to
                    ' ErrorFound. When a record has fewer fields, the previous record's indices
                    ' are kept, since the variables live for the whole call.
                    If nArgs >= 2 Then i1 = CInt(zData(1))
                    If nArgs >= 3 Then i2 = CInt(zData(2))
                    If nArgs >= 4 Then J1 = CInt(zData(3))
                    If nArgs >= 5 Then J2 = CInt(zData(4))
                    If nArgs >= 6 Then K1 = CInt(zData(5))
                    If nArgs >= 7 Then K2 = CInt(zData(6))
                    If nArgs >= 9 Then
                        If (zData(8) <> "*") Then multi = CSng(zData(8))
                    End If
                    If nArgs >= 10 Then
                        If (zData(9) <> "*") Then multj = CSng(zData(9))
                    End If

                    ' Neither multiplier is written to the *AQUIFER line, so any value other than
                    ' 1 only raises warning 1, 2.
                    If (multi <> 1) Or (multj <> 1) Then
                        Call InsertWarning(1, 2, qTransLated)
                    End If


                    'Write Keys For AQUIFER KEYWORD Region, KDIR
                    'The Worst Case Is -- All The Following Keys Are Present
                    '------------------------------------------------------
                    'Get The IMEX Version Of The Token
                    '*AQUIFER
                    '--------
                    '-- Required in version: 1.0 and later

                    '-- 1. INTEGER (>0) -- Aquifer ID number
                    '-- 2. (REAL/INTEGER) Range (>=1, <=MAXISLX) -- X grid index of first location in aquifer grid to
                    'which aquifer is connected
                    '-- 3. (REAL/INTEGER) Range (>=1, <=MAXISLY) -- Y grid index of first location in aquifer grid to
                    'which aquifer is connected
                    '-- 4. (REAL/INTEGER) Range (>=1, <=MAXISLZ) -- Z grid index of first location in aquifer grid to
                    'which aquifer is connected
                    '-- 5. (REAL/INTEGER) Range (>=1, <=MAXISLX) -- X grid index of last location
                    '-- 6. (REAL/INTEGER) Range (>=1, <=MAXISLY) -- Y grid index of last location
                    '-- 7. (REAL/INTEGER) Range (>=1, <=7) -- Z grid index of last location
                    '-- 8. CHARACTER ["X", "Y" or "Z"]-- Direction in which aquifer is connected to the reservoir grid.

                    '-- Minimum arguments: 7
                    '-- Maximum arguments: 10


                    'With Optional additional parameters
                    '1. REAL (>=0) -- Total aquifer compressibility
                    '2. REAL (>=0) -- Reference pressured

                    If (qKeyWord = True) Then
                        ' Only the first matching record opens with "*AQUIFER " and flags the
                        ' keyword. Clearing the ByRef qKeyWord makes later records emit
                        ' continuation lines, and so do later calls until the caller sets it
                        ' again.
                        zKey = "*AQUIFER "
                        qKeyWord = False

                        Call FlagKeywordAsTransLated(iPos, iXP0, nTrans, nTransKey, qTransLated)

                    Else
                        ' Nine blanks match the width of "*AQUIFER " (8 characters plus a space),
                        ' so *REGION lines up under the first record.
                        zKey = "         "

                    End If

                    zKey = zKey & "*REGION "

                    If (i1 = i2) Then
                        zKey = zKey & zData(1)
                    Else
                        zKey = zKey & zData(1) & ":" & zData(2)
                    End If

                    If (J1 = J2) Then
                        zKey = zKey & " " & zData(3)
                    Else
                        zKey = zKey & " " & zData(3) & ":" & zData(4)
                    End If

                    ' With QDPORO_G set, K indices above half of NDIVIZ_G are folded down.
                    ' NDIVIZ_G = 10 gives i0 = 5, so K = 7 becomes 2 and K = 5 stays 5. The \ is
                    ' integer division, so NDIVIZ_G = 9 gives i0 = 4.
                    If (QDPORO_G = True) Then
                        i0 = NDIVIZ_G \ 2
                        If K1 > i0 Then K1 = K1 - i0
                        If K2 > i0 Then K2 = K2 - i0
                    End If

                    If (K1 = K2) Then
                        zKey = zKey & " " & K1.ToString
                    Else
                        zKey = zKey & " " & K1.ToString & ":" & K2.ToString
                    End If

                    'Orientation Of Aquifer Connections
                    '----------------------------------
                    zDir = zData(7).Substring(0, 1)

                    If (zDir = "I" Or zDir = "X") Then
                        zKey = zKey & " *IDIR"

                    ElseIf (zDir = "J" Or zDir = "Y") Then
                        zKey = zKey & " *JDIR"

                    ElseIf (zDir = "K" Or zDir = "Z") Then
                        zKey = zKey & " *KDIR"

                    End If

                    Call TransLateTokenToImex(0, 0, 0, zKey, zWork, iOffset, zCount, zImexGridKeys_AG,
                                              nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G,
                                              iTrans, nCount, qTransLated)

                    '------------------------------------------------------------------------
                    Call FlagLineAsTransLated(KK, nTrans, qTransLated)

SkipThis:
                End If

            Next KK

        End If

        qOK = True

Done:
        Exit Sub

' The handler logs the error and resumes at Done, so qOK stays False and the records after the
' failing one are not translated.
ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyAQUNACON", qTransLated)
        Resume Done

    End Sub

    ''' <summary>
    ''' Records one translated keyword in zKeySect and zSect. With qSectOffset set, the new key is
    ''' inserted rather than overwriting, by shifting zSect up one slot from iSect.
    ''' </summary>
    Public Sub upDateTransLatedKeywords(ByRef zImexKey As String, ByRef iKeySect As Integer, ByRef iSect As Integer, ByVal qSectOffset As Boolean, ByRef zKeySect(,) As String, ByRef zSect() As String, ByRef qOK As Boolean)


        qOK = False

        On Error GoTo ErrorFound

        Dim qError As Boolean
        Dim zTrimKey As String = ""
        Dim zKeyWord As String = ""
        Dim zComment As String

        zComment = ""

        Dim nTotal As Integer
        Dim iTemp As Integer

        'Extract The Imex KeyWord And Ignore The Comment Part
        '----------------------------------------------------
        If (String.IsNullOrEmpty(zImexKey)) Then
        Else
            ' This branch runs only for a non-empty key. An empty or Nothing key leaves zKeyWord
            ' as "", and that entry is still stored below.
            zTrimKey = zImexKey.Trim

            ' A ";" anywhere marks a trailing comment. The split then takes zImexKey as passed,
            ' not the trimmed copy.
            If (InStr(1, zTrimKey, ";") > 0) Then

                Call SplitLeftRight(zImexKey, zKeyWord, zComment, ";")

            ElseIf (InStr(1, zImexKey, " ") > 0) Then

                'Split the keyword from the string argument that follows it
                '----------------------------------------------------------

                Call SplitLeftRight(zTrimKey, zKeyWord, zComment, " ")

            Else

                zKeyWord = zTrimKey

            End If
        End If

        'Offset Keyword Storage Array
        '--------------------------------------

        If (qSectOffset = True And iKeySect > 2) Then

            ' When a key is inserted ahead of others, every stored section number is raised by one
            ' so the entries already stored keep pointing at their sections after the shift in
            ' zSect below. Only numeric entries change, and column 0 is not visited.
            For nTotal = 1 To UBound(zKeySect, 2)

                If (IsNumeric(zKeySect(1, nTotal))) Then

                    iTemp = CInt(zKeySect(1, nTotal))
                    iTemp = iTemp + 1
                    zKeySect(1, nTotal) = iTemp.ToString

                End If

            Next nTotal

        End If

        'Store Translated Keyword And Assoc Section Found
        '------------------------------------------------

        zKeySect(0, iKeySect - 1) = zImexKey
        ' iKeySect is 1-based. Row 0 keeps the full line, row 1 holds the section number as text,
        ' and row 2 holds the bare keyword used by the lookups below. The raise above runs first,
        ' so this entry's own section number is stored unchanged.
        zKeySect(1, iKeySect - 1) = iSect.ToString
        zKeySect(2, iKeySect - 1) = zKeyWord


        'Offset Section Array And Store Imex Section Found
        '-------------------------------------------------

        If (qSectOffset = True) Then
            ' Shifting runs from the top down so each slot is copied before it is overwritten, and
            ' the last element of zSect is dropped. With iSect = 3 and UBound 5, slots 5, 4 and 3
            ' take the values of 4, 3 and 2, and the new key then lands in slot 2.
            For nTotal = UBound(zSect) To iSect Step -1
                zSect(nTotal) = zSect(nTotal - 1)
            Next nTotal
        End If
        ' iSect is 1-based. A value of 0 or one past UBound(zSect) + 1 raises an index error and
        ' leaves qOK False.
        zSect(iSect - 1) = zImexKey

        qOK = True

Done:
        Exit Sub

ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - upDateTransLatedKeywords", qError)
        Resume Done


    End Sub

    ''' <summary>
    ''' Returns the 1-based column of the ImexKey-th exact match of zImexKey in row 2. It returns 0
    ''' when ImexKey is not positive or there are fewer matches. With row 2 holding A, B, A, key A
    ''' with ImexKey 2 returns 3. On error qOK stays False.
    ''' </summary>
    Public Function getImexKeyWordPosition(ByRef zImexKey As String, ByRef ImexKey As Integer,
                                           ByRef zKeySect(,) As String, ByRef nKeySect As Integer,
                                           ByRef qOK As Boolean) As Integer


        'Get The Position In The KeyWord Section Of The Imex String Of The Imex KeyWord
        '-------------------------------------------------------------------------------


        qOK = False

        On Error GoTo ErrorFound

        Dim qError As Boolean
        Dim N As Integer
        Dim zKeyWord As String = ""

        Dim nCount As Integer


        getImexKeyWordPosition = 0

        If (ImexKey > 0) Then

            nCount = 0

            ' Only the first nKeySect columns are searched. An nKeySect larger than the array
            ' raises an error.
            For N = 1 To nKeySect

                zKeyWord = zKeySect(2, N - 1)

                If (zImexKey = zKeyWord) Then
                    nCount = nCount + 1
                    If (nCount = ImexKey) Then
                        getImexKeyWordPosition = N
                        Exit For
                    End If
                End If

            Next N

        End If

        qOK = True

        Exit Function

ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getImexKeywordPosition", qError)
        Resume Done

Done:
        Exit Function


    End Function

    ''' <summary>
    ''' iSect selects the section table: 1 IO, 2 grid, 3 model, 4 rock-fluid, 5 initial, 6
    ''' numerical, 7 run. Any other value returns 0 with qOK False.
    ''' </summary>
    Public Function getImexKeyWordInstances(ByRef zImexKey As String, ByRef iSect As Integer, ByRef qOK As Boolean) As Integer


        'Count The Instances Of The Imex KeyWord In The Given Imex Section
        '-----------------------------------------------------------------

        Dim qCountOK As Boolean

        qOK = False

        On Error GoTo ErrorFound

        If (iSect = 1) Then

            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexIOKeys_AG, nImexIOKeys_G, qCountOK)


        ElseIf (iSect = 2) Then

            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexGridKeys_AG, nImexGridKeys_G, qCountOK)

        ElseIf iSect = 3 Then

            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexModelKeys_AG, nImexModelKeys_G, qCountOK)

        ElseIf iSect = 4 Then

            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, qCountOK)

        ElseIf iSect = 5 Then

            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexInitialKeys_AG, nImexInitialKeys_G, qCountOK)

        ElseIf iSect = 6 Then
            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexNumericalKeys_AG, nImexNumericalKeys_G, qCountOK)

        ElseIf iSect = 7 Then
            getImexKeyWordInstances = getImexKeyWordCount(zImexKey, zImexRunKeys_AG, nImexRunKeys_G, qCountOK)

        End If


        qOK = qCountOK

        Exit Function

ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - getImexKeywordInstances", qCountOK)
        Resume Done

Done:
        Exit Function

    End Function

    ''' <summary>
    ''' Counts exact, case-sensitive matches in row 2 of the first nKeySect columns. An index error
    ''' stops the count and returns the matches found so far, with qOK False.
    ''' </summary>
    Public Function getImexKeyWordCount(ByRef zImexKey As String, ByRef zKeySect(,) As String, ByRef nKeySect As Integer,
                                        ByRef qOK As Boolean) As Integer


        'Count The Occurrences Of The Imex KeyWord In The KeyWord Section
        '-----------------------------------------------------------------


        qOK = False

        On Error GoTo ErrorFound

        Dim N As Integer

        Dim zKeyWord As String = ""

        getImexKeyWordCount = 0

        For N = 1 To nKeySect

            zKeyWord = zKeySect(2, N - 1)

            If (zImexKey = zKeyWord) Then
                getImexKeyWordCount = getImexKeyWordCount + 1
            End If

        Next N


        qOK = True

        Exit Function

ErrorFound:
        Resume Done

Done:
        Exit Function


    End Function

    ''' <summary>
    ''' Prefixing "** " turns the line into a comment in the output deck, so "ABC" becomes "** ABC"
    ''' and Nothing becomes "** ". zArgLine is ByVal, so the caller's string is unchanged.
    ''' </summary>
    Public Function TransLateAsImexComment(ByVal zArgLine As String) As String
        'This Function Converts A Line From One File Format To Another
        '-------------------------------------------------------------

        On Error GoTo ErrorFound

        zArgLine = "** " & zArgLine

        Dim qOK As Boolean
        TransLateAsImexComment = zArgLine

Done:
        Exit Function

ErrorFound:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateAsImexComment", qOK)
        Resume Done

    End Function

End Module
