' Registers a run of keyword names, all beginning with I, in a shared keyword table. It calls
' addToDictionary once for each name-and-section pair, and each call receives the same
' EclipseDictionaryGlobals.zDictionary_AG table and NumKeyWords_G counter. The module therefore
' keeps no state of its own. Row 8 of EclipseDictionaryGlobals.iAlpha_AG gets two readings of
' NumKeyWords_G: one taken just after the first entry and one taken after the last. The outcome
' travels back through a ByRef flag, and a runtime error anywhere stops the run before the second
' reading is stored.
Partial Module EclipseDictionary
    ''' <summary>
    ''' The caller's only result is qOK. It reads False unless execution reaches the end of the call
    ''' list without a runtime error. At that point qOK takes whatever qOK_ holds after the final
    ''' addToDictionary call, so a False left by an earlier call is reported only if it is still
    ''' there after the last one.
    ''' </summary>
    Private Sub addEclipseKeywords_I(ByRef qOK As Boolean)
        ' One flag is passed to every addToDictionary call and is not reset between calls. Its
        ' value at the end is what the last call left in it, or its default of False if no call
        ' writes to it.
        Dim qOK_ As Boolean
        ' This is set before the handler is installed, so both the normal start and the error path
        ' leave the caller with False until the final copy succeeds.
        qOK = False
