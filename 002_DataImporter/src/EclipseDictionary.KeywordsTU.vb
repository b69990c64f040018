' Registers the simulator keywords that begin with T and with U in the shared keyword dictionary,
' with one addToDictionary call per keyword passing a name, a section, a simulator string and an
' integer argument. Both routines append to EclipseDictionaryGlobals.zDictionary_AG while
' EclipseDictionaryGlobals.NumKeyWords_G carries the running count. Each routine records that
' count after the first and after the last entry of its letter in iAlpha_AG: row 19 for T and row
' 20 for U, counting A as row 0. This gives each letter a bounded block of entries. Each routine
' reports through its ByRef flag and stops at its first runtime error, leaving the flag False.
Partial Module EclipseDictionary

    ''' <summary>
    ''' The bounds in row 19 are plain snapshots of NumKeyWords_G. They mark exactly the T entries
    ''' only if nothing else appends to the dictionary while this routine runs.
    ''' </summary>
    Private Sub addEclipseKeywords_T(ByRef qOK As Boolean)

        ' The same local variable is passed to every addToDictionary call, so only the value it
        ' holds after the final call reaches qOK.
        Dim qNotUsed As Boolean
        ' Cleared first because an error jumps past the assignment at the end, and the caller must
        ' then see False.
        qOK = False

        ' Any runtime error in a call or an array write transfers to L1. The keywords after the
        ' failing one are not added, and the end bound in row 19 is not written.
        On Error GoTo L1

        'Initialize First index
        addToDictionary("TABDIMS", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' The start bound is taken after TABDIMS is added, so it already includes that entry. For
        ' example, if the count was 480 beforehand and the call adds one entry, the bound reads
        ' 481, the position of TABDIMS when positions count from 1.
        EclipseDictionaryGlobals.iAlpha_AG(19, 0) = EclipseDictionaryGlobals.NumKeyWords_G
        addToDictionary("TBASIS", "GRID", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TBLK", "SOLUTION", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TBOIL", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TBOILS", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCBDIMS", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCPU", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCPUDAY", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCPUTS", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCRIT", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCRITDET", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCRITS", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TCRITSDE", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TELAPTS", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' TELAPLIN is appended after TELAPTS, so entries inside a letter's block are not strictly
        ' sorted. The bounds still cover them, because they depend only on the counts taken before
        ' and after the whole sequence.
        addToDictionary("TELAPLIN", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TELAPDAY", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TEMP", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' TEMPI passes 1001 as the last argument, as do several GRID, EDIT and REGIONS entries
        ' below. Other region keywords such as THERMNUM pass 1000. The value is handed to
        ' addToDictionary unchanged, and any meaning it has is decided there.
        addToDictionary("TEMPI", "SOLUTION", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TEMPTVD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' TEMPVD passes 2, as do TRACEKP, TRADS, TRDCY, TRDIF and TVDP. Entries not named in these
        ' comments pass 1.
        addToDictionary("TEMPVD", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 2)
        addToDictionary("THCONMF", "GRID", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("THCONR", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("THCONSF", "GRID", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("THERMAL", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("THERMEX1", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("THERMNUM", "REGIONS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1000)
        addToDictionary("THPRES", "SOLUTION", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("THPRESFT", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("THTABB", "REGIONS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1000)
        addToDictionary("TIGHTEN", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TIGHTENP", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TIME", "SCHEDULE", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TIMESTEP", "SUMMARY", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TITLE", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TLMIXPAR", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TNUM", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1000)
        addToDictionary("TOLCRIT", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TOPS", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TOPT", "SCHEDULE", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRACER", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' TRACEKP follows TRACER rather than preceding it. Insertion order is what places each
        ' entry in the dictionary, so the block keeps this order.
        addToDictionary("TRACEKP", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 2)
        addToDictionary("TRACERS", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRACK", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRACKREG", "REGIONS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1000)
        addToDictionary("TRACTVD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRANGE", "SCHEDULE", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRANGL", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' TRADS is among the entries tagged E200 rather than E100 or E300. The simulator string is
        ' passed through as given.
        addToDictionary("TRADS", "PROPS", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 2)
        addToDictionary("TRANR", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TRANTHT", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TRANX", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TRANY", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TRANZ", "EDIT", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TRCOEF", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRDCY", "PROPS", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 2)
        addToDictionary("TRDIF", "PROPS", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 2)
        addToDictionary("TRDIS", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TREF", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TREFS", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TREFT", "PROPS", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRKPF", "REGIONS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1001)
        addToDictionary("TRNHD", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TRROCK", "PROPS", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)

        ' The entries resume after a blank line with no change to the count or the bounds, so
        ' TSCRIT continues the same contiguous T block.
        addToDictionary("TSCRIT", "SCHEDULE", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TSTEP", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TUNING", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TUNINGDP", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TUNINGH", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TUNINGL", "SCHEDULE", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("TUNINGS", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)


        ' TVDP and TZONE are the last two entries before the end bound is captured. Anything
        ' appended after that line would fall outside row 19's range.
        addToDictionary("TVDP", "SOLUTION", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 2)
        addToDictionary("TZONE", "PROPS", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)

        'Finalize alphabet
        EclipseDictionaryGlobals.iAlpha_AG(19, 1) = EclipseDictionaryGlobals.NumKeyWords_G

        ' qOK is True only if qNotUsed is True after the final addToDictionary call. Values left
        ' by earlier calls are not checked separately.
        qOK = qNotUsed
' Both the normal path and the error path leave the routine through this label.
L0:
        Exit Sub
' Resume L0 clears the pending error and jumps to the exit, so no error reaches the caller. The
' only sign of failure is qOK left at False, and row 19 may then hold a start bound without a
' matching end bound.
L1:
        Resume L0

    End Sub
    ''' <summary>
    ''' Follows the same pattern as the T routine, for the U keywords, with the count snapshots
    ''' stored in row 20 of iAlpha_AG. It has the same error behaviour: it stops at the first error,
    ''' skips the remaining entries and leaves qOK False.
    ''' </summary>
    Private Sub addEclipseKeywords_U(ByRef qOK As Boolean)

        ' This flag is shared by all nine calls, so only its state after the UDQ call is reported
        ' back.
        Dim qNotUsed As Boolean
        ' Set before any work so that the error path, which skips the final assignment, still
        ' leaves the caller with False.
        qOK = False

        ' An error in any call below jumps to L1. The end bound in row 20 is then left unwritten,
        ' and later U keywords are not registered.
        On Error GoTo L1

        'Initialize Alphabet pointers
        addToDictionary("UNCODHMD", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' The start bound for U is the count after UNCODHMD is added, mirroring row 19 for T. If
        ' the count was 600 beforehand and the call adds one entry, this stores 601.
        EclipseDictionaryGlobals.iAlpha_AG(20, 0) = EclipseDictionaryGlobals.NumKeyWords_G
        addToDictionary("UNIFIN", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("UNIFOUT", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("UNIFOUTS", "RUNSPEC", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("UNIFSAVE", "RUNSPEC", "E300", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("USECUPL", "SCHEDULE", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("USEFLUX", "SCHEDULE", "E200", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        addToDictionary("USENOFLO", "GRID", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)
        ' UDQ is appended after USENOFLO rather than in alphabetical place. Because row 20's end
        ' bound is read only after this call, UDQ still lies inside the U block.
        addToDictionary("UDQ", "SCHEDULE", "E100", EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, qNotUsed, 1)

        'Finalize alphabet
        EclipseDictionaryGlobals.iAlpha_AG(20, 1) = EclipseDictionaryGlobals.NumKeyWords_G

        ' As in the T routine, the result reflects only the last value of qNotUsed, not a
        ' combination over all nine calls.
        qOK = qNotUsed
L0:
        Exit Sub
' Clears the error and jumps to the exit with qOK still False, so the caller sees the failure only
' through the flag.
L1:
        Resume L0

    End Sub

End Module
