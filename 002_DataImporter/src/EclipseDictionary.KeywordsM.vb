' Registers the keywords that begin with M in the shared table zDictionary_AG, making one
' addToDictionary call per keyword and section pair. Each call carries a version label, and some
' carry an extra numeric code. NumKeyWords_G is passed to every call and is read twice into row 12
' of iAlpha_AG: once after the first entry and once after the last, so the two values bracket this
' group's block in the table. Success is returned to the caller only through the ByRef flag qOK.
Partial Module EclipseDictionary

    ''' <summary>
    ''' qOK is the only result. It ends True only when the whole sequence runs without a runtime
    ''' error and qAddOK holds True after the final addToDictionary call.
    ''' </summary>
    Private Sub addEclipseKeywords_M(ByRef qOK As Boolean)

        ' One flag is handed to every addToDictionary call below. At the end, qOK is copied from
        ' whatever value it holds after the last call.
        Dim qAddOK As Boolean

        ' qOK is cleared before any work. The error path skips the final copy from qAddOK, so the
        ' caller sees False whenever the routine stops early.
        qOK = False

        ' From here on, any runtime error, whether from an addToDictionary call or an iAlpha_AG
        ' write, sends control to label 100. The keywords after the failing line are then not
        ' added, and the end bound of row 12 is not written.
        On Error GoTo 100

        ' New M keywords belong between the start-bound and end-bound assignments so that they
        ' land inside the range recorded in row 12.
        addToDictionary("MAPAXES", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        ' The start value is read after MAPAXES has gone in, so it is the NumKeyWords_G value that
        ' already includes that entry. Code reading iAlpha_AG(12, 0) has to match this convention.
        ' Example: if the counter was 200 before this call and the call raised it by one, 201 is
        ' stored.
        iAlpha_AG(12, 0) = NumKeyWords_G '// used to find start points for keywords with same letter
        addToDictionary("MAPUNITS", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MATCORR", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXDPR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXDSO", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXDSW", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXDSG", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXTRANZ", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXVALUE", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        ' A keyword accepted in several sections is registered once per section. MAXVALUE has
        ' three calls here, differing only in the section argument.
        addToDictionary("MAXVALUE", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MAXVALUE", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MEMORY", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGE", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MESSAGES", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("METRIC", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        ' Some entries pass a seventh argument: 1001 here, and 1000 for others such as MISCNUM.
        ' Calls that leave it out get whatever addToDictionary does when it is omitted.
        addToDictionary("MIDS", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MINDZNET", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINNNCT", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINPORV", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINPORV9", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINPV", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINPVV", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MINRV", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINROCKV", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINVALUE", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINVALUE", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MINVALUE", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MISC", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MISCEXP", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MISCIBLE", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MISCNUM", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        ' One keyword can carry a different version label in each section. MISCNUM is E100 under
        ' REGIONS but E200 under SCHEDULE.
        addToDictionary("MISCNUM", "SCHEDULE", "E200", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        addToDictionary("MISCSTR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MISCSTRP", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MISCSTRR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MLANG", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MLANGSLV", "PROPS", "E200", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MLINEARS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MONITOR", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MONITOR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MPFA", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MPFANUM", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        addToDictionary("MPFNNC", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MSFN", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MSUMLINS", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTFLT", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTFLT", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIN", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIPHA", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIPLY", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIPLY", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIPLY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIPLY", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIREG", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIREG", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIREG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIREG", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTIREG", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTMF", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTNUM", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        addToDictionary("MULTOUT", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTOUTS", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTPV", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTPV", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTPV", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTR", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTR", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTR", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        ' A name with a trailing minus is a separate keyword from its unsigned form. Each such
        ' pair here is registered in the same three sections.
        addToDictionary("MULTR-", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTR-", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTR-", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTREGD", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGD", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGH", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGH", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGP", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGP", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGT", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGT", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTREGT", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MULTSAVE", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        ' The order is not strictly alphabetical: MULTTR comes before MULTTHT, and MINRV before
        ' MINROCKV. Only the position between the two bound assignments decides whether an entry
        ' falls inside the group's range.
        addToDictionary("MULTTR", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTHT", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTHT", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTHT", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTHT-", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTHT-", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTHT-", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTTHT", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTX", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTY", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTTZ", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTX", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTX", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTX", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTX-", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTX-", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTX-", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTY", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTY", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTY", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTY-", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTY-", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTY-", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTZ", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTZ", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTZ", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTZ-", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTZ-", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MULTZ-", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        addToDictionary("MW", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MWDETAIL", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        addToDictionary("MWS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)
        ' This is the last entry counted in the group. Anything added after the end-bound
        ' assignment below falls outside the recorded range.
        addToDictionary("MWW", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK)

        ' The end value is read after all 121 additions. With 201 stored as the start and each of
        ' the 120 later calls raising the counter by one, 321 would be stored here.
        iAlpha_AG(12, 1) = NumKeyWords_G '// used to find start points for keywords with same letter
        ' This is reached only when no error occurred. qOK takes whatever qAddOK holds after the
        ' final call, not a combination of the flags from earlier calls.
        qOK = qAddOK

101:
        ' Both paths leave through here. The normal path falls through label 101, and the error
        ' path jumps to it.
        Exit Sub

100:
        ' Resume clears the pending error and continues at label 101. The routine therefore
        ' returns quietly with qOK still False instead of raising the error, so the caller must
        ' test qOK to notice a failure.
        Resume 101

    End Sub

End Module
