Imports DataImporter.Ecl2ImexGlobals

''' <summary>
''' Fills the tables that link ECLIPSE sections and keywords to IMEX sections and keywords, and the
''' warning lines written around keywords that are not translated.
''' </summary>
Module Ecl2ImexDictionary

    Public Sub InitialiseImexDictionary(ByRef qOK As Boolean)

        Dim qAdd As Boolean

        qOK = False
        On Error GoTo errHandler

        ' The seven IMEX sections in the order of IS_ImexIO_CG to IS_ImexRun_CG. Each name is the
        ' section's banner, the first line of its buffer and the key later translators complete,
        ' so all but I/O (which has no section keyword) are the IMEX section keywords.
        zImexSections_AG = New String() {"I/O CONTROL", "*GRID", "*MODEL", "*ROCKFLUID", "*INITIAL", "*NUMERICAL", "*RUN"}

        ' The IMEX section where comments, unknown keywords and warnings of each ECLIPSE section
        ' (RUNSPEC, GRID, EDIT, PROPS, REGIONS, SOLUTION, SUMMARY, SCHEDULE, OPTIMIZE) land.
        iSectionsToImex_AG = New Integer() {IS_ImexIO_CG, IS_ImexGrid_CG, IS_ImexGrid_CG, IS_ImexModel_CG, IS_ImexRockFluid_CG,
                                            IS_ImexInitial_CG, IS_ImexIO_CG, IS_ImexRun_CG, IS_ImexRun_CG}
        ReDim zSectionsToImex_AG(8)
        For i As Integer = 0 To 8
            zSectionsToImex_AG(i) = zImexSections_AG(iSectionsToImex_AG(i) - 1)
        Next i

        ' Direct translations, grouped by first letter. Columns: ECLIPSE keyword, default argument,
        ' argument position, ECLIPSE section, IMEX keyword, IMEX argument, IMEX argument position,
        ' IMEX section ("*": the keyword is only flagged as translated).
        NumEcl2Imex_G = 0
        MaxEcl2Imex_G = 100
        ReDim zECL2Imex_AG(nECL2Imex_CG - 1, MaxEcl2Imex_G - 1)
        ' API, DISGAS, GAS, OIL, POLYMER, VAPOIL and WATER: the phases and options, written as *MODEL
        ' by TransLateEclipseKeysOIL.
        addEcl2Imex("API", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)
        addEcl2Imex("DISGAS", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)
        ' END: the end of the input data in SCHEDULE, *STOP.
        addEcl2Imex("END", "", "0", "SCHEDULE", "*STOP", "", "0", zImexSections_AG(6), qAdd)
        ' FIELD: field units, *INUNIT *FIELD.
        addEcl2Imex("FIELD", "", "0", "RUNSPEC", "*INUNIT", "*FIELD", "1", zImexSections_AG(0), qAdd)
        addEcl2Imex("GAS", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)
        ' LAB: laboratory units, *INUNIT *LAB.
        addEcl2Imex("LAB", "", "0", "RUNSPEC", "*INUNIT", "*LAB", "1", zImexSections_AG(0), qAdd)
        ' METRIC: metric units, *INUNIT *SI.
        addEcl2Imex("METRIC", "", "0", "RUNSPEC", "*INUNIT", "*SI", "1", zImexSections_AG(0), qAdd)
        addEcl2Imex("OIL", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)
        addEcl2Imex("POLYMER", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)
        addEcl2Imex("VAPOIL", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)
        addEcl2Imex("WATER", "", "0", "RUNSPEC", "*", "", "0", "*", qAdd)

        ' 1-based first and last rows of each letter A to Z; 0 where there is none.
        ReDim iTransAlpha_AG(25, 1)
        For i As Integer = 1 To NumEcl2Imex_G
            Dim iLetter As Integer = Asc(zECL2Imex_AG(0, i - 1)) - 65
            If iTransAlpha_AG(iLetter, 0) = 0 Then iTransAlpha_AG(iLetter, 0) = i
            iTransAlpha_AG(iLetter, 1) = i
        Next i

        ' Keywords that have no effect in IMEX, with the reason and the ECLIPSE section.
        NumNullEcl2Imex_G = 0
        MaxNullEcl2Imex_G = 100
        ReDim zNullECL2Imex_AG(nNullEcl2Imex_CG - 1, MaxNullEcl2Imex_G - 1)
        For Each zSect As String In New String() {"RUNSPEC", "GRID", "EDIT", "PROPS", "REGIONS", "SOLUTION", "SUMMARY", "SCHEDULE", "OPTIMIZE"}
            addNullEcl2Imex(zSect, "SECTION HEADER", zSect, qAdd)
            addNullEcl2Imex("ECHO", "OUTPUT CONTROL", zSect, qAdd)
            addNullEcl2Imex("NOECHO", "OUTPUT CONTROL", zSect, qAdd)
        Next
        For Each zKey As String In New String() {"FMTIN", "FMTOUT", "UNIFIN", "UNIFOUT", "NOINSPEC", "NORSSPEC", "NSTACK", "MESSAGES", "RPTRUNSP"}
            addNullEcl2Imex(zKey, "OUTPUT CONTROL", "RUNSPEC", qAdd)
        Next
        For Each zKey As String In New String() {"INIT", "GRIDFILE", "RPTGRID", "NEWTRAN", "OLDTRAN"}
            addNullEcl2Imex(zKey, "OUTPUT CONTROL", "GRID", qAdd)
        Next
        addNullEcl2Imex("RPTPROPS", "OUTPUT CONTROL", "PROPS", qAdd)
        addNullEcl2Imex("RPTREGS", "OUTPUT CONTROL", "REGIONS", qAdd)
        addNullEcl2Imex("RPTSOL", "OUTPUT CONTROL", "SOLUTION", qAdd)
        addNullEcl2Imex("RPTRST", "OUTPUT CONTROL", "SOLUTION", qAdd)
        addNullEcl2Imex("RPTSCHED", "OUTPUT CONTROL", "SCHEDULE", qAdd)
        addNullEcl2Imex("RPTRST", "OUTPUT CONTROL", "SCHEDULE", qAdd)

        ' Warning lines: an IMEX comment block for each type, IS_ArgWarning_CG to IS_EndNoEffect_CG.
        nzWarnings_G = 0
        nWarnings_G = 0
        ReDim zWarnings_AG(9)
        ReDim iWarnings_AG(nWarnItems_CG - 1, 4)
        addWarning(IS_ArgWarning_CG, New String() {"** WARNING: an argument of the keyword above could not be translated to IMEX."}, qAdd)
        addWarning(IS_Unknown_CG, New String() {zStars_CG, "** WARNING: keyword not translated to IMEX, the original data follows as comments."}, qAdd)
        addWarning(IS_EndUnknown_CG, New String() {"** END OF KEYWORD NOT TRANSLATED", zStars_CG}, qAdd)
        addWarning(IS_NoEffect_CG, New String() {zStars_CG, "** NOTE: keyword has no effect in IMEX, the original data follows as comments."}, qAdd)
        addWarning(IS_EndNoEffect_CG, New String() {"** END OF KEYWORD WITH NO EFFECT", zStars_CG}, qAdd)

        qOK = True

