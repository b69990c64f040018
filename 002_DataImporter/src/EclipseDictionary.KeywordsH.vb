' Loads a fixed list of keywords, each beginning with H, into the shared dictionary through 107
' calls to addToDictionary, one per record. Every record sets a keyword, a section name, a
' subsection label, an enumerated-values flag and an array-class flag, then passes them along with
' zDictionary_AG and NumKeyWords_G. Row 7 of iAlpha_AG takes NumKeyWords_G twice: right after the
' first record and again after the last, so the two cells bracket this block. The ByRef qOK result
' reports whether the whole list ran without a runtime error.
Partial Module EclipseDictionary

#Region "HISTORY Matching Entries"

    ''' <summary>
    ''' Takes no input besides qOK and returns nothing else; its work lands entirely in the shared
    ''' dictionary, the counter and iAlpha_AG. qOK ends True only when control reaches the final
    ''' assignment without a runtime error, so a caller that ignores qOK cannot tell a full load
    ''' from one cut short.
    ''' </summary>
    Private Sub addEclipseKeywords_H(ByRef qOK As Boolean)
        ' All five locals are set in full on each record line before its call, so no value carries
        ' from one record into the next; a new record that left out one assignment would quietly
        ' reuse whatever the previous line set.
        Dim bEnumeratedValues As Boolean
        Dim zKeyWord As String, zSection As String, zSubSection As String
        ' In this block iArrayClassFlag only ever takes 1 or 1001, and bEnumeratedValues is False
        ' on every record, so the enumerated flag separates no entries here.
        Dim iArrayClassFlag As Integer

        ' Cleared first so that every way out other than the final assignment, including the error
        ' path, leaves the caller seeing failure rather than a True left over from an earlier
        ' call.
        qOK = False
        ' From here on any runtime error, whether raised inside addToDictionary or by an
        ' out-of-range index into iAlpha_AG, jumps to L1 instead of reaching the caller.
        On Error GoTo L1

        'These entries are from the ECLIPSE Reference Manual: December 2012
        'Each record includes, KEYWORD, SECTION, MODULE, DEFAULT, ARRAY-CLASS (Qualifier), ENUMERATED VALUES
        'Multiple records need to exist for cases in which there are more than one qualifier value/case

        'added in 2013.1
        zKeyWord = "HALFTRAN" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        ' HALFTRAN must stay the first record, because the next line samples the counter
        ' immediately after this call; inserting a record above it would shift what iAlpha_AG(7,
        ' 0) captures.
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        ' First cell of row 7, written after the first record rather than before it, so it holds
        ' the counter as it stands once addToDictionary has handled HALFTRAN. If an error occurs
        ' later, this cell is already updated while iAlpha_AG(7, 1) keeps its previous value, so
        ' the pair can disagree after a failed run.
        iAlpha_AG(7, 0) = NumKeyWords_G

        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HASGLPC" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        ' Each keyword from here through HASWLPC is added twice, once under PROPS and once under
        ' REGIONS, with the same subsection and flag, so a lookup by keyword alone can meet two
        ' records and needs the section to tell them apart. Every keyword that appears under two
        ' sections in this block carries flag 1001.
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASGLPC" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASOGCR" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASOGCR" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASOWCR" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASOWCR" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HASWL and HASWLPC keep the same PROPS/REGIONS pairing as the three keywords above;
        ' dropping either half of a pair would leave the keyword registered in only one section.
        zKeyWord = "HASWL" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASWL" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASWLPC" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HASWLPC" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HEAT and HEATCRT are both GRID records under the same subsection label but differ in
        ' flag, 1 against 1001, so the flag is not decided by section or subsection alone.
        zKeyWord = "HEAT" : zSection = "GRID" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HEATCRT" : zSection = "GRID" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' Three single-section records with flag 1, one in RUNSPEC and two in SCHEDULE; the list
        ' is grouped by keyword, not by section.
        zKeyWord = "HEATDIMS" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HEATER" : zSection = "SCHEDULE" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HEATERL" : zSection = "SCHEDULE" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' The five HEATT* records from here through HEATTZ go to EDIT only, each with flag 1001
        ' and no second section.
        zKeyWord = "HEATTR" : zSection = "EDIT" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HEATTHT" : zSection = "EDIT" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HEATTX" : zSection = "EDIT" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HEATTY" : zSection = "EDIT" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HEATTZ" : zSection = "EDIT" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HEATVAP and its two suffixed variants are separate keywords, each given its own record
        ' and its own call.
        zKeyWord = "HEATVAP" : zSection = "PROPS" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HEATVAPE" : zSection = "PROPS" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HEATVAPS" : zSection = "PROPS" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'changed from E200 to E100 in Eclipse 2010.1
        zKeyWord = "HMAQUCT" : zSection = "SOLUTION" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        ' HMAQUCT and HMAQUFET both sit in SOLUTION with flag 1, and neither is paired with a
        ' second section.
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added in 2013.1
        zKeyWord = "HMAQUFET" : zSection = "SOLUTION" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'changed from E200 to E100 in Eclipse 2010.1
        zKeyWord = "HMAQUNUM" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        ' HMAQUNUM, HMDIMS and HMFAULTS are single records with flag 1 spread over GRID, RUNSPEC
        ' and GRID, again showing the grouping by keyword.
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMDIMS" : zSection = "RUNSPEC" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMFAULTS" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' The fourteen calls from here to HMKRWR cover seven keywords, each registered under both
        ' PROPS and REGIONS with flag 1001 and subsection E100; every pair keeps the same order,
        ' PROPS first.
        zKeyWord = "HMKRG" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRG" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRGR" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRGR" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRO" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRO" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRORG" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRORG" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRORW" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRORW" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRW" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRW" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRWR" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMKRWR" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        ' HMMLAQUN is a lone GRID record with flag 1, set between the HMKR* pairs and the HMML*
        ' records that follow.
        zKeyWord = "HMMLAQUN" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added in 2013.1
        zKeyWord = "HMMLCTAQ" : zSection = "SOLUTION" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        ' HMMLCTAQ and HMMLFTAQ join HMAQUCT and HMAQUFET as SOLUTION records with flag 1.
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        'added in 2013.1
        zKeyWord = "HMMLFTAQ" : zSection = "SOLUTION" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HMMLTXY and HMMLTRTH are each registered under GRID and EDIT rather than PROPS and
        ' REGIONS; the list is not strictly sorted here, since HMMLTXY comes before HMMLTRTH.
        zKeyWord = "HMMLTXY" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMLTXY" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMLTRTH" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMLTRTH" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' The four HMMLTP* keywords are GRID-only with flag 1001, unlike the HMMLTXY and HMMLTRTH
        ' pairs just above, which also appear under EDIT.
        zKeyWord = "HMMLTPX" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMLTPXY" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMLTPY" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMLTPZ" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HMMMREGT, HMMROCK and HMMROCKT are single records with flag 1; HMMROCK and HMMROCKT are
        ' different strings from HMROCK and HMROCKT further down, which carry another subsection
        ' label.
        zKeyWord = "HMMMREGT" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMROCK" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMROCKT" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' From HMMULTPV to HMMULTZ most keywords come as GRID/EDIT pairs with flag 1001; the
        ' exceptions are HMMULRGT, which has flag 1, and HMMULTSG, which is GRID only.
        zKeyWord = "HMMULTPV" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTPV" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMULRGT" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMULTFT" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTFT" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMULTR" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTR" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HMMULTSG gets no EDIT record, unlike its neighbours HMMULTR and HMMULTTH, so this block
        ' gives it nothing under EDIT.
        zKeyWord = "HMMULTSG" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMULTTH" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTTH" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HMMULTX, HMMULTY and HMMULTZ are three parallel GRID/EDIT pairs that differ only in the
        ' keyword string.
        zKeyWord = "HMMULTX" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTX" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMULTY" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTY" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMMULTZ" : zSection = "GRID" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMMULTZ" : zSection = "EDIT" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HMPCG" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMPCG" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMPCW" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HMPCW" : zSection = "REGIONS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HMPERMX through HMPRMXY are REGIONS-only records with flag 1001; unlike the HMKR*
        ' keywords they have no PROPS twin.
        zKeyWord = "HMPERMX" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMPERMY" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMPERMZ" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMPORVM" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMPRMXY" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HMROCK" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HMROCKT" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HMRREF" : zSection = "PROPS" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' HMSIGMA follows the REGIONS-only, flag 1001 pattern of the HMPERM* records.
        zKeyWord = "HMSIGMA" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'changed from E200 to E100 in Eclipse 2010.1
        zKeyWord = "HMTRANR" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        'changed from E200 to E100 in Eclipse 2010.1
        zKeyWord = "HMTRANX" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        'changed from E200 to E100 in Eclipse 2010.1
        zKeyWord = "HMTRANY" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        zKeyWord = "HMTRNXY" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'changed from E200 to E100 in Eclipse 2010.1
        zKeyWord = "HMTRANZ" : zSection = "REGIONS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1001
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HMWPIMLT" : zSection = "SCHEDULE" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        'added so LGR could be entered as an INCLUDE file
        zKeyWord = "HOST" : zSection = "GRID" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' The remaining fourteen records, HRFIN to HZFIN, are all single-section entries with flag
        ' 1, spread over GRID, RUNSPEC and PROPS under three subsection labels.
        zKeyWord = "HRFIN" : zSection = "GRID" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HTFIN" : zSection = "GRID" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HWELLS" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HXFIN" : zSection = "GRID" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYDRO" : zSection = "PROPS" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYFIN" : zSection = "GRID" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYKR" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        ' HYMOBGDR and HYSTCHK are the only E100 records in this final run; the rest use E300 or
        ' E200.
        zKeyWord = "HYMOBGDR" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYPC" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYST" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYSTCHK" : zSection = "PROPS" : zSubSection = "E100" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYSTJ" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        zKeyWord = "HYSTK" : zSection = "RUNSPEC" : zSubSection = "E300" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)
        ' HZFIN must remain the last record, because the next line samples the counter; a record
        ' added after this call would fall outside the range captured in row 7 of iAlpha_AG.
        zKeyWord = "HZFIN" : zSection = "GRID" : zSubSection = "E200" : bEnumeratedValues = False : iArrayClassFlag = 1
        addToDictionary(zKeyWord, zSection, zSubSection, zDictionary_AG, NumKeyWords_G, bEnumeratedValues, iArrayClassFlag)

        ' Second cell of row 7, taken after all 107 calls. The gap between the two cells reflects
        ' what the 106 calls after HALFTRAN did to NumKeyWords_G; for example, if each call added
        ' exactly one record and iAlpha_AG(7, 0) read 400, this cell would read 506. It is reached
        ' only when no error occurred, so after a failure it still holds its earlier value.
        iAlpha_AG(7, 1) = NumKeyWords_G
        ' Set only here, after the second snapshot, so True means every record call and both cells
        ' of row 7 completed in this run.
        qOK = True

L0:
        ' Exit Sub keeps the normal path from running into L1; a Resume reached with no active
        ' error would itself raise a runtime error.
        Exit Sub
L1:
        ' Resume L0 clears the pending error and leaves through Exit Sub, so no exception reaches
        ' the caller and qOK stays False; nothing here undoes the records added before the fault.
        Resume L0

    End Sub
#End Region
End Module
