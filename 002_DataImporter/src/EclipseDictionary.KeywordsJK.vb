' Registers the keywords that begin with J and K into the shared keyword store zDictionary_AG
' through addToDictionary, passing each one a section name, a variant tag and an integer code.
' Each routine also writes two markers into iAlpha_AG from the running count NumKeyWords_G: one
' right after the letter's first keyword and one after its last. That row of iAlpha_AG therefore
' brackets the letter's entries. Keywords are listed alphabetically within each routine, and the
' marker lines depend on that order.
Partial Module EclipseDictionary
    ''' <summary>
    ''' Adds the two J keywords and records the J markers in row 9 of iAlpha_AG. qOK comes back True
    ''' only if the routine reaches its end and the last addToDictionary call reported success.
    ''' </summary>
    Private Sub addEclipseKeywords_J(ByRef qOK As Boolean)

        Dim qAddOK As Boolean
        ' The flag is cleared before any work, so an early runtime error leaves the caller seeing
        ' failure.
        qOK = False
        ' Any runtime error in the calls below jumps to Err_, which skips the remaining keywords
        ' and exits with qOK still False.
        On Error GoTo Err_

        Call addToDictionary("JFUNC", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1)
        ' This marker is taken right after the first J keyword, so column 0 already includes
        ' JFUNC. For example, if the count stood at 40 before this routine and each call adds one
        ' entry, column 0 becomes 41 and column 1 becomes 42.
        iAlpha_AG(9, 0) = NumKeyWords_G
        Call addToDictionary("JFUNCR", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1)
        ' Column 1 must be written after the last J keyword. A new J keyword has to go between
        ' JFUNC and this line to stay inside the bracket.
        iAlpha_AG(9, 1) = NumKeyWords_G

        ' qAddOK is overwritten by every call, so this copies the result of the final call only.
        qOK = qAddOK

ExitHere_:
        Exit Sub

Err_:
        ' Resume clears the error state and routes to the single exit, leaving qOK at the False
        ' set on entry.
        Resume ExitHere_
    End Sub
    ''' <summary>
    ''' Adds the K keywords and records the K markers in row 10 of iAlpha_AG. It follows the same
    ''' success and error rules as the J routine.
    ''' </summary>
    Private Sub addEclipseKeywords_K(ByRef qOK As Boolean)

        Dim qAddOK As Boolean
        qOK = False
        On Error GoTo Err_

        Call addToDictionary("KRG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        ' Column 0 for K is taken after KRG, the first K keyword. A keyword placed above KRG needs
        ' this line moved with it, or it falls outside the bracket.
        iAlpha_AG(10, 0) = NumKeyWords_G
        Call addToDictionary("KRGR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGRX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGRX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGRY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGRY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGRZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGRZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRGZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)

        ' This REGIONS group uses code 1000, while the PROPS groups on either side use 1001. All
        ' of these entries are tagged E100.
        Call addToDictionary("KRNUMMF", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMR", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMR-", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMT", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMT-", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMX", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMX-", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMY", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMY-", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMZ", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)
        Call addToDictionary("KRNUMZ-", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1000)

        Call addToDictionary("KRO", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORGX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORGX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORGY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORGY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORGZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORGZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORW", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORWX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORWX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORWY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORWY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORWZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRORWZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KROX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KROX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KROY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KROY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KROZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KROZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)

        Call addToDictionary("KRW", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWR", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWRX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWRX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWRY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWRY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWRZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWRZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWX", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWX-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWY", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWY-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWZ", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)
        Call addToDictionary("KRWZ-", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAddOK, 1001)

        ' From here to the end the entries are tagged E300 and use code 1 or 2 instead of the
        ' 1000-range codes above.
        Call addToDictionary("KVALUES", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1)
        Call addToDictionary("KVGEN", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1)
        ' KVTABLE and KVTABT1 through KVTABT9 take code 2, whereas KVALUES, KVGEN, KVTEMP and KVWI
        ' take code 1.
        Call addToDictionary("KVTABLE", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT1", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT2", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT3", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT4", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT5", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT6", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT7", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT8", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTABT9", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 2)
        Call addToDictionary("KVTEMP", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1)
        Call addToDictionary("KVWI", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAddOK, 1)

        ' Column 1 for K is written only after KVWI, the alphabetically last entry, so any K
        ' keyword added later must come before this line.
        iAlpha_AG(10, 1) = NumKeyWords_G

        ' This line is reached only when no runtime error occurred, and the flag still reflects
        ' just the KVWI call.
        qOK = qAddOK

ExitHere_:
        Exit Sub

Err_:
        ' The normal path and the error path both leave through ExitHere_, so the routine has a
        ' single exit point.
        Resume ExitHere_
    End Sub
End Module
