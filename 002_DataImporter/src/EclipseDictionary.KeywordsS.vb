' Registers every dictionary entry whose keyword name starts with S by calling addToDictionary
' once per keyword and section pair, always against the shared zDictionary_AG table and the
' running counter NumKeyWords_G. Each call passes the keyword text, the section name it belongs
' to, a short tag string and a trailing number, and the shown calls use only 1, 2, 1000 and 1001
' for that number. Around the calls the routine stores NumKeyWords_G into two slots of iAlpha_AG,
' one just after the first entry and one after the last. The caller gets a single success flag
' back through qOK. Any runtime error ends the routine early with qOK left False.
Imports MemoryCopy.CopyMemory

Partial Module EclipseDictionary

#Region "Global Declarations"

    ''' <summary>
    ''' Adds the S block of keywords in one pass; qOK is an output only, so whatever the caller
    ''' passes in is discarded at once.
    ''' </summary>
    Private Sub addEclipseKeywords_S(ByRef qOK As Boolean)
        ' Receives the status of each addToDictionary call in turn; only its value after the final
        ' call is copied to qOK.
        Dim qStatus As Boolean
        ' Cleared before any work so that a failure, which skips the copy at the end, leaves the
        ' caller seeing False.
        qOK = False
        ' Sends any runtime error to L1, which exits without touching qOK or iAlpha_AG(18, 1), so
        ' a partly filled block is reported as a failure.
        On Error GoTo L1
        ' The first S entry is added before the start marker is taken, so the marker below
        ' reflects the counter with SALINITY already counted, not its value on entry.
        addToDictionary("SALINITY", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        ' Stores the counter value as it stands after SALINITY; together with iAlpha_AG(18, 1) it
        ' marks where this block's entries sit in the running count.
        iAlpha_AG(18, 0) = NumKeyWords_G
        ' The trailing 1001 recurs on several SOLUTION, PROPS and GRID entries below; 1 and 2 are
        ' the most common values, and 1000 appears only on REGIONS entries in this block.
        addToDictionary("SALT", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SALTNODE", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        addToDictionary("SALTVD", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        ' One of only three calls in this block that pass 1000, the others being SURFNUM and
        ' SURFWNUM, and each of the three is filed under "REGIONS".
        addToDictionary("SATNUM", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1000)

        addToDictionary("SATOPTS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' SAVE is added twice, here for "RUNSPEC" and next for "SCHEDULE", so a single keyword
        ' name can own more than one entry, one per section.
        addToDictionary("SAVE", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SAVE", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SAVEEND", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SCALECRS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SCALELIM", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SCDATAB", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        addToDictionary("SCDATABG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)


        ' Blank-line grouping in this routine is only visual; every call uses the same four
        ' trailing arguments apart from the section, tag and number.
        addToDictionary("SCDPDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SCDPTAB", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SCDPTRAC", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' The keyword string and the section string are identical here, as they are for SOLUTION
        ' and SUMMARY further down.
        addToDictionary("SCHEDULE", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        ' Entries are not in strict alphabetical order: SCVD is added before SCREF, SGLPC after
        ' SGLZ-, and SWF3 after SWFN.
        addToDictionary("SCVD", "SOLUTION", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        addToDictionary("SCREF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SDENSITY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SDREF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SECTBC", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SECTOR", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SEPARATE", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SEPCOND", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SEPVALS", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' Solution keywords that pass 1001 here include SALT, SGAS, SOIL, SMF, SOLVFRAC, SSOL,
        ' SSOLID and SWAT; each has a single entry under "SOLUTION".
        addToDictionary("SGAS", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        ' Starts a family of seven entries: the base name, then the X, X-, Y, Y-, Z and Z-
        ' suffixed forms, all "PROPS" with 1001; the same seven-entry pattern repeats for SGL,
        ' SGU, SOGCR, SOWCR, SWCR, SWL and SWU.
        addToDictionary("SGCR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCRX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCRX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCRY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCRY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCRZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCRZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGCWMIS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SGF3", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        'SGFN
        addToDictionary("SGFN", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        ' Second seven-entry family; SGLPC, added straight after SGLZ-, is a separate single entry
        ' with the same section and number, not part of the family.
        addToDictionary("SGL", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGLX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGLX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGLY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGLY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGLZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGLZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SGLPC", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGOF", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        ' Third seven-entry family, again one call per suffix with identical section, tag and
        ' number.
        addToDictionary("SGU", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGUX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGUX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGUY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGUY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGUZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGUZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SGWCR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SGWFN", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        ' SIGMA and SIGMAGD pass 1 while SIGMAGDV, SIGMATH and SIGMAV pass 1001, all under "GRID".
        addToDictionary("SIGMA", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SIGMAGD", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SIGMAGDV", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SIGMATH", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SIGMAV", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SIMULATE", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        'SKIP
        addToDictionary("SKIP", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        ' Continues the SKIP block, whose first call sits under the comment above; SKIP gets eight
        ' entries, one for each of "RUNSPEC", "GRID", "EDIT", "PROPS", "REGIONS", "SOLUTION",
        ' "SUMMARY" and "SCHEDULE", each with tag "E100" and number 1.
        addToDictionary("SKIP", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        'SKIP100
        addToDictionary("SKIP100", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        ' Second call of the SKIP100 block, which repeats the same eight sections in the same
        ' order as SKIP, all with tag "E100".
        addToDictionary("SKIP100", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP100", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP100", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP100", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP100", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP100", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP100", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        'SKIP300
        addToDictionary("SKIP300", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        ' Second call of the SKIP300 block, again the same eight sections and the same tag and
        ' number as SKIP and SKIP100, giving 24 entries across the three blocks.
        addToDictionary("SKIP300", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP300", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP300", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP300", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP300", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP300", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SKIP300", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' SKIPREST is registered only for "SCHEDULE", unlike the three SKIP blocks just before it.
        addToDictionary("SKIPREST", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SKIPSTAB", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SLAVES", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SLGOF", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        ' SMF is added as one "SOLUTION" entry with 1001, placed between keywords from "SLGOF" in
        ' PROPS and "SMRYDIMS" in RUNSPEC.
        addToDictionary("SMF", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SMRYDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SOCRS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOF2", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        'SOF3
        addToDictionary("SOF3", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        ' Completes a pair with the SOF3 call above it; both pass 2 under "PROPS".
        addToDictionary("SOF32D", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        'SOGCR
        addToDictionary("SOGCR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        ' Continues the SOGCR family begun under the comment above; together with that call the
        ' block holds seven entries before SOIL.
        addToDictionary("SOGCRX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOGCRX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOGCRY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOGCRY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOGCRZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOGCRZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        ' SOIL breaks the SOGCR family's section: it goes under "SOLUTION", though it passes the
        ' same 1001.
        addToDictionary("SOIL", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        ' Five consecutive entries from SOLID to SOLUBLI all use tag "E300", but in two sections:
        ' SOLID under "RUNSPEC", the rest under "PROPS".
        addToDictionary("SOLID", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SOLIDADS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SOLIDMMC", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SOLIDMMS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SOLUBLI", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' SOLUTION is registered under its own name as section, matching the SCHEDULE and SUMMARY
        ' entries.
        addToDictionary("SOLUTION", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SOLVCONV", "SOLUTION", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SOLVDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SOLVDIRS", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SOLVENT", "RUNSPEC", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SOLVFRAC", "SOLUTION", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SOLVNUM", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SOMGAS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        addToDictionary("SOMWAT", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        addToDictionary("SORWMIS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        ' Fourth seven-entry family in PROPS with 1001; the block ends at SOWCRZ- before SPECGRID.
        addToDictionary("SOWCR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOWCRX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOWCRX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOWCRY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOWCRY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOWCRZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SOWCRZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)


        ' SPECGRID is filed under "GRID" with 1, whereas the SPECH entries that follow all go
        ' under "PROPS".
        addToDictionary("SPECGRID", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPECHA", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPECHB", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPECHEAT", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SPECHG", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPECHH", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPECHS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPECHT", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("SPECROCK", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SPREF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        addToDictionary("SSFN", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SSHIFT", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SSHIFTS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' Two further SOLUTION entries passing 1001, one with tag "E200" and one with "E300".
        addToDictionary("SSOL", "SOLUTION", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SSOLID", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1001)


        ' START is registered only for "RUNSPEC" with number 1.
        addToDictionary("START", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("STCOND", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STHERMX1", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("STEPTYPE", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' Five STO and STONE entries in PROPS all pass 1; their tags alternate between "E100" and
        ' "E300".
        addToDictionary("STOG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STONE", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STONE1", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STONE2", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STONEPAR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("STOP", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("STOPROD", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        'STOREAC
        addToDictionary("STOREAC", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STOW", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STREF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        addToDictionary("STRESSBC", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STVP", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("STWG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)

        ' SUMMARY pairs with itself as section, like SCHEDULE and SOLUTION.
        addToDictionary("SUMMARY", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1)

        ' Ten consecutive entries from SURFACT to SURFWNUM; all but SURFWNUM use tag "E200", and
        ' SURFNUM and SURFWNUM are the "REGIONS" entries passing 1000.
        addToDictionary("SURFACT", "RUNSPEC", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SURFACTW", "RUNSPEC", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SURFADDW", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SURFADS", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SURFCAPD", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SURFNUM", "REGIONS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1000)
        addToDictionary("SURFROCK", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)
        addToDictionary("SURFST", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SURFVISC", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SURFWNUM", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1000)

        ' SWAT is the last "SOLUTION" entry in the block; everything from SWATINIT to SWGCR goes
        ' under "PROPS".
        addToDictionary("SWAT", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWATINIT", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        ' Fifth seven-entry family; SWFN, SWF3 and SWGCR follow it as separate single entries.
        addToDictionary("SWCR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWCRX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWCRX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWCRY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWCRY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWCRZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWCRZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWFN", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SWF3", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        addToDictionary("SWGCR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SWINGFAC", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qStatus, 1)


        ' Base entry of the SWL family; its six suffixed forms follow after the blank lines, then
        ' SWLPC as a separate entry.
        addToDictionary("SWL", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)


        addToDictionary("SWLX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWLX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWLY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWLY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWLZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWLZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWLPC", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)

        addToDictionary("SWOF", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 2)
        ' Last seven-entry family and last calls of the routine; no entry is added after SWUZ-.
        addToDictionary("SWU", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWUX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWUX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWUY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWUY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWUZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)
        addToDictionary("SWUZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qStatus, 1001)


        ' End marker for the block, taken after all 197 calls; if each successful call raised
        ' NumKeyWords_G by one, this value would exceed iAlpha_AG(18, 0) by 196, because SALINITY
        ' was already counted when the start marker was stored.
        iAlpha_AG(18, 1) = NumKeyWords_G
        ' Only the status from the final call, SWUZ-, reaches the caller; a False status from any
        ' earlier call is overwritten by later ones.
        qOK = qStatus

' Shared exit point, reached directly after a normal run or through Resume after an error.
L0:
        Exit Sub
' Error handler: Resume L0 clears the pending error and exits, so the caller sees only qOK as
' False and never the error itself; entries added before the failure are kept.
L1:
        Resume L0
    End Sub


#End Region


End Module