exitSub:
        Exit Sub

errHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in Ecl2ImexDictionary - InitialiseImexDictionary", qAdd)
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Finds the warning record of type iWarnType and returns its 1-based first and last line in
    ''' zWarnings_AG and its line count; nWarn is 0 when there is none.
    ''' </summary>
    Public Sub getWarningLimits(ByRef iWarnType As Integer, ByRef nBeg As Integer, ByRef nEnd As Integer,
                                ByRef nWarn As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo errHandler

        nBeg = 0 : nEnd = 0 : nWarn = 0
        For i As Integer = 1 To nWarnings_G
            If iWarnings_AG(IS_WarnType_CG - 1, i - 1) = iWarnType Then
                nBeg = iWarnings_AG(IS_WarnStart_CG - 1, i - 1)
                nEnd = iWarnings_AG(IS_WarnEnd_CG - 1, i - 1)
                nWarn = iWarnings_AG(IS_WarnNumber_CG - 1, i - 1)
                Exit For
            End If
        Next i

        qOK = True

exitSub:
        Exit Sub

errHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in Ecl2ImexDictionary - getWarningLimits", qOK)
        qOK = False
        Resume exitSub
    End Sub

    Private Sub addEcl2Imex(ByVal zEclKey As String, ByVal zEclArg As String, ByVal zEclArgPos As String, ByVal zEclSect As String,
                            ByVal zImexKey As String, ByVal zImexArg As String, ByVal zImexArgPos As String, ByVal zImexSect As String,
                            ByRef qOK As Boolean)
        NumEcl2Imex_G = NumEcl2Imex_G + 1
        Call fromLibs.checkLoad2DStringArray(zECL2Imex_AG, NumEcl2Imex_G, 100, MaxEcl2Imex_G, qOK)
        Dim zRow() As String = {zEclKey, zEclArg, zEclArgPos, zEclSect, zImexKey, zImexArg, zImexArgPos, zImexSect}
        For i As Integer = 0 To nECL2Imex_CG - 1
            zECL2Imex_AG(i, NumEcl2Imex_G - 1) = zRow(i)
        Next i
    End Sub

    Private Sub addNullEcl2Imex(ByVal zKey As String, ByVal zReason As String, ByVal zSect As String, ByRef qOK As Boolean)
        NumNullEcl2Imex_G = NumNullEcl2Imex_G + 1
        Call fromLibs.checkLoad2DStringArray(zNullECL2Imex_AG, NumNullEcl2Imex_G, 100, MaxNullEcl2Imex_G, qOK)
        zNullECL2Imex_AG(IS_ECL2ImexNullEclipseKeyWord_CG - 1, NumNullEcl2Imex_G - 1) = zKey
        zNullECL2Imex_AG(IS_ECL2ImexNullEclipseReason_CG - 1, NumNullEcl2Imex_G - 1) = zReason
        zNullECL2Imex_AG(IS_ECL2ImexNullEclipseSection_CG - 1, NumNullEcl2Imex_G - 1) = zSect
    End Sub

    Private Sub addWarning(ByVal iWarnType As Integer, ByVal zLines() As String, ByRef qOK As Boolean)
        nWarnings_G = nWarnings_G + 1
        iWarnings_AG(IS_WarnType_CG - 1, nWarnings_G - 1) = iWarnType
        iWarnings_AG(IS_WarnStart_CG - 1, nWarnings_G - 1) = nzWarnings_G + 1
        For Each zLine As String In zLines
            nzWarnings_G = nzWarnings_G + 1
            zWarnings_AG(nzWarnings_G - 1) = zLine
        Next
        iWarnings_AG(IS_WarnEnd_CG - 1, nWarnings_G - 1) = nzWarnings_G
        iWarnings_AG(IS_WarnNumber_CG - 1, nWarnings_G - 1) = zLines.Length
        qOK = True
    End Sub

End Module
