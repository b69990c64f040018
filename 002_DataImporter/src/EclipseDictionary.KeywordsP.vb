' Registers each keyword beginning with P in the shared keyword table by calling addToDictionary
' once per keyword, passing the keyword's name, a section name, a code string, the table
' zDictionary_AG, the counter NumKeyWords_G, the flag qAdded and an integer. The value of
' NumKeyWords_G right after the first call is stored in iAlpha_AG(15, 0), and its value after the
' last call is stored in iAlpha_AG(15, 1), so that pair brackets this group of keywords. Any
' run-time error jumps to the handler, which leaves qOK False.
Partial Module EclipseDictionary
    ''' <summary>
    ''' qOK is the only result passed back to the caller; it is True only when the whole list runs
    ''' without an error and the last call leaves qAdded True.
    ''' </summary>
    Private Sub addEclipseKeywords_P(ByRef qOK As Boolean)
        ' A single flag is reused for every call, so after each call it holds only that call's
        ' result. Earlier results are never combined into qOK.
        Dim qAdded As Boolean
        ' qOK is cleared before any work is done, so an early exit through the error handler
        ' reports failure without setting it anywhere else.
        qOK = False
        ' Every statement that follows runs under this handler, so an error in any call skips the
        ' remaining keywords and both later assignments.
        On Error GoTo ErrorHandler

        ' PARACHOR must stay the first call, because the marker on the next line captures the
        ' counter's value right after this entry.
        addToDictionary("PARACHOR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        ' This is the lower marker for the group. It reads NumKeyWords_G after the PARACHOR call,
        ' so its value depends on how addToDictionary changes the counter for that entry.
        iAlpha_AG(15, 0) = NumKeyWords_G
        addToDictionary("PARALLEL", "RUNSPEC", "E200", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PARAOPTS", "GRID", "E200", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PARTTRAC", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PATHS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        ' The last argument takes only the values 1, 2, 1000 and 1001 in this routine; what each
        ' value selects is decided inside addToDictionary.
        addToDictionary("PBUB", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PBVD", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PCG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PCRIT", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PCRITDET", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PCRITS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PCRITSDE", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PCW", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PDEW", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PDIVX", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PDIVY", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PDVD", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEBI", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PECOEFS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PEDERSEN", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PEDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PEGTAB0", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB1", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB2", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB3", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB4", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB5", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB6", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEGTAB7", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB0", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB1", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB2", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB3", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB4", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB5", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB6", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PEKTAB7", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        ' PENUM is one of the entries passed 1000, as are PINCHNUM, PMANUM and PVTNUM, and all
        ' four are filed under REGIONS.
        addToDictionary("PENUM", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1000)
        addToDictionary("PERMAVE", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        ' Entries are not kept in strict alphabetical order here (PERMMF comes before PERMI), so
        ' the position of a call determines only which side of the two markers it falls on.
        addToDictionary("PERMMF", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMI", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMJ", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMK", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMR", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMSTAB", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PERMTHT", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMX", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMXX", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMXY", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMY", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMYY", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMYZ", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMZ", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMZX", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PERMZZ", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PETOPTS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PICOND", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PIMTDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PIMULTAB", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PINCH", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PINCHNUM", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1000)
        addToDictionary("PINCHOUT", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PINCHREG", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PINCHXY", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PLYADS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PLYMAX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PLYROCK", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PLYSHEAR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PLYVISC", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PLYVISCS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PMANUM", "REGIONS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1000)
        addToDictionary("PMAX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PMISC", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("POISSONR", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("POLYMER", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PORO", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PORV", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PPCWMAX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PRCORR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PREF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PREFS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PREFT", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PRESSURE", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1001)
        addToDictionary("PRIORITY", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PROPFLOW", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PROPS", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PRORDER", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PRVD", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PSEUDOS", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PSEUPRES", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PSPLITX", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PSPLITY", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PSSTA", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PVCDO", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVCO", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVDG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVDO", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVDS", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVTG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        ' The hyphen in this name is passed through unchanged; nothing in this routine normalises
        ' or validates keyword text.
        addToDictionary("PVT-M", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAdded, 1)
        addToDictionary("PVTNUM", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 1000)
        addToDictionary("PVTO", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVTW", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        addToDictionary("PVTWSALT", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        ' A new P keyword must be added between the two iAlpha_AG assignments to fall inside the
        ' recorded span. If each call raised NumKeyWords_G by one and the lower marker were 500,
        ' the 104 calls after PARACHOR would leave the upper marker at 604.
        addToDictionary("PVZG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAdded, 2)
        ' This is the upper marker for the group. It is only reached if no error occurred, so
        ' after a failure iAlpha_AG(15, 1) keeps whatever value it held before.
        iAlpha_AG(15, 1) = NumKeyWords_G

        ' qOK copies the flag as it stands after the PVZG call; a False from any earlier call in
        ' the list does not reach the caller.
        qOK = qAdded
' Both the normal path and the error path leave the routine through this label.
ExitHere:
        Exit Sub

' Resume clears the error state and sends control to ExitHere, so the caller sees no exception.
' Keywords registered before the failing call remain in zDictionary_AG, and qOK stays False.
ErrorHandler:
        Resume ExitHere

    End Sub

End Module
