' Registers the Eclipse keywords that begin with O in the shared dictionary zDictionary_AG, with
' one addToDictionary call per keyword and section pair. Each call passes the keyword, the section
' it may appear in, a simulator code (E100, E200 or E300) and a trailing integer. Everything
' happens in one routine that works on module-level state: NumKeyWords_G is passed to every call.
' Its value after the first entry and after the last is stored in row 14 of iAlpha_AG, which
' brackets this block of entries. A runtime error ends the routine at once and leaves qOK False.
Partial Module EclipseDictionary

    ''' <summary>
    ''' qOK works as an out flag: it is cleared on entry and only set again on the last line before
    ''' exit, so the caller sees False whenever an error cut the run short. The order of calls is
    ''' tied to the iAlpha_AG bookkeeping: OFM must stay the first entry and the OVERT group the
    ''' last, or row 14 no longer brackets the whole O range.
    ''' </summary>
    Private Sub addEclipseKeywords_O(ByRef qOK As Boolean)

        Dim zName As String
        Dim IExists As Boolean
        Dim zSectionName As String
        Dim zFileType As String
        Dim qOK1 As Boolean
        Dim iScchRecord As Integer

        ' Cleared before any work so that an error at any later point leaves False for the caller.
        qOK = False
        ' From here on, any runtime error jumps to PROC_ERR. Entries added before the error stay
        ' in the dictionary, and the closing iAlpha_AG(14, 1) write is skipped.
        On Error GoTo PROC_ERR

        ' The three variables are reused for every entry, and their names do not match their roles
        ' throughout. What counts is the position in the call: first the keyword, second the
        ' section, third the simulator code. Here the keyword OFM sits in zName and E100 in
        ' zFileType.
        zName = "OFM"
        zSectionName = "SUMMARY"
        zFileType = "E100"


        addToDictionary(zName, zSectionName, zFileType, zDictionary_AG, NumKeyWords_G, IExists, 1)
        ' Captures NumKeyWords_G right after OFM is added, marking the start of the O block.
        ' Adding any entry above this line would move that mark.
        iAlpha_AG(14, 0) = NumKeyWords_G

        ' From this entry on, the keyword is held in zFileType and the simulator code in zName,
        ' the reverse of the OFM block. The arguments still reach addToDictionary in the same
        ' positions.
        zFileType = "OIL"
        zSectionName = "RUNSPEC"
        zName = "E100"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OILAPI"
        zSectionName = "SOLUTION"
        zName = "E100"

        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OILCOMPR"
        zSectionName = "PROPS"
        zName = "E300"

        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OILMW"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OILSPECH"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OILVINDX"
        zSectionName = "PROPS"
        zName = "E300"


        ' OILVINDX is the only keyword in this routine passed 2 as the last argument; the others
        ' pass 1, 1000 or 1001.
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 2)

        zFileType = "OILVISCC"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)


        zFileType = "OILVISCF"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)


        zFileType = "OILVISCT"
        zSectionName = "PROPS"
        zName = "E100"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' OLDEQUIL gets two entries, RUNSPEC and SOLUTION, each with all three variables set again
        ' even though only the section differs.
        zFileType = "OLDEQUIL"
        zSectionName = "RUNSPEC"
        zName = "E300"

        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OLDEQUIL"
        zSectionName = "SOLUTION"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' OLDTRAN and OLDTRANR are both GRID entries for E100 and differ only in the keyword.
        zFileType = "OLDTRAN"
        zSectionName = "GRID"
        zName = "E100"

        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OLDTRANR"
        zSectionName = "GRID"
        zName = "E100"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGAA"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGAADE"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGAAS"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGAASD"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OMEGAB"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGABDE"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGABS"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OMEGABSD"
        zSectionName = "PROPS"
        zName = "E300"


        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' OPERATE is registered once for each of four sections. Between calls only zSectionName
        ' changes, so the keyword and code carry over from the assignments above.
        zFileType = "OPERATE"
        zSectionName = "GRID"
        zName = "E100"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "EDIT"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "PROPS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "REGIONS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OPERNUM"
        zSectionName = "GRID"
        zName = "E100"
        ' OPERNUM passes 1000 instead of 1 as the last argument, in both its GRID and its REGIONS
        ' entry.
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1000)

        zFileType = "OPERNUM"
        zSectionName = "REGIONS"
        zName = "E100"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1000)

        ' OPERATER follows the same four-section pattern as OPERATE, with only the keyword
        ' changed.
        zFileType = "OPERATER"
        zSectionName = "GRID"
        zName = "E100"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "EDIT"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "PROPS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "REGIONS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        'E300 Optimisation Files

        zFileType = "OPTCONS"
        ' OPTCONS, OPTDIMS, OPTFUNC and OPTIMIZE are each passed twice with identical arguments in
        ' this run. How the second call is handled, and what it leaves in IExists, depends on
        ' addToDictionary.
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTDIMS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTFUNC"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTIMIZE"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTCONS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTDIMS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTFUNC"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTIMIZE"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OPTIONS"
        zSectionName = "RUNSPEC"
        ' OPTIONS is tagged E200 and added for eight sections, RUNSPEC through SCHEDULE. Each
        ' following call changes only zSectionName.
        zName = "E200"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "GRID"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "EDIT"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "PROPS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "REGIONS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SOLUTION"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SUMMARY"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SCHEDULE"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' OPTIONS3 repeats the eight-section E200 pattern of OPTIONS in the same order.
        zFileType = "OPTIONS3"
        zSectionName = "RUNSPEC"
        zName = "E200"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "GRID"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "EDIT"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "PROPS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "REGIONS"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SOLUTION"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SUMMARY"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SCHEDULE"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        'E300 Optimisation
        zFileType = "OPTLOAD"
        ' OPTLOAD, OPTOPTS, OPTPARS and OPTTUNE are also each passed twice with the same OPTIMIZE
        ' section and E300 code.
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTOPTS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTPARS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTTUNE"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTLOAD"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTOPTS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTPARS"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "OPTTUNE"
        zSectionName = "OPTIMIZE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' The four ORTHERR keywords are GRID entries for E300 that differ only in their last
        ' letter.
        zFileType = "ORTHERRO"
        zSectionName = "GRID"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "ORTHERRX"
        zSectionName = "GRID"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "ORTHERRY"
        zSectionName = "GRID"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zFileType = "ORTHERRZ"
        zSectionName = "GRID"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OUTRAD"
        zSectionName = "GRID"
        zName = "E100"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' OUTSOL is added for SOLUTION and then for SCHEDULE, keeping the keyword and the E300
        ' code.
        zFileType = "OUTSOL"
        zSectionName = "SOLUTION"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)
        zSectionName = "SCHEDULE"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        ' OVERBURD is the one PROPS entry here tagged E100 after the OIL and OMEGA groups, which
        ' mostly use E300.
        zFileType = "OVERBURD"
        zSectionName = "PROPS"
        zName = "E100"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1)

        zFileType = "OVERTR"
        zSectionName = "SCHEDULE"
        zName = "E300"
        ' The five OVERT keywords that close the list are all SCHEDULE entries for E300, each
        ' passed 1001 as the last argument.
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1001)

        zFileType = "OVERTTHT"
        zSectionName = "SCHEDULE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1001)

        zFileType = "OVERTX"
        zSectionName = "SCHEDULE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1001)

        zFileType = "OVERTY"
        zSectionName = "SCHEDULE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1001)

        zFileType = "OVERTZ"
        zSectionName = "SCHEDULE"
        zName = "E300"
        addToDictionary(zFileType, zSectionName, zName, zDictionary_AG, NumKeyWords_G, IExists, 1001)

        ' Captures NumKeyWords_G after the final entry, closing the range opened at iAlpha_AG(14,
        ' 0). A keyword added later must go above this line to fall inside that range.
        iAlpha_AG(14, 1) = NumKeyWords_G
        ' qOK takes IExists as it stands after the last addToDictionary call. No value from an
        ' earlier call is checked on its own.
        qOK = IExists

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Resume clears the error and leaves through PROC_EXIT. This skips the closing iAlpha_AG
        ' write and the qOK assignment, so qOK keeps the False set on entry.
        Resume PROC_EXIT

    End Sub


End Module
