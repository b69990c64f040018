' Registers the keywords that begin with C in a shared keyword dictionary, one entry per keyword
' and section pairing. Each entry carries a keyword, a section name and a version tag. The entries
' are passed one by one to addToDictionary, together with zDictionary_AG, the running count
' NumKeyWords_G, the flag qBlank and a trailing integer. The count is read into row 2 of iAlpha_AG
' twice: once right after the first entry and once after the last, so that row brackets the C
' block within the dictionary. Any runtime error stops the remaining registrations and leaves the
' caller's flag at False.
Partial Module EclipseDictionary
    Private Sub addEclipseKeywords_C(ByRef qOK As Boolean)
        ' Scratch values reused for every entry. Each block overwrites all three before its call,
        ' so an entry never picks up a value from the block above it.
        Dim zKeyWord As String = ""
        Dim zSection As String = ""
        Dim zVersion As String = ""
        ' Starts False and is passed to every addToDictionary call. Whatever it holds after the
        ' last call becomes the routine's result in qOK.
        Dim qBlank As Boolean = False

        ' Set to False before error handling is armed. An early exit through PROC_ERR therefore
        ' reports failure without any extra code.
        qOK = False

        ' From here on, any runtime error jumps to PROC_ERR. That skips all remaining
        ' registrations and the closing iAlpha_AG assignment.
        On Error GoTo PROC_ERR

        '   C

        zKeyWord = "CALTRAC"
        ' Every block follows the same pattern: keyword, then one of the section names (RUNSPEC,
        ' GRID, EDIT, PROPS, REGIONS, SOLUTION, SUMMARY, SCHEDULE), then a version tag of E100,
        ' E200 or E300.
        zSection = "SCHEDULE"
        zVersion = "E200"
        ' First C entry. All blocks pass the same dictionary, counter and flag. Only the trailing
        ' integer varies, and it is 1 everywhere except COALADS, COMPVD and COORD.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)
        ' Records NumKeyWords_G immediately after the first C entry, making it the lower bound of
        ' this block in row 2 of iAlpha_AG. If a keyword is ever registered ahead of CALTRAC, this
        ' assignment must move so it still follows the first call.
        iAlpha_AG(2, 0) = NumKeyWords_G

        zKeyWord = "CALVAL"
        zSection = "PROPS"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CAPI"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CARFIN"
        zSection = "GRID"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CART"
        zSection = "RUNSPEC"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CCPT"
        zSection = "SUMMARY"
        zVersion = "E200"
        ' These summary entries are registered in the order written (CCPT, CCIT, CCFR), not
        ' alphabetically. The dictionary receives them in exactly the call order shown.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CCIT"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CCFR"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CECON"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CECONT"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CFLLIMIT"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGFR"
        zSection = "SUMMARY"
        zVersion = "E100"
        ' The CGFR family follows a pattern used throughout this block. A base name is followed by
        ' F and S suffixed variants at E100, while the U variant (CGFRU) is tagged E200.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGFRF"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGFRS"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGFRU"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGPT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGPTF"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGPTS"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGIT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGPP"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGPI"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CGOR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CHANDIMS"
        zSection = "SCHEDULE"
        zVersion = "E300"
        ' One of several entries tagged E300 and placed in SCHEDULE. The version tag is passed as
        ' text, so any value other than the three used here would reach addToDictionary unchanged.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CIRCLE"
        zSection = "GRID"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CLFR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CLPT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CNAMES"
        zSection = "PROPS"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CNPT"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CNIT"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CNFR"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CO2SOL"
        zSection = "RUNSPEC"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COAL"
        zSection = "RUNSPEC"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COALADS"
        zSection = "PROPS"
        zVersion = "E200"
        ' Passes 2 as the trailing argument instead of 1, one of only two entries in this block to
        ' do so. A change to this value should be checked against how addToDictionary uses it.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 2)

        zKeyWord = "COALPP"
        zSection = "PROPS"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COARSEN"
        zSection = "GRID"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COGR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COFR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COFRF"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COFRS"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLLAPSE"
        zSection = "GRID"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "RUNSPEC"
        zVersion = "E100"
        ' COLUMNS is registered once for each of eight sections, RUNSPEC through SCHEDULE. Each
        ' pairing gets its own call, and they sit consecutively. Removing one call drops only that
        ' section's entry.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "GRID"
        zVersion = "E100"
        ' Same keyword and version as the previous block; only the section differs.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "EDIT"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "PROPS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "REGIONS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "SOLUTION"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COLUMNS"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPAGH"
        zSection = "SCHEDULE"
        zVersion = "E300"
        ' The COMP group starts here and runs through COMPVEL, mostly in SCHEDULE, with one PROPS
        ' and one RUNSPEC entry among them.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPAGHL"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPDAT"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPDATL"
        zSection = "SCHEDULE"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPDATM"
        zSection = "SCHEDULE"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPFLSH"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPIMB"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPINJK"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPKRI"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPKRIL"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPLMPL"
        zSection = "SCHEDULE"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPLUMP"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPMBIL"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPMOBI"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPOFF"
        zSection = "SCHEDULE"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPORD"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPRP"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPRPL"
        zSection = "SCHEDULE"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPS"
        zSection = "RUNSPEC"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPSEGL"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPSEGS"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPVD"
        zSection = "PROPS"
        zVersion = "E300"
        ' The second entry with a trailing argument of 2; the rest of the COMP group uses 1.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 2)

        zKeyWord = "COMPVE"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COMPVEL"
        zSection = "SCHEDULE"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CONDFLTS"
        zSection = "GRID"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COORD"
        zSection = "GRID"
        zVersion = "E100"
        ' Passes 1002, the largest trailing value in this block and the only one above 2. It is
        ' kept exactly as written here.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1002)

        zKeyWord = "COORDSYS"
        zSection = "GRID"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPY"
        zSection = "GRID"
        zVersion = "E100"
        ' COPY is registered for six sections, GRID through SCHEDULE. Unlike COLUMNS, it has no
        ' RUNSPEC or SUMMARY entry.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPY"
        zSection = "EDIT"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPY"
        zSection = "PROPS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPY"
        zSection = "REGIONS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPY"
        zSection = "SOLUTION"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPY"
        zSection = "SCHEDULE"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYBOX"
        zSection = "GRID"
        zVersion = "E100"
        ' COPYBOX covers only GRID, PROPS and REGIONS, so it has three entries.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYBOX"
        zSection = "PROPS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYBOX"
        zSection = "REGIONS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYREG"
        zSection = "GRID"
        zVersion = "E100"
        ' COPYREG has five entries, GRID through SOLUTION, with no SCHEDULE entry, unlike COPY.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYREG"
        zSection = "EDIT"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYREG"
        zSection = "PROPS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYREG"
        zSection = "REGIONS"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPYREG"
        zSection = "SOLUTION"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        ' The COIT, COPP, COPI and COPT summary entries come after the COPY family in call order,
        ' even though they sort before it alphabetically.
        zKeyWord = "COIT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPP"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPI"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPTF"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "COPTS"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        ' Like CGFRU, COFRU carries the E200 tag while its F and S siblings above carry E100.
        zKeyWord = "COFRU"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CPR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CREF"
        zSection = "PROPS"
        zVersion = "E300"
        ' CREF is the only entry in the CR range placed in PROPS; CRITPERM below goes to GRID.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CRITPERM"
        zSection = "GRID"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CSPR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CSPT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CSIT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CTFR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CTPT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CTIT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        ' The three SUR-suffixed entries are all tagged E200, while their base names CTFR, CTPT
        ' and CTIT just above are E100.
        zKeyWord = "CTFRSUR"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CTPTSUR"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CTITSUR"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CVCRIT"
        zSection = "SCHEDULE"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CVTYPE"
        zSection = "PROPS"
        zVersion = "E300"
        ' CVTYPE and CVTYPES are separate keywords with separate calls, both PROPS and E300.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CVTYPES"
        zSection = "PROPS"
        zVersion = "E300"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWFR"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWPT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWIT"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWPP"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWPI"
        zSection = "SUMMARY"
        zVersion = "E100"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWCT"
        zSection = "SUMMARY"
        zVersion = "E100"
        ' The CW summary entries mirror the CG and CO families: rates, totals, pressures, then the
        ' U variant tagged E200.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWFRU"
        zSection = "SUMMARY"
        zVersion = "E200"
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        zKeyWord = "CWGR"
        zSection = "SUMMARY"
        zVersion = "E100"
        ' Last C entry. A new C keyword must be registered at or before this block so that it
        ' falls inside the bounds recorded in iAlpha_AG.
        Call addToDictionary(zKeyWord, zSection, zVersion, zDictionary_AG, NumKeyWords_G, qBlank, 1)

        ' Records the count after the final C entry as the upper bound of the block. For example,
        ' if the count read on the first bound line were 40 and each later call added one entry,
        ' this line would store 158 for the 118 calls that follow CALTRAC. An error anywhere above
        ' skips this line, leaving the previous value in place.
        iAlpha_AG(2, 1) = NumKeyWords_G

        ' Reached only when every call finished without raising an error. The result then depends
        ' entirely on what the calls left in qBlank.
        qOK = qBlank

' Shared exit for both the normal path and the error path.
PROC_EXIT:
        Exit Sub

' Error handler. It does not log or rethrow; qOK keeps the False set at the start.
PROC_ERR:
        ' Clears the pending error and leaves through PROC_EXIT. The caller sees only the False
        ' flag, and any dictionary entries added before the failure remain.
        Resume PROC_EXIT

    End Sub

End Module
