' Fills the shared keyword dictionary with keywords that begin with N, each tagged with a section
' name such as RUNSPEC or SCHEDULE, a code such as E100, E200 or E300, and a trailing number.
' Every entry goes through addToDictionary into zDictionary_AG, with NumKeyWords_G as the running
' counter. The counter is captured in row 13 of iAlpha_AG twice: after the first entry and after
' the last, so callers can find where this block sits. The success flag is handed back only if the
' whole run finishes without a runtime error.
Partial Module EclipseDictionary

    ''' <summary>
    ''' Reports through qOK rather than a return value. qOK starts False and changes only at the
    ''' very end, so a caller reading it after an error sees False.
    ''' </summary>
    Private Sub addEclipseKeywords_N(ByRef qOK As Boolean)
        ' Receives each call's outcome in turn and is neither reset nor checked between calls, so
        ' only its state after the final call is passed on.
        Dim qSuccess As Boolean
        qOK = False

        ' Any runtime error in the calls below jumps to ErrHandler, which resumes at EndSub and
        ' exits without reaching the assignments to iAlpha_AG(13, 1) and qOK.
        On Error GoTo ErrHandler
        ' NARROW must stay the first call, because the next line records the counter right after
        ' it to mark the start of this block.
        Call addToDictionary("NARROW", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        ' Holds NumKeyWords_G as it stands after NARROW is added. If a keyword is inserted ahead
        ' of NARROW, move this line so it still follows the first add.
        iAlpha_AG(13, 0) = NumKeyWords_G
        ' Every call below shares the same dictionary, counter and success flag. Only the keyword,
        ' section, code and last argument change.
        Call addToDictionary("NCOMPS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NCONSUMP", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NEI", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NETBALAN", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NETCOMPA", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NETWORK", "RUNSPEC", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NEWTON", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NEWTRAN", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NEXT", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NEXTSTEP", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NEXTSTPL", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NGASREM", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        ' Passes 1000 as the last argument where the other entries pass 1. NTG further down passes
        ' 1001, and these two are the only entries here with a value other than 1.
        Call addToDictionary("NINENUM", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1000)
        Call addToDictionary("NINEPOIN", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NINEXY", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NINEYZ", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NLINEARS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NMATOPTS", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NMATRIX", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NNC", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NNCGEN", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOAIMLGR", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOCASC", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOCIRCLE", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NODEPROP", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NODPCO", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NODPCDT", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NODPPM", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        ' A keyword valid in more than one section gets one call per section. NODPPM is registered
        ' for RUNSPEC and for GRID as two separate entries, and each one adds to the count.
        Call addToDictionary("NODPPM", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        ' NOECHO is entered once for each of eight sections, from RUNSPEC through SCHEDULE. NOWARN
        ' below follows the same eight-section pattern.
        Call addToDictionary("NOECHO", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOECHO", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOFREEZE", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOGGF", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOHMD", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOHMO", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOHYKR", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOHYPC", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOHYST", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOINSPEC", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOMIX", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOMONITO", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOMONITO", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NONNC", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOPC9", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NORSM", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NORSSPEC", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOSIM", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOSIM", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARN", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NOWARNEP", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NPROCX", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NPROCY", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NRFIN", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NRSOUT", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NSTACK", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NTFIN", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NTG", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1001)
        Call addToDictionary("NUMRES", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NUPCOL", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NWATREM", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NXFIN", "GRID", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        Call addToDictionary("NYFIN", "GRID", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)
        ' NZFIN is the last entry. A new N keyword must be added before the closing capture of the
        ' counter, or it falls outside the recorded range.
        Call addToDictionary("NZFIN", "GRID", "E200", zDictionary_AG, NumKeyWords_G, qSuccess, 1)

        ' Captures the counter after the last of the 77 calls, closing the range opened in
        ' iAlpha_AG(13, 0). This line runs only when no error occurred.
        iAlpha_AG(13, 1) = NumKeyWords_G
        ' Passes on qSuccess as the final call left it. If an error skipped this line, qOK stays
        ' False from the start of the routine.
        qOK = qSuccess
EndSub:
        Exit Sub
ErrHandler:
        ' Resume clears the pending error and continues at EndSub, so the routine returns normally
        ' instead of raising the error to its caller.
        Resume EndSub
    End Sub

End Module
