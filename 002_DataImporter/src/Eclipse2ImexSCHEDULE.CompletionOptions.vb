' Translates three completion-related schedule keywords (COMPLUMP, COMPORD, COMPRP/COMPRPL) from
' the zEclipse_AG input lines into shared well tables. Each routine follows the same path:
' getEclipseKeywordLimits finds the argument line range, FlagKeywordAsTransLated marks the
' keyword, and each line is either a comment or is parsed by processEclipseArgumentLine and then
' marked with FlagLineAsTransLated. COMPLUMP appends rows to zWellLump_AG. COMPORD updates well
' properties and can clear a well's perforation records in vWellPerfData_AG. COMPRP writes a
' settings string into those same perforation records, so it must run after the records have been
' filled.
Partial Module Eclipse2ImexSCHEDULE

    ''' <summary>
    ''' Appends one zWellLump_AG row per argument line, holding the well name, four location fields
    ''' in which "*" becomes "0", and the sixth field unchanged.
    ''' </summary>
    Public Sub TransLateEclipseKeyCOMPLUMP(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTranskey As Integer, ByRef qOK As Boolean)'20140412

        qOK = False

        On Error GoTo ErrorHandler
        Dim n, iStart, iEnd, nKeyWordArguments As Integer
        Dim nK As Integer
        Dim zLine As String = ""
        Dim zParts(1) As String
        Dim nParts As Integer
        Dim zWellName As String = ""
        Dim bOK As Boolean
        Dim iI, iJ, iK, iLocalGrid As Integer

        ' iStart and iEnd are 1-based line numbers into zEclipse_AG. The keyword is flagged before
        ' its lines, even when it has no arguments.
        Call getEclipseKeywordLimits(iPos, nK, iStart, iEnd, nKeyWordArguments, bOK)

        Call FlagKeywordAsTransLated(iPos, nK, nTrans, nTranskey, bOK)

        If (nKeyWordArguments > 0) Then

            For n = iStart To iEnd
                ' zEclipse_AG is zero-based and n is 1-based, hence n - 1.
                zLine = zEclipse_AG(n - 1)

                If (checkIfCommentLine(zLine) = True) Then

                    ' Comment lines are copied out by TransLateCommentsToImex rather than parsed,
                    ' and they skip the FlagLineAsTransLated call below.
                    Call TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, bOK)

                Else

                    Call processEclipseArgumentLine(zLine, zParts, nParts, bOK)

                    If (nParts > 0) Then
                        ' nCompletion is a global counter, so rows accumulate across every
                        ' COMPLUMP keyword in the deck. ReDim Preserve can only resize the last
                        ' dimension, which is why the row index is last and the field count stays
                        ' fixed at 6.
                        nCompletion = (nCompletion + 1)
                        ReDim Preserve zWellLump_AG(6 - 1, nCompletion - 1)
                        zWellName = zParts(0)
                        zWellLump_AG((IS_WELLLUMPNAME_CG - 1), (nCompletion - 1)) = zWellName
                        If (zParts(1) = "*") Then ' Defaults to Output
                            iI = 0
                            zParts(1) = iI.ToString
                        End If
                        zWellLump_AG((IS_WELLLUMPILOC_CG - 1), (nCompletion - 1)) = zParts(1)
                        If (zParts(2) = "*") Then ' Defaults to Output
                            iJ = 0
                            zParts(2) = iJ.ToString
                        End If
                        zWellLump_AG((IS_WELLLUMPJLOC_CG - 1), (nCompletion - 1)) = zParts(2)
                        If (zParts(3) = "*") Then ' Defaults to Output
                            iK = 0
                            zParts(3) = iK.ToString
                        End If
                        zWellLump_AG((IS_WELLLUMPKULOC_CG - 1), (nCompletion - 1)) = zParts(3)
                        If (zParts(4) = "*") Then ' Defaults to Output
                            iLocalGrid = 0
                            zParts(4) = iLocalGrid.ToString
                        End If
                        zWellLump_AG((IS_WELLLUMPKLLOC_CG - 1), (nCompletion - 1)) = zParts(4)
                        zWellLump_AG((IS_WELLLUMPNUM_CG - 1), (nCompletion - 1)) = zParts(5)
                    End If ' nParts > 0
                    ' Every non-comment line is flagged, including lines that produced no parts.
                    Call FlagLineAsTransLated(n, nTrans, bOK)

                End If

            Next

        End If ' nKeyWordArguments > 0

        ' qOK becomes True only when no runtime error occurred. The handler logs the error and
        ' exits with qOK still False.
        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyCOMPLUMP", bOK)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Applies the ordering option of each listed well. When that well's column 25 reads "INPUT",
    ''' its existing perforation records are cleared.
    ''' </summary>
    Public Sub TransLateEclipseKeyCOMPORD(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTranskey As Integer, ByRef qOK As Boolean)' 20130528 

        qOK = False

        On Error GoTo ErrorHandler
        Dim iI, n, iStart, iEnd, nKeyWordArguments, nWellLink As Integer
        Dim nK, nLayerStartInput As Integer
        Dim zLine As String = ""
        Dim zParts(1) As String
        Dim nParts As Integer
        Dim zWellName As String = ""
        Dim zQuery As String = ""
        Dim qOK2 As Boolean

        Call getEclipseKeywordLimits(iPos, nK, iStart, iEnd, nKeyWordArguments, qOK2)

        Call FlagKeywordAsTransLated(iPos, nK, nTrans, nTranskey, qOK2)

        If (nKeyWordArguments > 0) Then

            For n = iStart To iEnd

                zLine = zEclipse_AG(n - 1) ' Corrected 20140525

                If (checkIfCommentLine(zLine) = True) Then

                    Call TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qOK2)

                Else

                    Call processEclipseArgumentLine(zLine, zParts, nParts, qOK2)

                    If (nParts > 0) Then

                        zWellName = zParts(0)

                        ' When only the well name is present, the ordering defaults to TRACK.
                        ' Otherwise the value is upper-cased before it is stored.
                        If (nParts > 1) Then
                            zQuery = zParts(1).ToUpper
                        Else
                            zQuery = "TRACK" ' Default
                        End If

                        ' The ordering text is stored through UpdateWellProperty under property
                        ' index 26.
                        Call UpdateWellProperty(zWellName, zQuery, 26, qOK2)

                        ' Only continue if we are changing input well layers and put in cell indexing ---

                        Call QueryWellNumber(zWellName, nWellLink)

                        ' QueryWellNumber returns a 1-based well index. Wells it cannot resolve
                        ' give 0 and are skipped.
                        If (nWellLink > 0) Then
                            If (vWellData_AG(25, (nWellLink - 1)) = "INPUT") Then

                                ' The record count in column 19 must be read before it is zeroed,
                                ' because it bounds the loop. The loop blanks columns 0 to 18 and
                                ' 21 of each record and leaves column 20, the text written by
                                ' COMPRP, untouched.
                                nLayerStartInput = (vWellData_AG(19, (nWellLink - 1)))
                                vWellData_AG(19, (nWellLink - 1)) = 0
                                For iI = 1 To nLayerStartInput
                                    vWellPerfData_AG(0, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(1, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(2, (iI - 1), (nWellLink - 1)) = ""

                                    vWellPerfData_AG(4, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(3, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(5, (iI - 1), (nWellLink - 1)) = ""

                                    vWellPerfData_AG(6, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(8, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(9, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(7, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(10, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(11, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(18, (iI - 1), (nWellLink - 1)) = ""

                                    vWellPerfData_AG(12, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(13, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(14, (iI - 1), (nWellLink - 1)) = ""

                                    vWellPerfData_AG(15, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(16, (iI - 1), (nWellLink - 1)) = ""
                                    vWellPerfData_AG(17, (iI - 1), (nWellLink - 1)) = ""

                                    vWellPerfData_AG(21, (iI - 1), (nWellLink - 1)) = ""

                                Next ' iI for input layers

                            End If

                        End If

                    End If

                    ' The line is flagged whether or not the well was found.
                    Call FlagLineAsTransLated(n, nTrans, qOK2)

                End If

            Next

        End If ' nKeyWordArguments > 0

        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyCOMPORD", qOK2)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Builds a per-perforation settings string from each COMPRP or COMPRPL line. It stores the
    ''' string in column 20 of every vWellPerfData_AG record that matches the line's well and
    ''' location filters.
    ''' </summary>
    Public Sub TransLateEclipseKeyCOMPRP(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean) ' 20140525

        qOK = False

        On Error GoTo ErrorHandler
        Dim iI, iJ, iC, iL, iM, iT As Integer
        Dim iStart, iEnd, nKeyWordArguments As Integer
        Dim n, nArgReQ, nK, nLgrInput(2), nLgrBaseLocation(2), nLgrLocation(2) As Integer

        Dim zLine As String = ""
        Dim zLine2 As String = ""
        Dim zParts(10), zArgDefaults(10), zNewParts(10) As String
        Dim nParts As Integer
        Dim zWellName As String = ""
        Dim zWellRoot As String = ""
        Dim zWellParent As String = ""
        Dim zActiveWellName As String = ""
        Dim bRoot, bOK As Boolean
        Dim nCom1, nBD1, nIP1, nCOC1, nKRSC1, nLgr, nWellPerforationRecord As Integer
        Dim nHRSC1 As Integer
        Dim INTC1 As String = ""
        Dim HRSC1, KRSC1, COC1, BD1 As Double
        Dim dBSWCON, dBSOIRW, dBSGCRIT, dBSLCON As Double

        ' COMPRPL carries an extra field in slot 1, so its remaining fields sit one slot later
        ' than in COMPRP. Any other zKey leaves the defaults empty.
        If (zKey = "COMPRP") Then
            zArgDefaults(0) = "*"
            zArgDefaults(1) = "0"
            zArgDefaults(2) = "0"
            zArgDefaults(3) = "0"
            zArgDefaults(4) = "0"
            zArgDefaults(5) = "-1"
            zArgDefaults(6) = "0"
            zArgDefaults(7) = "0"
            zArgDefaults(8) = "0"
            zArgDefaults(9) = "0"
        ElseIf (zKey = "COMPRPL") Then
            zArgDefaults(0) = "*"
            zArgDefaults(1) = "*"
            zArgDefaults(2) = "0"
            zArgDefaults(3) = "0"
            zArgDefaults(4) = "0"
            zArgDefaults(5) = "0"
            zArgDefaults(6) = "-1"
            zArgDefaults(7) = "0"
            zArgDefaults(8) = "0"
            zArgDefaults(9) = "0"
            zArgDefaults(10) = "0"
        End If

        ' qCOMPRP is set as soon as the keyword is seen, even if it has no argument lines.
        qCOMPRP = True
        zLine2 = ""

        Call getEclipseKeywordLimits(iPos, nK, iStart, iEnd, nKeyWordArguments, bOK)

        Call FlagKeywordAsTransLated(iPos, nK, nTrans, nTransKey, bOK)

        If (nKeyWordArguments > 0) Then

            For n = iStart To iEnd

                zLine = zEclipse_AG(n - 1)

                If (checkIfCommentLine(zLine) = True) Then

                    Call TransLateCommentsToImex(qComments, n + 1, n, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, bOK)

                Else

                    Call processEclipseArgumentLine(zLine, zParts, nParts, bOK)

                    If (nParts > 0) Then
                        ' upDateArguments merges the parsed parts with zArgDefaults into
                        ' zNewParts, using an eleven-argument requirement for both keywords.
                        nArgReQ = 11
                        Call upDateArguments(zParts, nParts, zArgDefaults, nArgReQ, zNewParts, bOK)
                        zWellName = zNewParts(0)

                        ' getNameRoot reduces the name to zWellRoot and reports through bRoot
                        ' whether the name given was itself a root. Matching below compares each
                        ' well's parent with this root.
                        Call getNameRoot(zWellName, zWellRoot, nLgr, bRoot)

                        If (zKey = "COMPRP") Then
                            ' These assignments rely on implicit string-to-Integer conversion. iT
                            ' filters on column 0, iJ filters on column 1, and iM..iL is the range
                            ' tested against column 2.
                            iT = zNewParts(1)
                            iJ = zNewParts(2)
                            iM = zNewParts(3)
                            iL = zNewParts(4)
                        ElseIf (zKey = "COMPRPL") Then
                            iT = zNewParts(2)
                            iJ = zNewParts(3)
                            iM = zNewParts(4)
                            iL = zNewParts(5)
                        End If

                        ' An upper limit of 0 means no limit. For example, "W1 0 0 0 0" becomes iM
                        ' 0 and iL 999, so every record of every matching well passes the filters.
                        If (iL = 0) Then
                            iM = 0
                            iL = 999
                        End If

                        ' Scans all wells for those whose parent equals the root. For a non-root
                        ' name, the loop stops after the first match (see Exit For below), while a
                        ' root name reaches every well that shares it.
                        For iC = 1 To nWellNames_G
                            Call getWellNames(iC, bRoot, nLgr, zWellName, zWellParent, bOK)
                            If (zWellParent = zWellRoot) Then

                                zActiveWellName = getActiveWellName(iC)

                                ' Column 19 holds the number of perforation records for the well,
                                ' which COMPORD may have reset to 0.
                                nWellPerforationRecord = vWellData_AG(19, (iC - 1))

                                For iI = 1 To nWellPerforationRecord

                                    If (zKey = "COMPRP") Then
                                        nCom1 = Val(vWellPerfData_AG(0, (iI - 1), (iC - 1)))
                                        nBD1 = Val(vWellPerfData_AG(1, (iI - 1), (iC - 1)))
                                        nIP1 = Val(vWellPerfData_AG(2, (iI - 1), (iC - 1)))
                                    ElseIf (zKey = "COMPRPL") Then
                                        nCom1 = Val(vWellPerfData_AG(0, (iI - 1), (iC - 1)))
                                        nBD1 = Val(vWellPerfData_AG(1, (iI - 1), (iC - 1)))
                                        nIP1 = Val(vWellPerfData_AG(2, (iI - 1), (iC - 1)))
                                        ' COMPRPL also reads columns 15 to 17 for the location
                                        ' conversion. These are assigned directly, so a blank cell
                                        ' would raise a conversion error and end the routine
                                        ' through the handler.
                                        nCOC1 = vWellPerfData_AG(15, (iI - 1), (iC - 1))
                                        nKRSC1 = vWellPerfData_AG(16, (iI - 1), (iC - 1))
                                        nHRSC1 = vWellPerfData_AG(17, (iI - 1), (iC - 1))
                                    End If

                                    ' A value of 0 in iT or iJ acts as a wildcard. The column 2
                                    ' value must fall inclusively inside iM..iL.
                                    If (iT = 0 Or iT = nCom1) Then
                                        If (iJ = 0 Or iJ = nBD1) Then
                                            If (nIP1 >= iM And nIP1 <= iL) Then

                                                If (zKey = "COMPRP") Then
                                                    ' Produces the record's own three numbers, for
                                                    ' example columns 3, 4 and 7 give "3 4 7".
                                                    zLine2 = Val(CStr(nCom1)) & " " & Val(CStr(nBD1)) & " " & Val(CStr(nIP1))
                                                ElseIf (zKey = "COMPRPL") Then
                                                    ' TransLateEclipseLGRLocation converts the record's
                                                    ' columns 15 to 17, relative to the zNewParts(1)
                                                    ' field, into a base and a local location. These are
                                                    ' written as "a b c / d e f".
                                                    nLgrInput(0) = Val(nCOC1)
                                                    nLgrInput(1) = Val(nKRSC1)
                                                    nLgrInput(2) = Val(nHRSC1)
                                                    Call TransLateEclipseLGRLocation(zNewParts(1), nLgrInput, nLgrBaseLocation, nLgrLocation)
                                                    zLine2 = nLgrBaseLocation(0).ToString & " " & nLgrBaseLocation(1).ToString & " " & nLgrBaseLocation(2).ToString & " / " & nLgrLocation(0).ToString & " " & nLgrLocation(1).ToString & " " & nLgrLocation(2).ToString
                                                End If

                                                If (zKey = "COMPRP") Then
                                                    INTC1 = zNewParts(5)
                                                    HRSC1 = Val(zNewParts(6))
                                                    KRSC1 = Val(zNewParts(7))
                                                    COC1 = Val(zNewParts(8))
                                                    BD1 = Val(zNewParts(9))
                                                ElseIf (zKey = "COMPRPL") Then
                                                    INTC1 = zNewParts(6)
                                                    HRSC1 = Val(zNewParts(7))
                                                    KRSC1 = Val(zNewParts(8))
                                                    COC1 = Val(zNewParts(9))
                                                    BD1 = Val(zNewParts(10))
                                                End If

                                                ' Only positive values are appended, so default
                                                ' zeros add nothing. INTC1 is compared numerically
                                                ' but written as the original text.
                                                If (Val(INTC1) > 0) Then zLine2 = zLine2 & " " & "*SETN " & INTC1

                                                If (HRSC1 > 0) Then
                                                    dBSWCON = HRSC1
                                                    zLine2 = zLine2 & " " & "*BSWCON " & HRSC1.ToString
                                                End If

                                                ' KRSC1 and BD1 are written as complements, while
                                                ' HRSC1 and COC1 are written as given. For example,
                                                ' KRSC1 0.2 gives *BSOIRW 0.8 and BD1 0.15 gives
                                                ' *BSLCON 0.85.
                                                If (KRSC1 > 0) Then
                                                    dBSOIRW = 1 - KRSC1
                                                    zLine2 = zLine2 & " " & "*BSOIRW " & dBSOIRW.ToString
                                                End If

                                                If (COC1 > 0) Then
                                                    dBSGCRIT = COC1
                                                    zLine2 = zLine2 & " " & "*BSGCRIT " & dBSGCRIT.ToString
                                                End If

                                                If (BD1 > 0) Then
                                                    dBSLCON = 1.0# - BD1
                                                    zLine2 = zLine2 & " " & "*BSLCON " & dBSLCON.ToString
                                                End If

                                                ' zLine2 is rebuilt for each matching record, so a
                                                ' later line that matches the same record replaces
                                                ' the earlier text.
                                                vWellPerfData_AG(20, (iI - 1), (iC - 1)) = zLine2

                                            End If

                                        End If

                                    End If

                                Next ' Each well record

                                If (bRoot = False) Then
                                    Exit For
                                End If

                            End If

                        Next

                    End If

                    ' Non-comment lines are flagged after all matching wells have been updated.
                    Call FlagLineAsTransLated(n, nTrans, bOK)

                End If

            Next

        End If

        ' qOK signals only that no runtime error occurred, because the bOK results of the called
        ' routines are not checked.
        qOK = True
ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyCOMPRP", bOK)
        Resume ExitHere

    End Sub

End Module