' From here, any runtime error jumps to L1. That includes an error propagating out of
' addToDictionary, or an out-of-range index if iAlpha_AG has no row 8 or no columns 0 and 1. The
' remaining calls are skipped, and iAlpha_AG(8, 1) keeps whatever value it had before.
On Error GoTo L1
        ' IHOST is registered before the start marker is taken, so iAlpha_AG(8, 0) holds the
        ' counter as it stands after this entry, not before it. Moving this call below the marker
        ' assignment changes what the start marker refers to. IHOST is a GRID entry, yet it passes
        ' 1001, the value otherwise used by the PROPS families below.
        Call addToDictionary("IHOST", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        '!!moved up, otherwise with IMPES in schedule goes to based up element
        EclipseDictionaryGlobals.iAlpha_AG(8, 0) = EclipseDictionaryGlobals.NumKeyWords_G
        ' The fourteen IKRG names are the base name followed by X, X-, Y, Y-, Z and Z-, and then
        ' the same seven for the R form. Every one passes PROPS, E100 and 1001. A new direction
        ' variant in this family should repeat all three arguments to match its neighbours.
        Call addToDictionary("IKRG", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' The R forms follow IKRGZ- instead of taking their strict alphabetical place ahead of
        ' IKRGX. The block is grouped by family, not fully sorted, so an insertion point cannot be
        ' found by alphabetical comparison alone.
        Call addToDictionary("IKRGR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGRX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGRX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGRY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGRY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGRZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRGRZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' IKRO, IKRORG and IKRORW each repeat the seven-name pattern of base, X, X-, Y, Y-, Z and
        ' Z-, with the same PROPS, E100 and 1001 arguments as the IKRG family.
        Call addToDictionary("IKRO", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKROX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKROX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKROY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKROY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKROZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKROZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORG", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORGX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORGX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORGY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORGY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORGZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORGZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORW", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORWX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORWX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORWY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORWY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORWZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRORWZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' IKRW follows the IKRG layout: seven direction names, then seven more for the R form
        ' placed after IKRWZ-, with the same three arguments throughout.
        Call addToDictionary("IKRW", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWRX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWRX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWRY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWRY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWRZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IKRWRZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' IKU3P is the only PROPS entry in this run that passes E300, and it also passes 1 instead
        ' of 1001. Per-keyword values like these cannot be inferred from the surrounding family.
        Call addToDictionary("IKU3P", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' The twelve IMBNUM names are the base, MF, and then R, T, X, Y and Z, each with and
        ' without a trailing minus. Together with the REGIONS calls for IMPORT and INCLUDE, they
        ' are the only REGIONS entries here. They pass 1000 where the PROPS families pass 1001.
        Call addToDictionary("IMBNUM", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMMF", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMR", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMR-", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMT", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMT-", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMX", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMX-", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMY", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMY-", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMZ", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        Call addToDictionary("IMBNUMZ-", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        ' The IMKRVD family, IMPCVD, the IMPTVD family and IMSPCVD all pass 2 as the last
        ' argument. IMPFILE is the only other entry in this run that does the same.
        Call addToDictionary("IMKRVD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMKRVDX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMKRVDX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMKRVDY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMKRVDY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMKRVDZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMKRVDZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        ' IMPCVD has no direction variants, unlike IMKRVD and IMPTVD on either side of it.
        Call addToDictionary("IMPCVD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        ' IMPES is registered twice: once for RUNSPEC with E300, and once for SCHEDULE with E100.
        ' The name alone does not pick out one entry, because section and the third argument are
        ' what tell the two apart.
        Call addToDictionary("IMPES", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' The SCHEDULE entry comes after the RUNSPEC one, the same section order used for the
        ' IMPORT and INCLUDE groups below.
        Call addToDictionary("IMPES", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' IMPFILE is the only GRID entry with E300, and one of the few that pass 2.
        Call addToDictionary("IMPFILE", "GRID", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        ' IMPLICIT and the SCHEDULE form of IMPES both pass 1 and E100, so the two share every
        ' argument except the name.
        Call addToDictionary("IMPLICIT", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' IMPORT gets four entries (GRID, EDIT, PROPS and REGIONS), each with E100 and 1.
        ' Supporting it in another section means adding one more call to this group.
        Call addToDictionary("IMPORT", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("IMPORT", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("IMPORT", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("IMPORT", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' IMPSAT is one of three RUNSPEC entries in this run that pass E300, alongside the RUNSPEC
        ' form of IMPES and ISGAS.
        Call addToDictionary("IMPSAT", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' The IMPTVD family uses the same seven-name direction pattern as IMKRVD, with PROPS, E100
        ' and 2.
        Call addToDictionary("IMPTVD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMPTVDX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMPTVDX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMPTVDY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMPTVDY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMPTVDZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        Call addToDictionary("IMPTVDZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        ' IMSPCVD closes the group of entries passing 2. Everything after it passes 1, 1000 or
        ' 1001.
        Call addToDictionary("IMSPCVD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 2)
        ' INCLUDE gets eight entries, one per section, in the order RUNSPEC, GRID, EDIT, PROPS,
        ' REGIONS, SOLUTION, SUMMARY, SCHEDULE. SOLUTION and SUMMARY appear nowhere else in this
        ' run. A new section would need its own call here.
        Call addToDictionary("INCLUDE", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "SOLUTION", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INCLUDE", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' INIT, INITNNC, INRAD, INSPEC and INTPC are single-section entries that each pass E100
        ' and 1. INIT is placed before INITNNC because the shorter name sorts first.
        Call addToDictionary("INIT", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INITNNC", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INRAD", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        Call addToDictionary("INSPEC", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' INTPC is the only PROPS entry in this run that passes 1. The PROPS entries around it use
        ' 1001 or 2.
        Call addToDictionary("INTPC", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' IPCG and IPCW return to the PROPS, E100 and 1001 combination, without direction
        ' variants.
        Call addToDictionary("IPCG", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("IPCW", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISGAS is the last E300 entry in this run. Five calls in total pass E300.
        Call addToDictionary("ISGAS", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1)
        ' ISGCR, ISGL, ISGU, ISOGCR, ISOWCR, ISWCR, ISWL and ISWU each add the base name and its
        ' six direction forms, all with PROPS, E100 and 1001.
        Call addToDictionary("ISGCR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGCRX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGCRX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGCRY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGCRY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGCRZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGCRZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGL", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISGLPC sits between ISGL and ISGLX and has no direction forms. ISWLPC is placed the same
        ' way in the ISWL family.
        Call addToDictionary("ISGLPC", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGLX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGLX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGLY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGLY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGLZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGLZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' The ISGU family mirrors ISGL in form and arguments, but it has no PC variant.
        Call addToDictionary("ISGU", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGUX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGUX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGUY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGUY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGUZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISGUZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISOGCR keeps the PROPS, E100 and 1001 pattern even though the next name, ISOLNUM, breaks
        ' it.
        Call addToDictionary("ISOGCR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOGCRX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOGCRX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOGCRY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOGCRY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOGCRZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOGCRZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISOLNUM is the only GRID entry that passes 1000. It is placed alphabetically between the
        ' ISOGCR and ISOWCR families, which both stay with PROPS and 1001.
        Call addToDictionary("ISOLNUM", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1000)
        ' ISOWCR repeats the seven-name direction pattern with the same arguments as ISOGCR.
        Call addToDictionary("ISOWCR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOWCRX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOWCRX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOWCRY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOWCRY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOWCRZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISOWCRZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISWCR begins the final run of PROPS families: ISWCR, ISWL and ISWU, each with seven
        ' direction names.
        Call addToDictionary("ISWCR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWCRX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWCRX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWCRY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWCRY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWCRZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWCRZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISWL follows the ISGL layout, including a PC variant placed before its X forms.
        Call addToDictionary("ISWL", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLPC", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWLZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISWU is the final family, and it has no PC variant, matching ISGU.
        Call addToDictionary("ISWU", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWUX", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWUX-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWUY", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWUY-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        Call addToDictionary("ISWUZ", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        ' ISWUZ- is the last call before the end marker. Its qOK_ result is the one copied to qOK.
        ' A name added after the marker assignment would fall outside the counter value recorded
        ' in iAlpha_AG(8, 1). If every call adds exactly one entry, the end marker exceeds the
        ' start marker by 162, the number of calls after IHOST.
        Call addToDictionary("ISWUZ-", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qOK_, 1001)
        '!!keep element count of eclipse keyword in alphabetical block
        EclipseDictionaryGlobals.iAlpha_AG(8, 1) = EclipseDictionaryGlobals.NumKeyWords_G
        ' This line is reached only on the normal path. The error path jumps past it, so qOK stays
        ' False even when every call before the failure succeeded.
        qOK = qOK_
' L0 is the single exit shared by the normal path and the error handler.
L0:
        ' Without this exit, execution would fall into L1 and run Resume with no active error,
        ' which raises a runtime error of its own.
        Exit Sub
' The handler is reached only through On Error GoTo. It writes no message, so the caller sees a
' failure only as qOK being False and a stale iAlpha_AG(8, 1).
L1:
        ' Resume L0 clears the error state and continues at the exit label, so the routine returns
        ' normally and the exception does not propagate to the caller.
        Resume L0
    End Sub

End Module
