' Registers simulator keywords that begin with B into the shared keyword dictionary, using one
' addToDictionary call per pair of keyword and section name. Each call is tagged with one of three
' strings: E100, E200 or E300. The dictionary zDictionary_AG, the counter NumKeyWords_G and the
' flag bMessages are passed to every call. The counter is copied into row 1 of iAlpha_AG right
' after the first entry and again after the last, so those two values bracket this batch. A ByRef
' flag tells the caller whether every call ran without a runtime error.
Partial Module EclipseDictionary

    ''' <summary>
    ''' qOK comes back True only when execution reaches the line after the last registration. Any
    ''' runtime error before that point leaves it False. A caller should check it before relying on
    ''' the dictionary or on iAlpha_AG(1, 1), because a failure part way through can leave some B
    ''' keywords already added and the closing count never written.
    ''' </summary>
    Private Sub addEclipseKeywords_B(ByRef qOK As Boolean)

        ' Declared here but never set in this routine, so it starts at the Boolean default of
        ' False. The same variable is handed to every addToDictionary call below.
        Dim bMessages As Boolean

        ' Cleared first so that an early exit through Err_section leaves the caller holding False
        ' rather than whatever value it passed in.
        qOK = False
        ' From here on, any runtime error jumps to Err_section, including one raised inside
        ' addToDictionary and not handled there. That skips every remaining registration, the
        ' closing count and the success flag.
        On Error GoTo Err_section

        ' This is the only registration made before the opening capture on the next line. A
        ' keyword inserted above this call would therefore be counted before the recorded start of
        ' the batch.
        addToDictionary("BDENSITY", "GRID", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' Records NumKeyWords_G as it stands after the first B entry, paired with iAlpha_AG(1, 1)
        ' at the end. For example, suppose the counter reads 40 here and rises by one per accepted
        ' call. The closing value would then be 40 plus the number of later calls accepted. New B
        ' keywords belong between these two captures.
        iAlpha_AG(1, 0) = NumKeyWords_G

        ' Most entries in this batch are SUMMARY entries. Every call passes the same dictionary,
        ' counter, flag and final argument of 1, and varies only the keyword, the section name and
        ' the tag string.
        addToDictionary("BAPI", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BBGAS", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BBOIL", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BBWAT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BCGC", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BCSC", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BCIP", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BCAD", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BCCN", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BDENG", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BDENO", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BDENW", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BDMG", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BDMO", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BFMISC", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BFUGG", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BFUGO", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' BGGI is filed under PROPS although it sits among SUMMARY lines, and BOGI further down is
        ' treated the same way. Only the section argument sets this, not the keyword's position in
        ' the list.
        addToDictionary("BGGI", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        addToDictionary("BGSAT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGI", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGIP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGIPL", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGIPU", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGVIS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGDEN", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRI", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' A keyword with a trailing minus sign is a different string from its unsigned form, so
        ' each such pair takes two separate calls. The minus is part of the key passed in.
        addToDictionary("BGKRI-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        addToDictionary("BGKRJ", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRJ-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRK", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRK-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRR-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRT-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRX", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRX-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRY", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRY-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRZ", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGKRZ-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        ' This run carries the E300 tag, while the BGKR lines just above carry E100. The tag is
        ' given per call, so lines that sit together do not share a tag, and a copied line needs
        ' its tag checked.
        addToDictionary("BGMCG", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMCO", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMCW", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMGD", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMGT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMOD", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMOT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMRV", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        addToDictionary("BGMWD", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGMWT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGPC", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGPR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGPV", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGTRP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGTPD", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BGTRP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BHPV", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        ' The entries from BIC to BIOTCTAB switch among PROPS, RUNSPEC and GRID within a few
        ' lines. This shows that the section name is chosen per keyword rather than per block.
        addToDictionary("BIC", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BICAQ1", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BICAQ2", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BICAQ3", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BICS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BIGMODEL", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BIOTC", "GRID", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BIOTCTAB", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BJV", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        addToDictionary("BKRG", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BKRO", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BKRW", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BLACKOIL", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BMLSC", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BMWAT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BNSAT", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BNIP", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOGI", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        ' This block follows the same sixteen-call pattern as the BGKR block and the BWKR block
        ' further down. The suffix letters I, J, K, R, T, X, Y and Z each appear once without and
        ' once with a trailing minus.
        addToDictionary("BOKRI", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRI-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRJ", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRJ-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRK", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRK-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRR-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRT-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRX", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRX-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRY", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRY-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRZ", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKRZ-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        addToDictionary("BOSAT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOIP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOIPL", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOIPG", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOPV", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOVIS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BODEN", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOKR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' BOUNDARY is registered here for five section names, and BOX for six just below. The
        ' keyword string alone is therefore not unique among these calls; each pair of keyword and
        ' section is its own registration. Removing one line removes only the call for that
        ' section.
        addToDictionary("BOUNDARY", "GRID", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOUNDARY", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOUNDARY", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOUNDARY", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOUNDARY", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' Unlike BOUNDARY, BOX is also registered for PROPS, so the two lists of section names
        ' differ by that one entry.
        addToDictionary("BOX", "GRID", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOX", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOX", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOX", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BOX", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        addToDictionary("BPORV", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPORVT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPPC", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPPG", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPPO", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPPW", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPRESSURE", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPSAT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BPVDP", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' BRANPROP is the only keyword in this batch filed under SCHEDULE alone, and it carries
        ' the E200 tag.
        addToDictionary("BRANPROP", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BRINE", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BRPV", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BRS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BRV", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BSCN", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BSIP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BSTEN", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BSVOL", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        ' These ten longer keywords end in FOA or SUR. Every one is a SUMMARY entry with the E200
        ' tag.
        addToDictionary("BTADSFOA", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTDCYFOA", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTMOBFOA", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTIPTFOA", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTCNFFOA", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTHLFFOA", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTCNFSUR", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTIPTFSUR", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTADSUR", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTCASUR", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        ' BTADS and BTDCY carry E200, while the BTCN and BTIP entries that follow carry E100. The
        ' tag changes in the middle of this group.
        addToDictionary("BTADS", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTDCY", "SUMMARY", "E200", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTCNF", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTCNS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTIPT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTIPF", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BTIPS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)

        ' The tags keep switching here: the BV and BX entries carry E300, and the BW entries
        ' between them carry E100. Grouping by first letters does not predict the tag.
        addToDictionary("BVGAS", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BVMF", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BVOIL", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BVWAT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWSAT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWIP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWPC", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWPR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWVIS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWDEN", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' This is the third directional set, matching the BGKR and BOKR blocks in suffix letters
        ' and in its mix of plain and minus-suffixed keys.
        addToDictionary("BWKRI", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRI-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRJ", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRJ-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRK", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRK-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRR-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRT-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRX", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRX-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRY", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRY-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRZ", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWKRZ-", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BWPV", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' These E300 SUMMARY entries are the last registrations in the batch. Any keyword added
        ' after the closing capture on the next line would fall outside the recorded range.
        addToDictionary("BXGAS", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BXMF", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BXWAT", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        addToDictionary("BYMF", "SUMMARY", "E300", zDictionary_AG, NumKeyWords_G, bMessages, 1)
        ' Stores the counter as it stands after the last B entry. This line runs only if no call
        ' above raised an error. After a failed run, iAlpha_AG(1, 1) keeps whatever value it held
        ' before this routine started.
        iAlpha_AG(1, 1) = NumKeyWords_G

        ' Set only after every registration and both captures have run. It is the single signal
        ' that the whole batch completed.
        qOK = True
' Normal completion falls through to this label. The error path also returns here through Resume,
' so both paths leave by the same exit.
Exit_section:
        Exit Sub

Err_section:
        ' Resume clears the pending error and continues at Exit_section, so the routine returns
        ' without raising and qOK stays False. The error number and description are not kept or
        ' reported here; the caller sees only the False flag.
        Resume Exit_section

    End Sub

End Module
