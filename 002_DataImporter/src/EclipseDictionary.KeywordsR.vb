' Registers a fixed list of keyword entries, each made of a mnemonic, a section name, a type code
' and an item count, by calling addToDictionary once per entry against the shared zDictionary_AG
' table and NumKeyWords_G counter. The one routine here reuses four locals and fills all of them
' before each call, so entries are handed over in exactly the order of the calls. NumKeyWords_G is
' copied into iAlpha_AG(17, 0) right after the first entry and into iAlpha_AG(17, 1) after the
' last, so those two cells hold the counter's value at both ends of the list. A runtime error ends
' the routine early through its On Error handler, and the caller learns the outcome only through
' the ByRef flag qOK.
Partial Module EclipseDictionary

    ''' <summary>
    ''' Appends this routine's keyword entries and reports the result through qOK, which the caller
    ''' passes ByRef and reads afterwards. qOK ends True only when every statement runs without a
    ''' runtime error and pOK is True once the final call returns. It reads and changes
    ''' zDictionary_AG, NumKeyWords_G and iAlpha_AG, none of which is declared here, so calling it a
    ''' second time runs every addToDictionary call again against the same shared state.
    ''' </summary>
    Private Sub addEclipseKeywords_R(ByRef qOK As Boolean)

        ' pOK is the flag handed to every addToDictionary call, and it is read only once, at the
        ' end, when it is copied into qOK. Because it starts at False, qOK also ends False if no
        ' call ever sets it.
        Dim pOK As Boolean = False
        ' This runs before the error handler is armed and before any call, so an error on the very
        ' first addToDictionary still leaves the caller's flag False rather than whatever value it
        ' came in with.
        qOK = False    'Assume it fails first

        ' From here on, any runtime error jumps to L1, including one raised inside addToDictionary
        ' and not handled there. Entries already added stay in zDictionary_AG because nothing here
        ' removes them, while the iAlpha_AG(17, 1) assignment and the qOK = pOK copy are both
        ' skipped.
        On Error GoTo L1

        ' The four locals below are shared by every entry. Each block assigns all four before its
        ' call, so nothing carries over from the previous keyword. A new block that left out one
        ' assignment would silently reuse the previous entry's section, type or item count.
        Dim mMNEM As String
        Dim mSECTION As String
        Dim mTYPE As String
        Dim mNUM_ITEMS As Integer

        ' RADFIN has to stay the first call. The iAlpha_AG(17, 0) assignment comes straight after
        ' it, so moving any other entry above this point changes what that cell records.
        mMNEM = "RADFIN"
        mSECTION = "GRID"
        ' Across this routine mTYPE is always one of three strings, E100, E200 or E300. mSECTION
        ' is always one of GRID, RUNSPEC, SUMMARY, SCHEDULE, PROPS, SOLUTION, EDIT, REGIONS or
        ' OPTIMIZE. Neither value is checked here before the call.
        mTYPE = "E200"
        mNUM_ITEMS = 1
        ' The arguments go in the order mnemonic, section, type, dictionary, counter, flag, item
        ' count. Every call in this routine passes the same zDictionary_AG, NumKeyWords_G and pOK,
        ' so only the first three arguments and the last one change from entry to entry.
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' This assignment runs after exactly one call, so the cell holds NumKeyWords_G as
        ' addToDictionary left it after RADFIN, not the value the counter had when this routine
        ' started.
        iAlpha_AG(17, 0) = NumKeyWords_G    'Add the number of keywords in the first section

        'This keyword is placed before PERMYEAR in later ECLIPSE versions
        mMNEM = "RADFIN4"
        mSECTION = "GRID"
        mTYPE = "E200"
        mNUM_ITEMS = 1

        ' RADFIN4 copies RADFIN's section, type and count, and only the mnemonic differs. Unlike
        ' RADFIN, it is added after the iAlpha_AG(17, 0) assignment.
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' Every entry from RADIAL onward is added between the two iAlpha_AG(17, ...) assignments.
        ' Adding, removing or moving these calls may therefore shift the value later stored in
        ' iAlpha_AG(17, 1), while iAlpha_AG(17, 0) stays tied to RADFIN alone.
        mMNEM = "RADIAL"
        mSECTION = "RUNSPEC"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The colon-joined form sets the same four locals on one line and behaves exactly like the
        ' four-line blocks. Either form must still assign all four values before the call.
        mMNEM = "RCGC" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RCMASTS" : mSECTION = "SCHEDULE" : mTYPE = "E200" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The REAC entries, REACACT through REACTRAC, all use type E300 and count 1. All of them
        ' are PROPS except REACCRIT, which is registered under SCHEDULE, and REACTION, which is
        ' registered under RUNSPEC.
        mMNEM = "REACACT"
        mSECTION = "PROPS"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACCORD" : mSECTION = "PROPS" : mTYPE = "E300" : mNUM_ITEMS = 1            'Note added to 2009.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACCRIT" : mSECTION = "SCHEDULE" : mTYPE = "E300" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACENTH"
        mSECTION = "PROPS"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACPHA" : mSECTION = "PROPS" : mTYPE = "E300" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACPORD" : mSECTION = "PROPS" : mTYPE = "E300" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACRATE"
        mSECTION = "PROPS"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACTION"
        mSECTION = "RUNSPEC"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REACTRAC" : mSECTION = "PROPS" : mTYPE = "E300" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The calls are not in strict alphabetical order. RCSC, RCFT, RCIP and RCAD follow
        ' REACTRAC, while RCGC and RCMASTS come before REACACT. Entries are added in call order,
        ' so check the neighbouring calls instead of assuming a sorted position when inserting a
        ' new one.
        mMNEM = "RCSC"
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RCFT"
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RCIP"
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RCAD"
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "READDATA"
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RECOVERY is added twice, first under SOLUTION and then under SCHEDULE, with the same
        ' type and count. Each mnemonic-and-section pair is its own call, so deleting one block
        ' drops only that section's entry and keeps the other.
        mMNEM = "RECOVERY"  'Note added to 2009.1
        mSECTION = "SOLUTION"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RECOVERY"  'Note added to 2009.1
        mSECTION = "SCHEDULE"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' REFINE is added six times with type E200 and count 1, once each for GRID, EDIT, PROPS,
        ' REGIONS, SOLUTION and SCHEDULE. A change to its type or count has to be made in all six
        ' blocks to keep them matching.
        mMNEM = "REFINE"
        mSECTION = "GRID"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REFINE"
        mSECTION = "EDIT"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REFINE"
        mSECTION = "PROPS"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REFINE"
        mSECTION = "REGIONS"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REFINE"
        mSECTION = "SOLUTION"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REFINE"
        mSECTION = "SCHEDULE"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "REGDIMS"
        mSECTION = "RUNSPEC"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' REGIONS is a mnemonic registered under a section of the same name, as RUNSPEC is further
        ' down. The section string is always passed separately, so it never follows from the
        ' mnemonic.
        mMNEM = "REGIONS"
        mSECTION = "REGIONS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RESIDNUM passes an item count of 1000, as do both ROCKNUM entries. The other counts in
        ' this routine are 1, 2 and 1001, and each is handed to addToDictionary exactly as
        ' written.
        mMNEM = "RESIDNUM"
        mSECTION = "REGIONS"
        mTYPE = "E100"
        mNUM_ITEMS = 1000
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RESTART"
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RESVNUM"
        mSECTION = "GRID"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The SUMMARY run from RGSAT to RGIT is all type E100 with count 1. RPPG sits inside it,
        ' between RGP and RGPV, rather than in its alphabetical place.
        mMNEM = "RGSAT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGIP"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGIPL"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGIPG"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGFT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGFTL"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGFTG"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGP"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPPG"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGPV"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGVIS"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGDEN"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGPR"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGPT"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGIR"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RGIT"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RHPV"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RNIP and RNFT are SUMMARY entries typed E200, unlike the E100 RG and RO summary blocks
        ' on either side of them.
        mMNEM = "RNIP" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RNFT" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The ROCK entries are spread over PROPS, RUNSPEC, GRID, REGIONS and SCHEDULE. Each GRID
        ' one (ROCKCON, ROCKDEN, ROCKPROP, ROCKV) is typed E300, as is ROCKDIMS in RUNSPEC, and
        ' the rest are E100.
        mMNEM = "ROCK"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' ROCK2D is the first entry here with an item count of 2. The others with 2 are ROCKTAB,
        ' ROCKTABH, ROCKTABW, ROCKV, RSWVD, RTEMPVD and both RVVD entries.
        mMNEM = "ROCK2D"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCK2DTR"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKCOMP"
        mSECTION = "RUNSPEC"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKCON"
        mSECTION = "GRID"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' ROCKDEN is one of the GRID entries here. It also takes 1001 items, which go to
        ' addToDictionary exactly as written.
        mMNEM = "ROCKDEN" : mSECTION = "GRID" : mTYPE = "E300" : mNUM_ITEMS = 1001
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKDIMS"
        mSECTION = "RUNSPEC"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        'ROCKNUMBER    'Renamed to ROCKNUM in 2008.1
        mMNEM = "ROCKNUM"
        ' This ROCKNUM call and the next one differ only in section, REGIONS here and SCHEDULE
        ' next. Both pass 1000 items, so they stay consistent only if they are edited together.
        mSECTION = "REGIONS"
        mTYPE = "E100"
        mNUM_ITEMS = 1000
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKNUM"   'Name changed from ROCKNUMBER. Moved into SCHEDULE section in 2008.1
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1000
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKOPTS"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKPROP"
        mSECTION = "GRID"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' ROCKTAB, ROCKTABH and ROCKTABW form a trio with the same section PROPS, type E100 and
        ' count 2, and only the mnemonic changes between them.
        mMNEM = "ROCKTAB"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKTABH"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKTABW"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROCKWNOD"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' ROCKV comes after ROCKWNOD, out of alphabetical order. It is a GRID entry typed E300
        ' with a count of 2.
        mMNEM = "ROCKV"
        mSECTION = "GRID"
        mTYPE = "E300"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RODEN" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The six ROE entries, ROE, ROEW, ROEIW, ROEWW, ROEIG and ROEWG, are all SUMMARY, E100 and
        ' count 1, and they are added one per line in this order.
        mMNEM = "ROE" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1            'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROEW" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1            'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROEIW" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1            'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROEWW" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1            'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROEIG" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1            'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROEWG" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1            'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' ROFT, ROFTL and ROFTG follow the same SUMMARY, E100, count 1 pattern as the blocks
        ' around them.
        mMNEM = "ROFT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added in 2010.3
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROFTL" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added in 2010.3
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROFTG" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added in 2010.3
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' ROIP, ROIPL, ROIPG, ROIRT and ROIT keep the SUMMARY, E100, count 1 pattern, as do ROP,
        ' ROPR, ROPT and ROPV after them.
        mMNEM = "ROIP"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROIPL"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROIPG"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROIRT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROIT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROP" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROPR" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROPT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROPV" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' Eight RORM entries follow (RORMR, RORMW, RORMG, RORME, RORMS, RORMF, RORMX, RORMY), each
        ' a SUMMARY entry typed E100 with count 1.
        mMNEM = "RORMR" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORMW" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORMG" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORME" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORMS" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORMF" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORMX" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORMY" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' Eight RORF entries follow in the same shape: RORFE, RORFF, RORFG, RORFR, RORFS, RORFW,
        ' RORFX and RORFY.
        mMNEM = "RORFE" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFF" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFG" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFR" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFS" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFW" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFX" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RORFY" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1           'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROSAT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "ROVIS"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPPC"      'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPPO"      'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPR"       'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPRGZ"     'Note added to 2011.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The RPT entries that begin here are spread across GRID, RUNSPEC, SCHEDULE, SUMMARY,
        ' OPTIMIZE, PROPS, REGIONS and SOLUTION. Their types are mostly E100. RPTGRIDL is E200,
        ' and RPTOPT and RPTREGN are E300.
        mMNEM = "RPTGRID"
        mSECTION = "GRID"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTGRIDL" : mSECTION = "GRID" : mTYPE = "E200" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTHMD"
        mSECTION = "RUNSPEC"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTHMG"      'Note added to 2009.1
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTHMW"      'Note added to 2009.1
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTISOL"
        mSECTION = "GRID"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTONLY" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1          'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RPTOPT is the only entry in this routine registered under the OPTIMIZE section.
        mMNEM = "RPTOPT" : mSECTION = "OPTIMIZE" : mTYPE = "E300" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTPRINT"
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTPROPS"   'Name changed from RPTPRPS in 2008.1
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTREGN"
        mSECTION = "REGIONS"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTREGS"
        mSECTION = "REGIONS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RPTRST is added twice, first under SOLUTION and then under SCHEDULE, both E100 with
        ' count 1. As with RECOVERY, each section needs its own call.
        mMNEM = "RPTRST"     'Added to 2008.1
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTRST"
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTRUNSP"
        mSECTION = "RUNSPEC"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTSCHED"
        mSECTION = "SCHEDULE"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTSMRY"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPTSOL"
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RRPV is placed ahead of RPPW, so the order here again does not follow the alphabet.
        mMNEM = "RRPV"      'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RPPW"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RRS"       'Note added in 2009.2
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RRV"       'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RS passes 1001 items, as do ROCKDEN, RSW and RV. 1001 is the largest count in this
        ' routine, and it is passed unchanged like the others.
        mMNEM = "RS"
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 1001
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSCONST"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSCONSTT"   'Name changed from RSCON in 2008.1
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSFT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSGI"  'Note added to 2009.1
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSIP"      'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSM"
        mSECTION = "RUNSPEC"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSSPEC" : mSECTION = "RUNSPEC" : mTYPE = "E100" : mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The two RSVD entries differ in type as well as section: E300 under PROPS here, and E100
        ' under SOLUTION in the next block. Changing one does not change the other.
        mMNEM = "RSVD"
        mSECTION = "PROPS"
        mTYPE = "E300"
        mNUM_ITEMS = 1 'RSVD - PROPS Section Only
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSVD"
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RSW shares the 1001 count with RS and RV but is typed E300, while those two are E100.
        mMNEM = "RSW"
        mSECTION = "SOLUTION"
        mTYPE = "E300"
        mNUM_ITEMS = 1001
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RSWVD"    'Name changed from RSWD in 2008.1
        mSECTION = "SOLUTION"
        mTYPE = "E300"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTEMP"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTEMPA"
        mSECTION = "SOLUTION"
        mTYPE = "E300"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTEMPVD"
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RTADS through RTDCYFOA are SUMMARY entries typed E200, unlike the E100 summary blocks
        ' around them.
        mMNEM = "RTADS"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTADSUR"   'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTDCY"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTADSFOA"  'Note added to 2008.1
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTDCYFOA"  'Note added to 2008.1
        mSECTION = "SUMMARY"
        mTYPE = "E200"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The RTFT and RTIP runs mix types. RTFTF, RTFTS, RTFTT, RTIPF, RTIPS and RTIPT are E100,
        ' while RTFTTFOA, RTFTTSUR, RTIPTFOA, RTIPTSUR and RTMOBFOA are E200.
        mMNEM = "RTFTF"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTFTS" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTFTT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTFTTFOA" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1 'Note added in 2009.2 !!!!!
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTFTTSUR" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1 'Note added in 2009.2 !!!!!
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTIPF"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTIPS" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1             'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTIPT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1             'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTIPTFOA" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1          'Note added in 2008.1 !!!!!
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTIPTSUR" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1          'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RTMOBFOA" : mSECTION = "SUMMARY" : mTYPE = "E200" : mNUM_ITEMS = 1          'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RUNSPEC is a mnemonic registered under its own section name, like REGIONS above.
        mMNEM = "RUNSPEC"
        mSECTION = "RUNSPEC"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RUNSUM" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1               'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        'RV                    'Renamed to RVVD in 2008.1
        mMNEM = "RV"
        ' RV takes 1001 items and type E100 under SOLUTION, the same shape as RS.
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 1001
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RVCONST"
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RVCONSTT"   'Name changed from RVCON in 2008.1
        mSECTION = "PROPS"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RVGI" : mSECTION = "PROPS" : mTYPE = "E100" : mNUM_ITEMS = 1     'Note added in 2009.2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RVVD, like RSVD, is added twice with different types: E300 under PROPS and E100 under
        ' SOLUTION, each with a count of 2.
        mMNEM = "RVVD"
        mSECTION = "PROPS"
        mTYPE = "E300"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RVVD"
        mSECTION = "SOLUTION"
        mTYPE = "E100"
        mNUM_ITEMS = 2
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' The RW run from RWSAT to RWIT is all SUMMARY, type E100 and count 1, and it closes the
        ' list.
        mMNEM = "RWSAT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWIP"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWFT"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWP"
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWPV" 'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWVIS"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWDEN"     'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWPR"  'Note added to 2009.1
        mSECTION = "SUMMARY"
        mTYPE = "E100"
        mNUM_ITEMS = 1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWPT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1  'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        mMNEM = "RWIR" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1 'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        ' RWIT is the last call before the closing iAlpha_AG(17, 1) assignment. An entry added
        ' after that assignment would come after the value it stores was taken.
        mMNEM = "RWIT" : mSECTION = "SUMMARY" : mTYPE = "E100" : mNUM_ITEMS = 1 'Note added 2010.1
        addToDictionary(mMNEM, mSECTION, mTYPE, zDictionary_AG, NumKeyWords_G, pOK, mNUM_ITEMS)

        'Record the keyword count reached at the end of this section
        iAlpha_AG(17, 1) = NumKeyWords_G

        ' The copy reflects pOK as it stands after the last addToDictionary call, RWIT, and no
        ' earlier call's pOK is checked on its own here. This line is reached only when no runtime
        ' error occurred.
        qOK = pOK

' Both paths end here: a normal run falls through after setting qOK, and the error path arrives
' through Resume L0.
L0:
        Exit Sub

' Resume L0 clears the pending error and continues at L0, so the error is not passed on to the
' caller. Entries already added stay in place, and iAlpha_AG(17, 0) is set only if the failure
' came after that assignment. iAlpha_AG(17, 1) is never set on this path, and qOK keeps its
' initial False.
L1:
        Resume L0

    End Sub

End Module
