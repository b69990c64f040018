' Registers a fixed list of keywords, all starting with G, by calling addToDictionary once for
' each keyword and section pair, tagging each entry with a data-type string and an integer load
' value. Four local variables serve as one reusable record: each block overwrites them and passes
' them, with zDictionary_AG and the counter NumKeyWords_G, to addToDictionary. Row 6 of iAlpha_AG
' receives NumKeyWords_G twice, once right after the first entry and once after the last. The
' ByRef flag qOK starts False and takes the value of qExists only after every call has run. If any
' call raises an error, qOK stays False.
Partial Module EclipseDictionary

    Private Sub addEclipseKeywords_G(ByRef qOK As Boolean)

        ' qExists is never set here, so it starts at the Boolean default of False. It goes by
        ' reference into all 258 calls, and only the value left by the last call, for GZMF,
        ' reaches qOK.
        Dim qExists As Boolean
        ' This is cleared before the error handler is installed. Every early exit through EndSub
        ' then reports failure without having to touch qOK again.
        qOK = False
        ' Any runtime error jumps to EndSub. The remaining calls, the closing iAlpha_AG(6, 1)
        ' snapshot and the qOK assignment are all skipped. For example, an error while adding
        ' GCONPROD leaves every later keyword unregistered and iAlpha_AG(6, 1) at whatever it held
        ' before this routine ran.
        On Error GoTo EndSub

        ' The four variables form one scratch record that every block overwrites in full before
        ' its call. A block that left one of them out would silently reuse the value from the
        ' block above.
        Dim zSectionName As String
        Dim zKeyword As String
        Dim zDataType As String
        ' This holds 1 for every entry except GASVISCT and GSF, which are passed 2. The other 256
        ' calls pass 1.
        Dim zonLoad As Integer

        zKeyword = "GADJUST"
        zSectionName = "GRID"
        zDataType = "E300"
        zonLoad = 1
        ' Every call in this routine passes the same dictionary, zDictionary_AG, and the same
        ' counter, NumKeyWords_G, so all G keywords share one store and one running count.
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)
        iAlpha_AG(6, 0) = NumKeyWords_G

        ' From here on the blocks repeat one fixed shape: keyword, section, data type, load value,
        ' then the call. No block adds any other logic.
        zKeyword = "GADVANCE"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        ' GADVANCE is the first SCHEDULE entry. In this list, SCHEDULE entries carry E100, E200 or
        ' E300, so a maintainer cannot infer the type string from the section.
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GAS is registered as its own key, separate from the longer GAS-prefixed keywords that
        ' follow. Each string passed here is a complete keyword, not a prefix.
        zKeyword = "GAS"
        zSectionName = "RUNSPEC"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GASBEGIN, GASEND, GASMONTH, GASPERIO and GASYEAR all share SCHEDULE and E200. They are
        ' still five independent calls, so changing the type for one does not change the others.
        zKeyword = "GASBEGIN"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GASCONC is the first SOLUTION entry, even though it sits among SCHEDULE neighbours. The
        ' section string is taken literally from this block and is not implied by its place in the
        ' list.
        zKeyword = "GASCONC"
        zSectionName = "SOLUTION"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GASEND"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GASFCOMP and GASFDELC repeat the SCHEDULE and E200 values from the block before. Because
        ' the variables are overwritten anyway, copying these lines unchanged for a new keyword is
        ' how new entries are added.
        zKeyword = "GASFCOMP"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GASFDELC"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GASFIELD goes to RUNSPEC with E200. It follows the SCHEDULE entries only because of
        ' where it falls in the list.
        zKeyword = "GASFIELD"
        zSectionName = "RUNSPEC"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GASMONTH"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GASPERIO"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GASVISCF and GASVISCT are both PROPS and E300 entries. They differ only in the load
        ' value, which is 1 here and 2 in the next block.
        zKeyword = "GASVISCF"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GASVISCT"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 2
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GASWAT is a RUNSPEC entry typed E300, unlike GAS, which is RUNSPEC but typed E100.
        zKeyword = "GASWAT"
        zSectionName = "RUNSPEC"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GASYEAR"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCALECON sits in SCHEDULE with E200, the same pair used by the GAS calendar-style
        ' entries above it.
        zKeyword = "GCALECON"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCHMR and GCHMT are SUMMARY entries typed E300. They are the first SUMMARY keywords in
        ' the list.
        zKeyword = "GCHMR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCHMT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCONCAL and GCONENG are typed E200. The GCON entries from GCONINJE through GCONTOL are
        ' typed E100, so the type varies within this family.
        zKeyword = "GCONCAL"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCONENG"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCONINJE begins a run of seven SCHEDULE entries typed E100: GCONINJE, GCONPRI, GCONPROD,
        ' GCONSALE, GCONSUMP, GCONTOL and GCUTBACK.
        zKeyword = "GCONINJE"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCONPRI"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCONPROD"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCONSALE"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCONSUMP"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCONTOL"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCUTBACK and GCUTBACT differ by one letter. Each needs its own call, because the
        ' dictionary receives whole keyword strings.
        zKeyword = "GCUTBACK"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCUTBACT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCVD is a SOLUTION entry typed E200, placed between SCHEDULE and SUMMARY keywords.
        zKeyword = "GCVD"
        zSectionName = "SOLUTION"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GCPR, GCPT, GCIR and GCIT are four SUMMARY entries typed E200. Here GCIR follows GCPT,
        ' so the list is not strictly alphabetical at this point.
        zKeyword = "GCPR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCPT"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCIR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GCIT"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GDCQ and GDCQECON are both SCHEDULE entries typed E200. The shorter string is a prefix
        ' of the longer one, but they are still registered separately.
        zKeyword = "GDCQ"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GDCQECON"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GDFILE is a GRID entry typed E100. It is the second GRID keyword after GADJUST, which is
        ' typed E300.
        zKeyword = "GDFILE"
        zSectionName = "GRID"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GDRILPOT, GECON, GECONT and GEFAC all use SCHEDULE with E100.
        zKeyword = "GDRILPOT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GECON"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GECONT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GEFAC"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GEGR and GEGT are PROPS entries typed E300. A run of similar PROPS pairs follows later:
        ' GEXGR and GEXGT, GFGR and GFGT, and GSGR and GSGT.
        zKeyword = "GEGR"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GEGT"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GEIR and GEIT are SUMMARY entries typed E300. GEPR and GEPT further down take the same
        ' section and type.
        zKeyword = "GEIR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GEIT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GEODIMS and GEOMECH are both RUNSPEC entries typed E300. GEOYLDF, which comes next, goes
        ' to PROPS.
        zKeyword = "GEODIMS"
        zSectionName = "RUNSPEC"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GEOMECH"
        zSectionName = "RUNSPEC"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GEOYLDF is a PROPS entry typed E300. Its place between RUNSPEC and SUMMARY entries has
        ' no effect on its section.
        zKeyword = "GEOYLDF"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GEPR and GEPT end the SUMMARY entries that start with GE. Both are typed E300.
        zKeyword = "GEPR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GEPT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GETDATA is registered five times, under GRID, EDIT, PROPS, REGIONS and SOLUTION, all
        ' typed E100. The same keyword string reaches addToDictionary once per section, so any
        ' lookup has to tell these entries apart by section.
        zKeyword = "GETDATA"
        zSectionName = "GRID"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' This is the only EDIT entry in the routine. It exists only as the second GETDATA
        ' registration.
        zKeyword = "GETDATA"
        zSectionName = "EDIT"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GETDATA"
        zSectionName = "PROPS"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' This is the only REGIONS entry in the routine. It is the fourth of the five GETDATA
        ' calls.
        zKeyword = "GETDATA"
        zSectionName = "REGIONS"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' This is the last GETDATA registration, under SOLUTION. Removing any one of the five
        ' calls removes GETDATA from that section alone.
        zKeyword = "GETDATA"
        zSectionName = "SOLUTION"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GETGLOB is typed E100 and GETSOL is typed E300. Both are SOLUTION entries, so the type
        ' differs between neighbours in the same section.
        zKeyword = "GETGLOB"
        zSectionName = "SOLUTION"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GETSOL"
        zSectionName = "SOLUTION"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GEXGR and GEXGT, followed by GFGR and GFGT, are four PROPS entries typed E300. Each is
        ' added as its own call.
        zKeyword = "GEXGR"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GEXGT"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GFGR"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GFGT"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GG1PR, GG2PR and GG3PR come first, then GG1PT, GG2PT and GG3PT. All six are SUMMARY
        ' entries typed E300, and the order is grouped by suffix rather than by digit.
        zKeyword = "GG1PR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GG2PR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GG3PR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GG1PT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GG2PT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GG3PT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGDC and GGDCQ are SUMMARY entries typed E200. The next block, GGDN, goes to PROPS with
        ' E300.
        zKeyword = "GGDC"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGDCQ"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGDN"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGIR, GGIRH and GGIRL start a long run of SUMMARY entries typed E100. The run covers the
        ' GGI, GGO, GGP and GGS keywords.
        zKeyword = "GGIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGIRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGIRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGIT and GGITH continue the same pattern of a base keyword followed by a variant with
        ' one extra suffix letter. Each variant is a separate entry.
        zKeyword = "GGIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGITH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGOR and GGORH are both SUMMARY entries typed E100, following the same base-plus-H
        ' pairing.
        zKeyword = "GGOR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGORH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGPI and GGPP are SUMMARY entries typed E100, ahead of the larger GGPR and GGPT groups.
        zKeyword = "GGPI"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPP"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGPR has four variants: GGPRH, GGPRL, GGPRF and GGPRS. Together they make five
        ' consecutive SUMMARY entries typed E100.
        zKeyword = "GGPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPRF"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPRS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGPT has three variants: GGPTH, GGPTF and GGPTS. The total has no L variant, while the
        ' rate group above does.
        zKeyword = "GGPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPTH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPTF"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGPTS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGQ is typed E300, in the middle of SUMMARY entries that are otherwise typed E100 on
        ' both sides.
        zKeyword = "GGQ"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GGSR, GGST and GGLIR close this group as SUMMARY entries typed E100. GGLIR is placed
        ' after GGST rather than in alphabetical position.
        zKeyword = "GGSR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGST"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GGLIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GHMIR, GHMIT, GHMPR and GHMPT are four SUMMARY entries typed E300.
        zKeyword = "GHMIR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GHMIT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GHMPR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GHMPT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GI, a two-letter keyword, is added as a SOLUTION entry typed E200. Nothing in this
        ' routine enforces a minimum keyword length.
        zKeyword = "GI"
        zSectionName = "SOLUTION"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GIALL and GINODE are PROPS entries typed E200, and GIMODEL is a RUNSPEC entry typed
        ' E200. GINJGAS, typed E300, sits between them.
        zKeyword = "GIALL"
        zSectionName = "PROPS"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GINJGAS comes before GIMODEL, so this stretch is out of alphabetical order. Only the
        ' position relative to the two counter snapshots is fixed by this routine.
        zKeyword = "GINJGAS"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GIMODEL"
        zSectionName = "RUNSPEC"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GINODE"
        zSectionName = "PROPS"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GLIFTLIM is typed E100 and GLIFTOPT is typed E200, even though both are SCHEDULE entries
        ' with the same GLIFT stem.
        zKeyword = "GLIFTLIM"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GLIFTOPT"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GLPR, GLPRH, GLPRL, GLPT and GLPTH are five SUMMARY entries typed E100, using the same
        ' suffix pattern as the GGP rates and totals.
        zKeyword = "GLPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GLPRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GLPRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GLPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GLPTH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GLTHEX is a GRID entry typed E300. It is one of the few GRID keywords in this letter.
        zKeyword = "GLTHEX"
        zSectionName = "GRID"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GMCTP, GMCTW and GMCTG are three SUMMARY entries typed E100 that differ only in their
        ' last letter.
        zKeyword = "GMCTP"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMCTW"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMCTG"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GMPR, GMPCL, GMPT, GMIR and GMIT are SUMMARY entries typed E200. GMPCL sits between the
        ' rate and the total rather than after them.
        zKeyword = "GMPR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMPCL"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMPT"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMIR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMIT"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GMUF is a SUMMARY entry typed E300, set between E200 and E100 neighbours.
        zKeyword = "GMUF"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GMWPT starts nine GMWP keywords, all SUMMARY and E100: GMWPT, GMWPR, GMWPA, GMWPU,
        ' GMWPG, GMWPO, GMWPS, GMWPV and GMWPL.
        zKeyword = "GMWPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPA"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPU"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPG"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPO"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPV"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPP"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWPL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GMWIT starts eight GMWI keywords, all SUMMARY and E100: GMWIT, GMWIN, GMWIA, GMWIU,
        ' GMWIG, GMWIS, GMWIV and GMWIP.
        zKeyword = "GMWIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIN"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIA"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIU"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIG"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIV"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GMWIP"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GNETDP, GNETINJE and GNETPUMP are three SCHEDULE entries typed E200.
        zKeyword = "GNETDP"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GNETINJE"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GNETPUMP"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GNPR, GNPT, GNIR and GNIT are four SUMMARY entries typed E200, in the same
        ' rate-total-rate-total order as GCPR through GCIT.
        zKeyword = "GNPR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GNPT"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GNIR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GNIT"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GODN is a PROPS entry typed E300. It matches GGDN, which also breaks up a SUMMARY run.
        zKeyword = "GODN"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GOPR and its variants GOPRH, GOPRL, GOPRF and GOPRS are five SUMMARY entries typed E100,
        ' mirroring the five GGPR entries.
        zKeyword = "GOPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPRF"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPRS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GOPT, GOPTH, GOPTF and GOPTS mirror the four GGPT total entries, all SUMMARY and E100.
        zKeyword = "GOPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPTH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPTF"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPTS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GOIR, GOIRH and GOIRS are SUMMARY entries typed E100. This group uses an S variant where
        ' the GGIR group uses an L variant.
        zKeyword = "GOIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOIRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOIRS"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GOIT and GOITH, then GOPP, GOPI, GOGR and GOGRH, complete the GO SUMMARY entries, all
        ' typed E100.
        zKeyword = "GOIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOITH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPP"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOPI"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOGR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GOGRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GPMAINT is typed E100 and GPMAINT3 is typed E300. The trailing digit makes them separate
        ' keys with different types in the same SCHEDULE section.
        zKeyword = "GPMAINT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPMAINT3"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GPR, GPRG, GPRW and GPRDC are SUMMARY entries typed E200. GPR is a prefix of the other
        ' three but is registered on its own.
        zKeyword = "GPR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPRG"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPRW"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPRDC"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GPTABLE, GPTABLEN and GPTABLE3 are each registered twice, once under SOLUTION and once
        ' under SUMMARY, all typed E300. That makes six calls for three keywords.
        zKeyword = "GPTABLE"
        zSectionName = "SOLUTION"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' This is the SUMMARY twin of the GPTABLE block above. Dropping it would leave GPTABLE in
        ' SOLUTION only.
        zKeyword = "GPTABLE"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPTABLEN"
        zSectionName = "SOLUTION"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPTABLEN"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPTABLE3"
        zSectionName = "SOLUTION"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GPTABLE3"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GPTDIMS is a RUNSPEC entry typed E300. GQUALITY, a SCHEDULE entry typed E300, follows
        ' it.
        zKeyword = "GPTDIMS"
        zSectionName = "RUNSPEC"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GQUALITY"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRAVDR and GRAVDRM are RUNSPEC entries typed E100. GRAVITY, which shares their prefix,
        ' goes to PROPS.
        zKeyword = "GRAVDR"
        zSectionName = "RUNSPEC"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRAVDRM"
        zSectionName = "RUNSPEC"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRAVITY is a PROPS entry typed E100. The next two PROPS entries, GREF and GREFS, are
        ' typed E300.
        zKeyword = "GRAVITY"
        zSectionName = "PROPS"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GREF and GREFS come before the GRAD entries, so alphabetical order does not hold at this
        ' point either.
        zKeyword = "GREF"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GREFS"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRADGRUP, GRADRESV, GRADRFT and GRADWELL are four SCHEDULE entries typed E100.
        zKeyword = "GRADGRUP"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRADRESV"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRADRFT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRADWELL"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' The keyword GRID is registered under the section name GRID. The keyword string and the
        ' section string are passed separately, so the two being equal has no special handling
        ' here.
        zKeyword = "GRID"
        zSectionName = "GRID"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRIDFILE and GRIDUNIT go to GRID with E100. GRIDOPTS, right after them, goes to RUNSPEC.
        zKeyword = "GRIDFILE"
        zSectionName = "GRID"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRIDUNIT"
        zSectionName = "GRID"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRIDOPTS"
        zSectionName = "RUNSPEC"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRUPFUEL, GRUPGR, GRUPINJE and GRUPLIM are SCHEDULE entries typed E300. The GRUP family
        ' goes on to mix E100, E200 and E300.
        zKeyword = "GRUPFUEL"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPGR"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPINJE"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPLIM"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRUPMAST, GRUPNET and GRUPPROD are typed E200. GRUPRIG, which follows, is typed E100.
        zKeyword = "GRUPMAST"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPNET"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPPROD"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPRIG"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GRUPSALE is typed E300 and GRUPSLAV is typed E200. GRUPTARG and GRUPTREE then return to
        ' E100.
        zKeyword = "GRUPSALE"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPSLAV"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPTARG"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GRUPTREE"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GSATCOMP is typed E300. GSATINJE, GSATPROD and GSEPCOND are typed E100. All four are
        ' SCHEDULE entries.
        zKeyword = "GSATCOMP"
        zSectionName = "SCHEDULE"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSATINJE"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSATPROD"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSEPCOND"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSF"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 2
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GSWINGF, a SCHEDULE entry typed E200, is placed between GSF and GSGR, out of
        ' alphabetical order.
        zKeyword = "GSWINGF"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GSGR and GSGT are PROPS entries typed E300, the last of the GR and GT PROPS pairs in
        ' this letter.
        zKeyword = "GSGR"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSGT"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GSPR, GSPT, GSIR and GSIT are SUMMARY entries typed E100.
        zKeyword = "GSPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GSIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GTMULT is a SCHEDULE entry typed E100, set among SUMMARY entries.
        zKeyword = "GTMULT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GTPR, GTPT, GTPC, GTIR, GTIT and GTIC are six SUMMARY entries typed E100. The C-ending
        ' keywords follow each rate and total pair.
        zKeyword = "GTPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTPC"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTIC"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GTPRFOA, GTPTFOA, GTIRFOA and GTITFOA are SUMMARY entries typed E200, unlike the E100
        ' entries built on the same four stems just above.
        zKeyword = "GTPRFOA"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTPTFOA"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTIRFOA"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTITFOA"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GTPRSUR, GTPTSUR, GTIRSUR and GTITSUR repeat the four-stem pattern with a SUR suffix,
        ' again as SUMMARY entries typed E200.
        zKeyword = "GTPRSUR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTPTSUR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTIRSUR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GTITSUR"
        zSectionName = "SUMMARY"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GUIDECAL is typed E200 and GUIDERAT is typed E100. Both are SCHEDULE entries.
        zKeyword = "GUIDECAL"
        zSectionName = "SCHEDULE"
        zDataType = "E200"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GUIDERAT"
        zSectionName = "SCHEDULE"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GVPR, GVPRL, GVPT, GVIR, GVIRL and GVIT are SUMMARY entries typed E100. Here the rates
        ' have L variants and the totals have none.
        zKeyword = "GVPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GVPRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GVPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GVIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GVIRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GVIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWCT and GWCTH are SUMMARY entries typed E100.
        zKeyword = "GWCT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWCTH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWGIR and GWGIT are PROPS entries typed E300, while the similar GWGPR and GWGPT that
        ' follow are SUMMARY entries.
        zKeyword = "GWGIR"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWGIT"
        zSectionName = "PROPS"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWGPR and GWGPT are SUMMARY entries typed E300.
        zKeyword = "GWGPR"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWGPT"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWGR and GWGRH start the final run of SUMMARY entries typed E100.
        zKeyword = "GWGR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWGRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWIR, GWIRH and GWIRL, then GWIT and GWITH, follow the same base, H and L variant
        ' pattern used by the gas injection entries.
        zKeyword = "GWIR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWIRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWIRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWIT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWITH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWPI and GWPP are SUMMARY entries typed E100.
        zKeyword = "GWPI"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWPP"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GWPR, GWPRH and GWPRL, then GWPT and GWPTH, are SUMMARY entries typed E100.
        zKeyword = "GWPR"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWPRH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWPRL"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWPT"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GWPTH"
        zSectionName = "SUMMARY"
        zDataType = "E100"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GXMF"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        zKeyword = "GYMF"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        ' GZMF is the last call. The qExists value it leaves behind is the one copied into qOK.
        zKeyword = "GZMF"
        zSectionName = "SUMMARY"
        zDataType = "E300"
        zonLoad = 1
        addToDictionary(zKeyword, zSectionName, zDataType, zDictionary_AG, NumKeyWords_G, qExists, zonLoad)

        iAlpha_AG(6, 1) = NumKeyWords_G

        ' This runs only when all 258 calls finished without an error. Even then, qOK takes its
        ' value from qExists as left by the final call, not from any combined result.
        qOK = qExists
' Both the normal path and the error path leave the routine through this label.
ExitSub:
        Exit Sub
EndSub:
        Resume ExitSub
    End Sub

End Module
