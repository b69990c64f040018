' Translates the Eclipse keywords MINPV and MULTREGT into IMEX keywords. Each routine reads the
' keyword's lines from the shared zEclipse_AG array and writes through the shared IMEX grid and
' run output arrays. Each first calls getEclipseKeywordLimits to find the keyword's line range and
' FlagKeywordAsTransLated to mark the keyword, then walks the lines. Comment lines go to
' TransLateCommentsToImex, data lines are parsed by processEclipseArgumentline, and each consumed
' data line is marked with FlagLineAsTransLated. MINPV becomes *PVCUTOFF, plus *PVCUTFR when
' QDPORO_G is set, and its value is kept in MINPVcont. MULTREGT records become *INTER_REGION_TM
' lines collected in the shared zInterRegion buffer.
Imports System.Math

Partial Module ECLipse2Imex

    ''' <summary>
    ''' Emits one IMEX pore-volume cutoff per MINPV data line, using only the first argument. qOK
    ''' becomes True on normal completion, including when the keyword has no lines (nPro &lt;= 0).
    ''' Any runtime error, such as a non-numeric value rejected by Double.Parse, is logged and
    ''' leaves qOK False.
    ''' </summary>
    Public Sub TransLateEclipseKeyMINPV(ByRef qComments As Boolean, ByRef iPos As Integer, _
                                        ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        'Purpose: To translate the MINPV keyword
        '===========================================================================================================================================
        Dim iError As Integer
        Dim iLine As Integer, i As Integer, istart As Integer, istop As Integer, nPro As Integer, nLines As Integer
        Dim i1 As Integer, i2 As Integer
        Dim dummy As Double
        Dim zTemp As String = "", zCleanLine As String = "", LINE As String
        Dim qResults As Boolean, qProcessed As Boolean
        Dim nImex As Integer, mImex As Integer
        '===========================================================================================================================================
        qOK = False
        On Error GoTo MyErrorHandler
        '=========================================================================================================================================== 
        Dim zTemp1 As String, zTemp2 As String = ""
        Dim zArg(0) As String
        Dim zKeyNameImex As String = ""
        Dim nArg As Integer, nart As Integer

        zTemp2 = ""
        zTemp1 = ""
        zTemp = ""
        ' getEclipseKeywordLimits supplies the 1-based line range istart..istop and the count
        ' nPro. Lines are read as zEclipse_AG(i - 1) because that array is zero-based.
        Call getEclipseKeywordLimits(iPos, iLine, istart, istop, nPro, qProcessed)
        Call FlagKeywordAsTransLated(iPos, iLine, nTrans, nTransKey, qProcessed)

        If nPro <= 0 Then GoTo GetOut
        For i = istart To istop
            zCleanLine = zEclipse_AG(i - 1)
            If checkIfCommentLine(zCleanLine) Then
                ' Comment lines inside the keyword are copied into the grid output arrays and are
                ' not flagged here as data lines.
                Call TransLateCommentsToImex(qComments, i + 1, i, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qProcessed)
            Else
                Call processEclipseArgumentline(zCleanLine, zArg, nArg, qProcessed)
                ' A data line with no arguments ends the loop, so any later lines of the keyword
                ' are neither translated nor flagged.
                If nArg <= 0 Then Exit For
                If nArg >= 1 Then
                    zTemp = zArg(0)
                    ' The unit system is compared after trimming and upper-casing zUnits_G. FIELD
                    ' values are multiplied by 5.614583, so 10 becomes 56.14583 before
                    ' TableFormat; METRIC and LAB values are only reformatted. Any other unit
                    ' string leaves the token text as written.
                    Select Case UCase(Trim$(zUnits_G))
                        Case "FIELD"
                            dummy = Double.Parse(zTemp)
                            dummy = (dummy * 5.614583)
                            zTemp = TableFormat(dummy)
                        Case "METRIC"
                            dummy = Double.Parse(zTemp)
                            zTemp = TableFormat(dummy)
                        Case "LAB"
                            dummy = Double.Parse(zTemp)
                            zTemp = TableFormat(dummy)
                    End Select
                End If

                'SAVES MINPV TO BE USED LATER
                MINPVcont = dummy

                'Prepare the line
                zTemp2 = "*PVCUTOFF " + zTemp
                ' Cleared before each TransLateToken call so that no text or argument count from
                ' an earlier call carries into this one.
                zTemp1 = ""
                nArg = 0
                nart = 0
                ' TransLateToken receives the assembled keyword text; for FIELD input 10 this is
                ' "*PVCUTOFF " followed by the formatted 56.14583.
                Call TransLateToken(0, 0, 0, zTemp2, zTemp1, nArg, zKeyNameImex, 2, nImex, mImex, qProcessed)

                ' For dual porosity (QDPORO_G), the same converted value is also written as
                ' *PVCUTFR, so both cutoffs carry an identical number.
                If QDPORO_G = True Then
                    zTemp2 = "*PVCUTFR " + zTemp
                    zTemp1 = ""
                    nArg = 0
                    nart = 0
                    Call TransLateToken(0, 0, 0, zTemp2, zTemp1, nArg, zKeyNameImex, 2, nImex, mImex, qProcessed)
                End If
                ' Only lines that reached this point are marked as translated; comment lines and
                ' the line that ended the loop are not.
                Call FlagLineAsTransLated(i, nTrans, qProcessed)
            End If
        Next i

' Reached both after the loop and directly when nPro <= 0, so an empty keyword still reports
' success.
GetOut:
        qOK = True
ExitPoint:
        Exit Sub
        '=========================================================================================================================================== 
MyErrorHandler:
        ' The error is logged with the routine name and control resumes at ExitPoint, skipping the
        ' qOK = True at GetOut.
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeyMINPV", qProcessed)
        Resume ExitPoint
        '=========================================================================================================================================== 
    End Sub

    ''' <summary>
    ''' Turns each MULTREGT record into *INTER_REGION_TM header and data lines, buffered in
    ''' zInterRegion. zSection decides whether they are flushed here to grid output (EDIT) or run
    ''' output (SCHEDULE). Comment lines always go to the run output, whatever zSection is. qOK is
    ''' left False if an error is logged.
    ''' </summary>
    Public Sub TransLateEclipseKeyMULTREGT(ByRef zSection As String, ByRef qComments As Boolean, ByRef iPos As Integer, _
                                           ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        'Purpose: To translate the Eclipse keyword MULTREGT.
        '=================================================================================================================================
        Dim iLine As Integer, i As Integer, n As Integer, istart As Integer, istop As Integer
        Dim I1 As Integer, I2 As Integer, I3 As Integer, nPro As Integer, nLines As Integer
        Dim MinR As Integer, MaxR As Integer, nArg As Integer
        Dim rValue As Single
        Dim zDataType As String
        Dim nDataDim(2) As Integer, array As Single(,,)
        Dim qResults, qProcessKeyword, QPROCESSARGUMENT As Boolean
        Dim qMoreLines As Boolean = False
        Dim qUpdateGrid As Boolean = False
        Dim qProcessed, qInterRegionIniMult As Boolean
        Dim qFluxnum As Boolean = False, qOpernum As Boolean = False
        Dim zTableName As String
        Dim DIMENS(2) As Integer, ValueArray(,,) As Single
        Dim nValues(), ndif As Integer
        Dim nn As Integer, iSections As Integer, jz2 As Integer, ii As Integer, nRegion As Integer
        Dim z As String, zz As String = "", zTemp2 As String = ""
        Dim zLine As String = "", zTemp1 As String = "", zValuei As String
        Dim zsaveMult As String = "", zzi As String = ""
        Dim zProps(5) As String, zValues(5) As String, zFixedProps(5) As String
        Dim z0, z1, z2, zFlagToken, zKey As String
        '=========================================================================================================================================
        qOK = False
        On Error GoTo MyErrorHandler

        QPROCESSARGUMENT = False
        qUpdateGrid = False

        Call getEclipseKeywordLimits(iPos, iLine, istart, istop, nPro, qProcessed)
        Call FlagKeywordAsTransLated(iPos, iLine, nTrans, nTransKey, qProcessed)

        ndif = 0
        ReDim ValueArray(0, 0, 0)
        MinR = 1
        MaxR = 1
        I1 = 1
        I2 = 1
        I3 = 0
        zFlagToken = "XYZ"
        ' Defaults in argument order: first region 1*, second region 1*, multiplier empty,
        ' direction XYZ, connection flag ALL, region type M. They are passed with the parsed
        ' zProps to upDateArguments, which fills the six zValues slots.
        zFixedProps(0) = "1*"
        zFixedProps(1) = "1*"
        zFixedProps(2) = ""
        zFixedProps(3) = "XYZ"
        zFixedProps(4) = "ALL"
        zFixedProps(5) = "M"
        ' The record count restarts at zero for this keyword. ReDim Preserve below sizes
        ' zInterRegion to match it, so earlier buffered entries are overwritten.
        nInterRegion = 0
        zTemp2 = ""
        zTemp1 = ""
        Dim zMult As String = ""

        Call getEclipseKeywordLimits(iPos, iLine, istart, istop, nPro, qProcessed)
        Call FlagKeywordAsTransLated(iPos, iLine, nTrans, nTransKey, qProcessed)

        If nPro > 0 Then
            For i = istart To istop
                zLine = zEclipse_AG(i - 1)
                If Not String.IsNullOrEmpty(zLine) Then
                    If (checkIfCommentLine(zLine)) Then
                        Call TransLateCommentsToImex(qComments, i + 1, i, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qProcessed)
                    Else
                        Call processEclipseArgumentline(zLine, zProps, nArg, qProcessed)
                        If nArg > 0 Then
                            ' ndif counts data lines that carried arguments. ndif = 1 selects the
                            ' first-record branches, which always start with a header unless
                            ' qInterRegionIniMult is set.
                            ndif = ndif + 1

                            'Update Arguments
                            Call upDateArguments(zProps, nArg, zFixedProps, 6, zValues, qProcessed)

                            ' Define number of transmisibility regions
                            nn = NDIVIZ_G
                            If QDPORO_G = True Then nn = nn \ 2

                            iSections = iSections_AG(1, 1)

                            'Define the type of region
                            If zValues(5) = "F" And qFluxnum = False Then
                                ' The region-type letter picks the IMEX array name (quoted in zz)
                                ' and its region count jz2. qFluxnum and qOpernum stay False here,
                                ' so F and O are always accepted. Any other letter leaves zMult,
                                ' zz and jz2 as set by the previous line, or empty and zero on the
                                ' first line.
                                zMult = "FLUXNUM"
                                zz = "'" + zMult + "'"
                                jz2 = NTFREG_G
                            ElseIf zValues(5) = "O" And qOpernum = False Then
                                zMult = "OPERNUM"
                                zz = "'" + zMult + "'"
                                jz2 = NOPEREG_G
                            ElseIf zValues(5) = "M" Then
                                zMult = "MULTNUM"
                                zz = "'" + zMult + "'"
                                jz2 = NRMULT_G
                            End If

                            'create warning
                            If zValues(4) <> "ALL" Then
                                ' A connection flag other than ALL does not stop the record; it is
                                ' still written, just without that flag. The message box appears
                                ' only when qSilent_G is False, but the warning is always logged.
                                z = "WARNING: the flag to apply the multiplier to non-neighbor connection " + zValues(4) + " in the keyword MULTREGT is not supported in IMEX. Only All option is supported."
                                If qSilent_G = False Then MsgBox(z)
                                Call DataImporterDebug("DEBUG", z, qProcessed)
                            End If

                            ' map coordinates
                            If zValues(3) = "X" Then
                                ' Maps Eclipse direction letters to IMEX I/J/K, so XZ becomes IK
                                ' and XYZ becomes IJK. Any unrecognised direction string becomes
                                ' empty and is written as nothing.
                                zValues(3) = "I"
                            ElseIf zValues(3) = "Y" Then
                                zValues(3) = "J"
                            ElseIf zValues(3) = "Z" Then
                                zValues(3) = "K"
                            ElseIf zValues(3) = "XY" Then
                                zValues(3) = "IJ"
                            ElseIf zValues(3) = "YZ" Then
                                zValues(3) = "JK"
                            ElseIf zValues(3) = "XZ" Then
                                zValues(3) = "IK"
                            ElseIf zValues(3) = "XYZ" Then
                                zValues(3) = "IJK"
                            Else
                                zValues(3) = ""
                            End If

                            'The case of intra-region
                            zzi = ""
                            nRegion = 0
                            ' Equal regions only warn, because the storage step below requires the
                            ' two regions to differ. Two defaulted regions (both 1*) also end up
                            ' here.
                            If zValues(0) = zValues(1) Then
                                z = "WARNING: Region I and J are equal in the keyword MULTREGT which is not supported in IMEX."
                                If qSilent_G = False Then MsgBox(z)
                                Call DataImporterDebug("DEBUG", z, qProcessed)
                            ElseIf (zValues(0) = "1*" Or Val(zValues(0)) < 0) Then
                                ' min region is 1*
                                qProcessKeyword = True
                                If ndif = 1 Then

                                    ' First specification for this keyword.
                                    If qInterRegionIniMult = True Then

                                        ' Skip the Flag name.
                                        zTemp2 = "*INTER_REGION_TM " + zValues(1) + " *All " + zValues(2) + " " & zValues(3)

                                    Else
                                        'The Flag name is to be outputed.
                                        zTemp1 = "*INTER_REGION_TM " + zz
                                        ' The 17 leading spaces match the width of
                                        ' "*INTER_REGION_TM ", so data lines align under the
                                        ' keyword.
                                        zTemp2 = "                 " + zValues(1) + " *All " + zValues(2) + " " + zValues(3)

                                    End If
                                Else
                                    'There have been an entry for this Keyword.

                                    If zsaveMult = zz Then

                                        ' Skip the Flag name.
                                        zTemp2 = "                 " + zValues(1) + " *All " + zValues(2) + " " & zValues(3)

                                    Else
                                        'The Flag name is to be outputed.

                                        'Unless MULTNUM is to be outputed and 
                                        'the keyword for another type of region has not yet been found.
                                        If qInterRegionIniMult And zMult = "MULTNUM" Then
                                            ' When qInterRegionIniMult is set, a change to MULTNUM
                                            ' writes the header without an array name, and the
                                            ' data line is left unindented.
                                            zTemp1 = "*INTER_REGION_TM "
                                            zTemp2 = zValues(1) + " *All " + zValues(2) + " " + zValues(3)
                                        Else
                                            zTemp1 = "*INTER_REGION_TM " + zz
                                            zTemp2 = "                 " + zValues(1) + " *All " + zValues(2) + " " & zValues(3)
                                        End If
                                    End If
                                End If
                            ElseIf (zValues(1) = "1*" Or Val(zValues(1)) < 0) Then
                                ' Max Region is 1*
                                qProcessKeyword = True
                                ' Mirrors the previous branch: with the second region defaulted,
                                ' the first region is paired with *All.
                                If ndif = 1 Then

                                    ' First specification for this keyword.
                                    If qInterRegionIniMult = True Then

                                        ' Skip the Flag name.
                                        zTemp2 = "*INTER_REGION_TM " + zValues(0) + " *All " + zValues(2) + " " & zValues(3)

                                    Else
                                        'The Flag name is to be outputed.
                                        zTemp1 = "*INTER_REGION_TM " + zz
                                        zTemp2 = "                 " + zValues(0) + " *All " + zValues(2) + " " + zValues(3)

                                    End If
                                Else
                                    'There have been an entry for this Keyword.

                                    If zsaveMult = zz Then

                                        ' Skip the Flag name.
                                        zTemp2 = "                 " + zValues(0) + " *All " + zValues(2) + " " & zValues(3)

                                    Else
                                        'The Flag name is to be outputed.

                                        'Unless MULTNUM is to be outputed and 
                                        'the keyword for another type of region has not yet been found.
                                        If qInterRegionIniMult And zMult = "MULTNUM" Then
                                            zTemp1 = "*INTER_REGION_TM "
                                            zTemp2 = zValues(0) + " *All " + zValues(2) + " " + zValues(3)
                                        Else
                                            zTemp1 = "*INTER_REGION_TM " + zz
                                            zTemp2 = "                 " + zValues(0) + " *All " + zValues(2) + " " & zValues(3)
                                        End If
                                    End If
                                End If
                            Else
                                ' An known specific region.

                                If zValues(0) <> zValues(1) Then

                                    If ndif = 1 Then

                                        ' First specification for this keyword.
                                        If qInterRegionIniMult = True Then
                                            ' Skip the Flag name.
                                            zTemp2 = "*INTER_REGION_TM " + zValues(0) + " " + zValues(1) + " " + zValues(2) + " " & zValues(3)
                                        Else
                                            zTemp1 = "*INTER_REGION_TM " + zz
                                            zTemp2 = "                 " + zValues(0) + " " + zValues(1) + " " + zValues(2) + " " & zValues(3)
                                        End If
                                    Else
                                        'There have been an entry for this Keyword.

                                        If zsaveMult = zz Then

                                            ' Skip the Flag name.
                                            zTemp2 = "                 " + zValues(0) + " " + zValues(1) + " " + zValues(2) + " " & zValues(3)
                                        Else
                                            'The Flag name is to be outputed.

                                            'Unless MULTNUM is to be outputed and 
                                            'the keyword for another type of region has not yet been found.
                                            If qInterRegionIniMult And zMult = "MULTNUM" Then
                                                zTemp1 = "*INTER_REGION_TM "
                                                zTemp2 = zValues(0) + " " + zValues(1) + " " + zValues(2) + " " & zValues(3)
                                            Else
                                                zTemp1 = "*INTER_REGION_TM " + zz
                                                zTemp2 = "                 " + zValues(0) + " " + zValues(1) + " " + zValues(2) + " " & zValues(3)
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                            ' The header, if any, is appended before its data line and then
                            ' cleared, so it is buffered once per change of region type.
                            If zValues(0) <> zValues(1) Then
                                If zTemp1 <> "" Then
                                    nInterRegion = nInterRegion + 1
                                    ReDim Preserve zInterRegion(nInterRegion - 1)
                                    zInterRegion(nInterRegion - 1) = zTemp1
                                    zTemp1 = ""
                                End If
                                nInterRegion = nInterRegion + 1
                                ReDim Preserve zInterRegion(nInterRegion - 1)
                                zInterRegion(nInterRegion - 1) = zTemp2
                            End If

                            Call FlagLineAsTransLated(i, nTrans, qProcessed)
                            ' This line's region name is remembered for the next comparison, even
                            ' when the record was skipped for equal regions.
                            zsaveMult = zz

                        End If
                    End If
                End If
            Next i

            ' Buffered records are flushed only in EDIT, to the grid key and output arrays, or in
            ' SCHEDULE, to the run arrays. In any other section they stay in zInterRegion, with
            ' nInterRegion as their count.
            If zSection = "EDIT" Or zSection = "SCHEDULE" Then
                If nInterRegion > 0 Then
                    For ii = 1 To nInterRegion
                        If zSection = "EDIT" Then
                            Call TransLateTokenToImex(0, 0, 0, zInterRegion(ii - 1), z0, I2, z1, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, nTransKey, qProcessed)
                        Else
                            Call TransLateTokenToImex(0, 0, 0, zInterRegion(ii - 1), z0, I2, z1, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qProcessed)
                        End If
                    Next ii
                    ' After flushing, the count is reset and the buffer is shrunk to a single
                    ' element, so the next keyword starts empty.
                    nInterRegion = 0
                    ReDim zInterRegion(nInterRegion)
                End If
            End If

            ' The closing line uses the region count plus one; for example, jz2 = 3 gives "4 *All
            ' 1.0". It goes to the grid output under this keyword's iPos and iLine, and only if at
            ' least one record had a defaulted region.
            If qInterRegionIniMult = True And qProcessKeyword = True Then
                zLine = "                 " + (jz2 + 1).ToString + " *All 1.0"
                Call TransLateTokenToImex(iPos, iLine, 0, zLine, z0, I2, z1, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, nTransKey, qProcessed)
            End If
        End If

        qOK = True
        Exit Sub
' The error is logged with the routine name, and the routine leaves with qOK still False.
MyErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeyMULTREGT", qProcessed)
        Exit Sub
        '===============================================================================================================================
    End Sub

End Module
