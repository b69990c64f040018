' Fills the shared keyword dictionary with the keywords that begin with E, making one
' addToDictionary call for each keyword and section pair. Each call tags the entry with a program
' string and a record limit. Entries go into zDictionary_AG, with NumKeyWords_G as the running
' count; both are held outside this sub and are passed by the same names on every call. Row 4 of
' iAlpha_AG captures NumKeyWords_G after the first entry and again after the last, so two counter
' values enclose the E block for other code to read. Success is reported through qOK, which stays
' False if any step raises an error.
Partial Module EclipseDictionary

    ''' <summary>
    ''' Reports to the caller only through qOK; every other effect lands on zDictionary_AG,
    ''' NumKeyWords_G and iAlpha_AG. There are 109 addToDictionary calls in alphabetical keyword
    ''' order, and a keyword is repeated once for each section it is registered under. A new E
    ''' keyword must be added between the two iAlpha_AG writes, or the recorded counter values will
    ''' not enclose it.
    ''' </summary>
    Private Sub addEclipseKeywords_E(ByRef qOK As Boolean)
        'Purpose: Add the E keywords to the dictionary 
        'Created: 09/02/2020
        Dim zKeyWord As String
        ' zKeyWord, zSection and zProgram are scratch values that are reassigned in full before
        ' every call, so no entry inherits a field from the entry before it.
        Dim zSection As String
        Dim zProgram As String
        ' Status flag passed to every addToDictionary call; each call may overwrite it, so only
        ' the value left by the last call reaches qOK.
        Dim ok As Boolean
        ' Record limit passed as the last argument for the keywords that don't use the literal 1.
        ' It is set right before each such call and otherwise keeps its old value.
        Dim iMaxRecords As Integer
        ' Cleared first, so an error raised anywhere below jumps to gotError, skips the final
        ' assignment, and leaves the caller seeing failure.
        qOK = False
        ' Unstructured handler: any runtime error in the calls or array writes goes to gotError,
        ' which resumes at exitSub without re-raising. The error itself is swallowed and only qOK
        ' signals it.
        On Error GoTo gotError

        'All 100
        zKeyWord = "E100NOSI"
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)
        ' Stores the counter right after the first E entry, in column 0 of row 4. Worked example:
        ' if each call adds one entry and NumKeyWords_G is 300 on entry, this stores 301, and
        ' after the remaining 108 calls column 1 gets 409. An E keyword added above this point
        ' would fall outside the bracket.
        iAlpha_AG(4, 0) = NumKeyWords_G

        ' A keyword valid in several sections gets one call per section, with the same keyword and
        ' program. ECHO appears under all eight section strings used in this sub, from RUNSPEC
        ' through SCHEDULE.
        zKeyWord = "ECHO"
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "SUMMARY"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ECHO"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' EDIT is both a keyword and a section string here; the two arguments are independent, so
        ' the EDIT/EDIT pair is simply one more entry.
        zKeyWord = "EDIT"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EDITNNC"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EDITNNCR"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EHYSTR"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EHYSTRR"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ELAPSED"
        zSection = "SUMMARY"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' END follows the same eight-section pattern as ECHO; dropping one of these calls removes
        ' only that keyword and section pair.
        zKeyWord = "END"
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "SUMMARY"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "END"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDACTIO"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' ENDBOX is registered for six sections, leaving out RUNSPEC and SUMMARY, unlike ECHO and
        ' END.
        zKeyWord = "ENDBOX"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDBOX"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDBOX"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDBOX"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDBOX"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDBOX"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' ENDFIN is the only keyword in this sub tagged with program E200; its six sections match
        ' those of ENDBOX.
        zKeyWord = "ENDFIN"
        zSection = "GRID"
        zProgram = "E200"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDFIN"
        zSection = "EDIT"
        zProgram = "E200"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDFIN"
        zSection = "PROPS"
        zProgram = "E200"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDFIN"
        zSection = "REGIONS"
        zProgram = "E200"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDFIN"
        zSection = "SOLUTION"
        zProgram = "E200"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDFIN"
        zSection = "SCHEDULE"
        zProgram = "E200"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        '300 only
        zKeyWord = "ENDINC"
        ' ENDINC covers all eight sections, with program E300 on each.
        zSection = "RUNSPEC"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "GRID"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "EDIT"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "PROPS"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "REGIONS"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "SOLUTION"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "SUMMARY"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDINC"
        zSection = "SCHEDULE"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDNUM"
        zSection = "REGIONS"
        zProgram = "E100"
        ' ENDNUM, EOSNUM and EQLNUM, all in REGIONS, are the only entries given a limit of 1000
        ' through iMaxRecords.
        iMaxRecords = 1000
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENDSCALE"
        zSection = "RUNSPEC"
        zProgram = "E100"
        ' The literal 1 is passed again from here, so the 1000 still held in iMaxRecords has no
        ' effect. If you switch a call to pass iMaxRecords, set it first, or it will carry the
        ' previous entry's limit.
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "SUMMARY"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENDSKIP"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "ENKRVD"
        zSection = "PROPS"
        zProgram = "E100"
        ' The keywords from ENKRVD to ENSPCVD, all in PROPS, each get a limit of 2. The limit is
        ' reassigned before every call even though the value doesn't change, so each block still
        ' passes the right limit when entries are moved or deleted.
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENKRVDX"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        ' Keyword strings may end in a hyphen: ENKRVDX and ENKRVDX- are separate entries, as are
        ' the Y and Z pairs and the matching ENPTVD variants below.
        zKeyWord = "ENKRVDX-"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENKRVDY"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENKRVDY-"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENKRVDZ"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENKRVDZ-"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPCVD"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        '300 only
        zKeyWord = "ENPCVT"
        ' ENPCVT breaks the run of E100 entries with program E300, while keeping the same PROPS
        ' section and limit of 2.
        zSection = "PROPS"
        zProgram = "E300"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVD"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVDX"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVDX-"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVDY"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVDY-"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVDZ"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENPTVDZ-"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        '300 only
        zKeyWord = "ENPTVT"
        zSection = "PROPS"
        zProgram = "E300"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        zKeyWord = "ENSPCVD"
        zSection = "PROPS"
        zProgram = "E100"
        iMaxRecords = 2
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        '300 only - for number of equation of states
        zKeyWord = "EOS"
        ' EOS and EOSS are each registered under two sections, RUNSPEC and PROPS, both with
        ' program E300 and limit 1.
        zSection = "RUNSPEC"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EOS"
        zSection = "PROPS"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EOSS"
        zSection = "RUNSPEC"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EOSS"
        zSection = "PROPS"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)
        'The keyword EOSS is for n-parameter acentric factor - flash purposes. The difference
        'between EOS and EOSS is in the array values. Both keywords should work for both
        'flash and non-flash cases. Hence model no. 7 can be used when either
        '(i) EOS keyword is used and acentric parameter is read into model no. 7
        '(ii) EOSS keyword is used and acentric parameter is read into model no. 8
        'On the other hand, model no. 8 can be used only when EOSS keyword is used and 
        ' acentric parameter is read into array no. 8. It cannot be used with EOS keyword.

        zKeyWord = "EOSNUM"
        ' EOSNUM gets the 1000 limit, like ENDNUM above and EQLNUM below.
        zSection = "REGIONS"
        zProgram = "E300"
        iMaxRecords = 1000
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        ' Literal 1 again, so the 1000 left in iMaxRecords by EOSNUM is not passed on.
        zKeyWord = "EPSDBGS"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EPSDEBUG"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' EQLDIMS sits in RUNSPEC while its neighbours EQLDKVCR and EQLDREAC are E300 PROPS
        ' entries. Keyword order, not section, sets the sequence of calls.
        zKeyWord = "EQLDIMS"
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQLDKVCR"
        zSection = "PROPS"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQLDREAC"
        zSection = "PROPS"
        zProgram = "E300"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQLNUM"
        zSection = "REGIONS"
        zProgram = "E100"
        iMaxRecords = 1000
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, iMaxRecords)

        'to go in runspec
        zKeyWord = "EQLOPTS"
        ' EQLOPTS is placed between EQLNUM and EQLZCORN, which keeps the list in alphabetical
        ' order.
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQLZCORN"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' EQUALREG is registered for five sections, GRID through SOLUTION. EQUALS below adds
        ' SCHEDULE, for six.
        zKeyWord = "EQUALREG"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALREG"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALREG"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALREG"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALREG"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALS"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALS"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALS"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALS"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALS"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EQUALS"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' EQUIL, EXCEL, EXTFIN and EXTHOST are single-section entries with limit 1.
        zKeyWord = "EQUIL"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXCEL"
        zSection = "SUMMARY"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTFIN"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTHOST"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' EXTRAPMS takes all eight sections and is the last keyword here registered under more
        ' than one.
        zKeyWord = "EXTRAPMS"
        zSection = "RUNSPEC"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "EDIT"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "PROPS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "REGIONS"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "SOLUTION"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "SUMMARY"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        zKeyWord = "EXTRAPMS"
        zSection = "SCHEDULE"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' EXTREPGL is the final entry, so its ok result is the one passed back through qOK, and
        ' the counter after it is the value stored at iAlpha_AG(4, 1).
        zKeyWord = "EXTREPGL"
        zSection = "GRID"
        zProgram = "E100"
        Call addToDictionary(zKeyWord, zSection, zProgram, zDictionary_AG, NumKeyWords_G, ok, 1)

        ' Closes the bracket for row 4: column 1 holds the counter after the last E entry. An E
        ' keyword appended below this point would fall outside the recorded range.
        iAlpha_AG(4, 1) = NumKeyWords_G
        ' Reached only when no error occurred. qOK then takes ok as left by the EXTREPGL call, not
        ' a combined result of all 109 calls.
        qOK = ok

' Shared exit for both the normal path and the error path.
exitSub:
        Exit Sub
gotError:
        ' Resume clears the pending error and continues at exitSub. qOK keeps the False set at the
        ' start, and iAlpha_AG(4, 1) keeps whatever it held before this sub ran.
        Resume exitSub

    End Sub

End Module
