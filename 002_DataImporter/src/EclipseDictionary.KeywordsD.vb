' Registers keywords that begin with D by making one addToDictionary call per keyword and section
' pair. Each call passes a format tag and a trailing integer unchanged. Every call also receives
' the module-level zDictionary_AG and NumKeyWords_G. Row 3 of iAlpha_AG captures NumKeyWords_G
' twice: once just after the first entry and once after the last. Those two captures bracket this
' group, so anything reading iAlpha_AG depends on the order of the calls as well as on their
' content. The ByRef flag reports the outcome and keeps its False start value if a runtime error
' breaks off the sequence.
Partial Module EclipseDictionary

''' <summary>
''' qOK is ByRef so the caller sees the outcome. It is False on entry to the body and changes only
''' when the final assignment is reached, so an interrupted run always leaves it False.
''' </summary>
Private Sub addEclipseKeywords_D(ByRef qOK As Boolean)

    ' qOK is cleared before anything else so that a jump to the error handler, which skips the
    ' final assignment, reports failure rather than a stale value from the caller.
    qOK = False
    ' Any runtime error in the calls below jumps to eh. The entries added so far remain, and the
    ' closing iAlpha_AG(3, 1) capture does not happen.
    On Error GoTo eh

    ' kwrd, sctn and fmt are scratch values. Each block overwrites all three just before its call,
    ' so no value carries from one entry to the next.
    Dim kwrd As String
    Dim sctn As String
    Dim fmt As String

    ' isOK is passed to every call. Only the value it holds after the last call reaches qOK.
    Dim isOK As Boolean = False

    kwrd = "DATE"
    sctn = "SUMMARY"
    fmt = "E100"

    ' DATE is the first entry of the group. The count is captured only after this call, so
    ' iAlpha_AG(3, 0) reflects NumKeyWords_G with DATE already processed.
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' Opening bound of the group. A keyword added above DATE would fall before this capture and
    ' outside the recorded range.
    iAlpha_AG(3, 0) = NumKeyWords_G


    ' The calls below do not touch iAlpha_AG. Only the two bound captures tie this group to that
    ' table.
    kwrd = "DATES"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DATUM"
    sctn = "SOLUTION"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DATUMR"
    sctn = "SOLUTION"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)


    ' Format tags differ per entry. This file uses E100, E200 and E300, and each is passed through
    ' exactly as written.
    kwrd = "DCQDEFN"
    sctn = "SCHEDULE"
    fmt = "E200"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEADOIL"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' DEBUG is registered eight times with the same tag, once for each section from RUNSPEC to
    ' SCHEDULE. The keyword alone is therefore not unique across entries; the keyword and section
    ' pair is.
    kwrd = "DEBUG"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "REGIONS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "SOLUTION"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "SUMMARY"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)


    ' DEBUG3 repeats the same eight-section pattern as DEBUG but with the E300 tag. Together the
    ' two keywords contribute sixteen entries.
    kwrd = "DEBUG3"
    sctn = "RUNSPEC"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "GRID"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "EDIT"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "REGIONS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "SOLUTION"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "SUMMARY"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DEBUG3"
    sctn = "SCHEDULE"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)


    kwrd = "DELAYACT"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DENSITY"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' The trailing argument is not always 1. DEPTH and many grid and EDIT keywords pass 1001, and
    ' each value goes to addToDictionary unchanged.
    kwrd = "DEPTH"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DETAILMF"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DETAILVD"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)
    ' Entries are not strictly alphabetical here: DGRID precedes DGRDT. The bounds depend on call
    ' order, not on sort order.
    kwrd = "DGRID"
    sctn = "GRID"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DGRDT"
    sctn = "SCHEDULE"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIAGDISP"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFAGAS"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFAOIL"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFC"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFCGAS"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFCOIL"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' DIFFCOAL comes after DIFFCOIL and carries E200, while its neighbours carry E300 or E100.
    kwrd = "DIFFCOAL"
    sctn = "PROPS"
    fmt = "E200"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFDP"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' From here the DIFFM keywords pass 1001. Each of DIFFMR, DIFFMX, DIFFMY and DIFFMZ is
    ' followed by a variant with a trailing minus sign, registered as a separate keyword with
    ' identical section, tag and trailing value.
    kwrd = "DIFFMMF"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFMR"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DIFFMR-"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFMTHT"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    ' The minus-suffixed variant here is DIFFMTH-, not DIFFMTHT-. The strings are registered
    ' exactly as written.
    kwrd = "DIFFMTH-"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFMX"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DIFFMX-"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFMY"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DIFFMY-"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFMZ"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DIFFMZ-"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFR"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    ' DIFFTGAS and DIFFTOIL pass 1001, whereas the DIFFA and DIFFC gas and oil keywords above pass
    ' 1.
    kwrd = "DIFFTGAS"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFTHT"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFTOIL"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFUSE"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIFFX"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFY"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DIFFZ"
    sctn = "EDIT"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    ' DIFFTR and DIFFTTHT pass 1001, but DIFFTX, DIFFTY and DIFFTZ below pass 1. The trailing
    ' value differs within this otherwise uniform run.
    kwrd = "DIFFTR"
    sctn = "EDIT"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DIFFTTHT"
    sctn = "EDIT"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DIFFTX"
    sctn = "EDIT"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)
    kwrd = "DIFFTY"
    sctn = "EDIT"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)
    kwrd = "DIFFTZ"
    sctn = "EDIT"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIMENS"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIMPES"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DIMPLICT"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DISGAS"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DISKING"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' DISPERSE is the only entry in this routine that passes 2.
    kwrd = "DISPERSE"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 2)

    kwrd = "DNGL"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DOMAIN"
    sctn = "RUNSPEC"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' DOMAINS is followed by DISPDIMS, which again shows that the order of calls is not
    ' alphabetical.
    kwrd = "DOMAINS"
    sctn = "GRID"
    fmt = "E200"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DISPDIMS"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DPCDT"
    sctn = "RUNSPEC"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DPGRID"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DPKRMOD"
    sctn = "PROPS"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' DPNUM is the only entry in this routine that passes 1000.
    kwrd = "DPNUM"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1000)

    kwrd = "DR"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DRAINAGE"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DREF"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DREFS"
    sctn = "PROPS"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DRILPRI"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DRSDT"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DRV"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DRVDT"
    sctn = "SCHEDULE"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DTHETA"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DTHETAV"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DUALPERM"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DUALPORO"
    sctn = "RUNSPEC"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DUMPCUPL"
    sctn = "SCHEDULE"
    fmt = "E200"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DUMPFLUX"
    sctn = "GRID"
    fmt = "E200"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' The cell-size keywords DX, DY and DZ pass 1001, while the V-suffixed forms DXV, DYV and DZV
    ' pass 1.
    kwrd = "DX"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DXV"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DY"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DYV"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DZ"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)
    kwrd = "DZMATRIX"
    sctn = "GRID"
    fmt = "E300"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DZMTRX"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    kwrd = "DZMTRXV"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' DZNET passes 1001 like DZ, while the DZMTRX and DZMATRIX forms above pass 1.
    kwrd = "DZNET"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1001)

    kwrd = "DZV"
    sctn = "GRID"
    fmt = "E100"
    addToDictionary(kwrd, sctn, fmt, zDictionary_AG, NumKeyWords_G, isOK, 1)

    ' Closing bound of the group, taken after the last call. Together with iAlpha_AG(3, 0) it
    ' brackets everything registered between DATE and DZV. A keyword added after this line would
    ' fall outside the range.
    iAlpha_AG(3, 1) = NumKeyWords_G

    ' qOK takes isOK as left by the last call. A failure reported by an earlier call survives only
    ' if no later call changes isOK.
    qOK = isOK

' The normal path and the error path both end here. This keeps one exit point for the routine.
ex:
    Exit Sub

' Resume clears the pending error and jumps to ex, so the error is swallowed. The caller learns of
' it only through qOK remaining False.
eh:
    Resume ex

End Sub


End Module
