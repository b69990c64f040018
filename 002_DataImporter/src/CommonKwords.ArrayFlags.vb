' Maps one keyword token onto the group of module-level _G variables kept for that array keyword,
' then passes the current position and grid name to setArrayKeyWordValues together with that
' group's variables. A single If/ElseIf chain picks the group, and the first test that matches
' wins. Spellings for different coordinate directions (X or R, Y or THETA or T, and I/J/K for
' permeability) share one group, so they feed the same variables. qPrevSet is set before dispatch
' and passed on, and qOK reports whether the call finished without a runtime error. Errors go to
' DataImporterDebug, and the routine then returns with qOK still False.
Partial Module CommonKwords


    ''' <summary>
    ''' Handles one keyword per call. zKey is compared whole with =, and no trimming or upper-casing
    ''' is done here, so the caller must supply the token in the form the tests expect. iPos and
    ''' zGrid are not examined here, only forwarded as the first two arguments of whichever branch
    ''' matches. On exit qOK is True unless an error was raised, and qPrevSet has been set True
    ''' whatever the key.
    ''' </summary>
    Public Sub SetArrayKeywordFlags(ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef qPrevSet As Boolean, ByRef qOK As Boolean)

        Const zTHIS_SUB As String = "SetArrayKeywordFlags"
        ' qDebug is never assigned in this routine, so it holds the Boolean default False. That
        ' value goes to every setArrayKeyWordValues call and to the error log call.
        Dim qDebug As Boolean

        ' This is cleared before the handler is armed and set True only at the end of the chain.
        ' Any jump to ErrorHandler therefore leaves it False.
        qOK = False

        ' From here on, a runtime error in any branch jumps to ErrorHandler. That includes an
        ' error raised inside setArrayKeyWordValues if that routine does not handle the error
        ' itself.
        On Error GoTo ErrorHandler
        ' zEmpty is a new local on each call. It fills the fifth argument for the groups that have
        ' no grid-name _G variable, so whatever the callee does with that argument is dropped when
        ' this routine returns.
        Dim zEmpty As String = ""
        ' This is set before any test runs, so it is True even when zKey matches nothing and falls
        ' through to the final Else.
        qPrevSet = True

        If zKey = "COPY" Then
            ' COPY has its own flag and key variables but no grid-name variable, so it passes
            ' zEmpty in the fifth position.
            Call setArrayKeyWordValues(iPos, zGrid, qCOPY_G, iCOPYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "DX" Or zKey = "DR" Then
            ' DR is treated exactly like DX. A key in either spelling reaches the same qDX_G,
            ' iDXKey_G and zDXGrid_G, so after this call the two cannot be told apart.
            Call setArrayKeyWordValues(iPos, zGrid, qDX_G, iDXKey_G, zDXGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "DY" Or zKey = "DTHETA" Then
            ' DTHETA shares the DY group in the same way that DR shares DX.
            Call setArrayKeyWordValues(iPos, zGrid, qDY_G, iDYKey_G, zDYGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "DZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qDZ_G, iDZKey_G, zDZGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PERMX" Or zKey = "PERMR" Or zKey = "PERMI" Then
            ' Example: zKey = "PERMR" fails the COPY, DX/DR, DY/DTHETA and DZ tests and matches
            ' here. iPos and zGrid then go to the PERMX group, and "PERMX" or "PERMI" would lead
            ' to exactly the same call.
            Call setArrayKeyWordValues(iPos, zGrid, qPERMX_G, iPERMXKey_G, zPERMXGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PERMY" Or zKey = "PERMTHT" Or zKey = "PERMJ" Then
            ' The second permeability direction accepts three spellings (PERMY, PERMTHT, PERMJ)
            ' that all feed the PERMY group.
            Call setArrayKeyWordValues(iPos, zGrid, qPERMY_G, iPERMYKey_G, zPERMYGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PERMZ" Or zKey = "PERMK" Then
            ' PERMZ and PERMK share one group, and the vertical direction has no radial alias.
            Call setArrayKeyWordValues(iPos, zGrid, qPERMZ_G, iPERMZKey_G, zPERMZGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PORO" Then
            ' PORO has its own grid-name variable, like the directional groups above it.
            Call setArrayKeyWordValues(iPos, zGrid, qPORO_G, iPOROKey_G, zPOROGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTX" Or zKey = "MULTR" Then
            ' MULTX and MULTR feed one group. Keys with a trailing minus are matched separately
            ' below, because the equality test needs the whole string.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTX_G, iMULTXKey_G, zMULTXGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTY" Or zKey = "MULTTHT" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTY_G, iMULTYKey_G, zMULTYGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTZ_G, iMULTZKey_G, zMULTZGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTX-" Or zKey = "MULTR-" Then
            ' A trailing minus sends the key to the separate m-suffixed group. Example: "MULTR-"
            ' reaches qMULTXm_G rather than qMULTX_G, so the plus and minus direction values never
            ' share variables.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTXm_G, iMULTXmKey_G, zMULTXmGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTY-" Or zKey = "MULTTHT-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTYm_G, iMULTYmKey_G, zMULTYmGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTZm_G, iMULTZmKey_G, zMULTZmGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "NTG" Then
            ' NTG and DZNET below each have their own grid-name variable.
            Call setArrayKeyWordValues(iPos, zGrid, qNTG_G, iNTGKey_G, zNTGGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "DZNET" Then
            Call setArrayKeyWordValues(iPos, zGrid, qDZNET_G, iDZNETKey_G, zDZNETGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "ACTNUM" Then
            ' ACTNUM ends the run of groups that carry a grid-name _G variable, apart from TOPS,
            ' MIDS, the TRAN groups and RS further down.
            Call setArrayKeyWordValues(iPos, zGrid, qACTNUM_G, iACTNUMKey_G, zACTNUMGrid_G, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "LX" Then
            ' LX, LY, LZ, DZMTRXV and MULTPV have no grid-name variable, so each passes zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qLX_G, iLXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "LY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qLY_G, iLYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "LZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qLZ_G, iLZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "DZMTRXV" Then
            Call setArrayKeyWordValues(iPos, zGrid, qDZMTRXV_G, iDZMTRXVKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTPV" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTPV_G, iMULTPVKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "TOPS" Then
            ' TOPS and MIDS each carry a grid-name variable in the fifth position.
            Call setArrayKeyWordValues(iPos, zGrid, qTOPS_G, iTOPSKey_G, zTOPSGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MIDS" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMIDS_G, iMIDSKey_G, zMIDSGrid_G, qPrevSet, qDebug) 'DEBUG

            'TRANSLATE CARTESIAN (X and Y) TO RADIAL AND THETA? OBS XMF and YMF ALSO?
        ElseIf zKey = "SIGMAV" Then
            ' SIGMAV and SIGMAGDV below both pass zGrid as the second argument, so the caller's
            ' grid name reaches setArrayKeyWordValues for each of them.
            Call setArrayKeyWordValues(iPos, zGrid, qSIGMAV_G, iSIGMAVKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SIGMAGDV" Then
            ' SIGMAGDV has its own flag and key variables, separate from SIGMAV, and also passes
            ' zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qSIGMAGDV_G, iSIGMAGDVKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "DIFFMMF" Then
            ' The keywords from DIFFMMF to MULTFLT each map one-to-one onto their own group and
            ' have no directional aliases.
            Call setArrayKeyWordValues(iPos, zGrid, qDIFFMMF_G, iDIFFMMFKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "FLUXNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qFLUXNUM_G, iFLUXNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTNUM_G, iMULTNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "OPERNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qOPERNUM_G, iOPERNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "DPNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qDPNUM_G, iDPNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTFLT" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTFLT_G, iMULTFLTKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "TRANX" Or zKey = "TRANR" Then
            ' The TRAN groups follow the same alias scheme as the MULT groups: X or R, and Y or
            ' THT. Each group carries its own grid-name variable.
            Call setArrayKeyWordValues(iPos, zGrid, qTRANX_G, iTRANXKey_G, zTRANXGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "TRANY" Or zKey = "TRANTHT" Then
            Call setArrayKeyWordValues(iPos, zGrid, qTRANY_G, iTRANYKey_G, zTRANYGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "TRANZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qTRANZ_G, iTRANZKey_G, zTRANZGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "TRANX-" Or zKey = "TRANR-" Then
            ' The minus-direction TRAN keys go to the m-suffixed groups, so "TRANR-" and "TRANX-"
            ' end up in qTRANXm_G.
            Call setArrayKeyWordValues(iPos, zGrid, qTRANXm_G, iTRANXmKey_G, zTRANXmGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "TRANY-" Or zKey = "TRANTHT-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qTRANYm_G, iTRANYmKey_G, zTRANYmGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "TRANZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qTRANZm_G, iTRANZmKey_G, zTRANZmGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PORV" Then
            ' PORV has no grid-name variable and passes zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qPORV_G, iPORVKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTPV" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMULTPV_G, iMULTPVKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SGCR" Then
            ' The SGCR family has seven keys: the base key plus X, X-, Y, Y-, Z and Z-. Each key
            ' owns a distinct flag and key variable, and all seven pass zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qSGCR_G, iSGCRKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGCRX" Then
            ' The directional keys in these families have no R or THT aliases. Only the exact X, Y
            ' and Z spellings are recognised.
            Call setArrayKeyWordValues(iPos, zGrid, qSGCRX_G, iSGCRXKey_G, zEmpty, qPrevSet, qDebug)
        ElseIf zKey = "SGCRX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGCRXm_G, iSGCRXmKey_G, zEmpty, qPrevSet, qDebug)
        ElseIf zKey = "SGCRY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGCRY_G, iSGCRYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGCRY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGCRYm_G, iSGCRYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGCRZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGCRZ_G, iSGCRZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGCRZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGCRZm_G, iSGCRZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SGL" Then
            ' The SGL family follows the same seven-key pattern as SGCR, and every key passes
            ' zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qSGL_G, iSGLKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGLX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGLX_G, iSGLXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGLX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGLXm_G, iSGLXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGLY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGLY_G, iSGLYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGLY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGLYm_G, iSGLYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGLZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGLZ_G, iSGLZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGLZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGLZm_G, iSGLZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SGU" Then
            ' The SGU keys follow the same seven-key layout, each with its own m-suffixed
            ' variables for the minus directions.
            Call setArrayKeyWordValues(iPos, zGrid, qSGU_G, iSGUKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGUX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGUX_G, iSGUXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGUX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGUXm_G, iSGUXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGUY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGUY_G, iSGUYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGUY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGUYm_G, iSGUYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGUZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGUZ_G, iSGUZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SGUZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSGUZm_G, iSGUZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SOGCR" Then
            ' The SOGCR keys are laid out like the SGCR family, with one group per direction and
            ' sign.
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCR_G, iSOGCRKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOGCRX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCRX_G, iSOGCRXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOGCRX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCRXm_G, iSOGCRXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOGCRY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCRY_G, iSOGCRYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOGCRY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCRYm_G, iSOGCRYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOGCRZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCRZ_G, iSOGCRZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOGCRZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOGCRZm_G, iSOGCRZmKey_G, zGrid, qPrevSet, qDebug) 'DEBUG


        ElseIf zKey = "SOWCR" Then
            ' The SOWCR family repeats the seven-key pattern, with distinct variables for each of
            ' its keys.
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCR_G, iSOWCRKey_G, zGrid, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOWCRX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCRX_G, iSOWCRXKey_G, zGrid, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOWCRX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCRXm_G, iSOWCRXmKey_G, zGrid, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOWCRY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCRY_G, iSOWCRYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOWCRY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCRYm_G, iSOWCRYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOWCRZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCRZ_G, iSOWCRZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOWCRZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOWCRZm_G, iSOWCRZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SWCR" Then
            ' The SWCR family has seven keys, each with its own group, and all of them pass
            ' zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qSWCR_G, iSWCRKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWCRX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWCRX_G, iSWCRXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWCRX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWCRXm_G, iSWCRXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWCRY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWCRY_G, iSWCRYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWCRY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWCRYm_G, iSWCRYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWCRZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWCRZ_G, iSWCRZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWCRZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWCRZm_G, iSWCRZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SWL" Then
            ' The SWL keys map one-to-one onto their groups in the same order as the families
            ' above.
            Call setArrayKeyWordValues(iPos, zGrid, qSWL_G, iSWLKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWLX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWLX_G, iSWLXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWLX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWLXm_G, iSWLXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWLY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWLY_G, iSWLYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWLY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWLYm_G, iSWLYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWLZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWLZ_G, iSWLZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWLZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWLZm_G, iSWLZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "SWU" Then
            ' The SWU keys follow the same pattern, and every key in the family passes zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qSWU_G, iSWUKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWUX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWUX_G, iSWUXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWUX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWUXm_G, iSWUXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWUY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWUY_G, iSWUYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWUY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWUYm_G, iSWUYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWUZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWUZ_G, iSWUZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWUZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWUZm_G, iSWUZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRG" Then
            ' The relative-permeability families (KRG, KRO, KRW and, further down, KRWR, KRGR,
            ' KRORW, KRORG) each repeat the seven-key directional layout.
            Call setArrayKeyWordValues(iPos, zGrid, qKRG_G, iKRGKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGX_G, iKRGXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGXm_G, iKRGXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGY_G, iKRGYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGYm_G, iKRGYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGZ_G, iKRGZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGZm_G, iKRGZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRO" Then
            ' The KRO keys each own a separate flag and key variable, so setting KROX leaves the
            ' KRO group itself untouched.
            Call setArrayKeyWordValues(iPos, zGrid, qKRO_G, iKROKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KROX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKROX_G, iKROXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KROX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKROXm_G, iKROXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KROY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKROY_G, iKROYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KROY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKROYm_G, iKROYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KROZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKROZ_G, iKROZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KROZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKROZm_G, iKROZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRW" Then
            ' The KRW keys are matched in full, so a key such as "KRWR" never matches this block.
            ' It is handled by the KRWR block that follows.
            Call setArrayKeyWordValues(iPos, zGrid, qKRW_G, iKRWKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWX_G, iKRWXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWXm_G, iKRWXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWY_G, iKRWYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWYm_G, iKRWYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWZ_G, iKRWZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWZm_G, iKRWZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRWR" Then
            ' The KRWR keys have their own groups, distinct from KRW, even though the names share
            ' a prefix.
            Call setArrayKeyWordValues(iPos, zGrid, qKRWR_G, iKRWRKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWRX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWRX_G, iKRWRXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWRX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWRXm_G, iKRWRXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWRY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWRY_G, iKRWRYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWRY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWRYm_G, iKRWRYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWRZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWRZ_G, iKRWRZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRWRZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRWRZm_G, iKRWRZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRGR" Then
            ' The KRGR keys use their own groups, separate from KRG.
            Call setArrayKeyWordValues(iPos, zGrid, qKRGR_G, iKRGRKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGRX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGRX_G, iKRGRXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGRX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGRXm_G, iKRGRXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGRY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGRY_G, iKRGRYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGRY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGRYm_G, iKRGRYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGRZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGRZ_G, iKRGRZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRGRZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRGRZm_G, iKRGRZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRORW" Then
            ' The KRORW keys follow the same seven-key pattern with separate groups.
            Call setArrayKeyWordValues(iPos, zGrid, qKRORW_G, iKRORWKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORWX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORWX_G, iKRORWXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORWX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORWXm_G, iKRORWXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORWY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORWY_G, iKRORWYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORWY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORWYm_G, iKRORWYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORWZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORWZ_G, iKRORWZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORWZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORWZm_G, iKRORWZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG


        ElseIf zKey = "KRORG" Then
            ' The KRORG family is the last of the seven-key groups, and every key passes zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qKRORG_G, iKRORGKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORGX" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORGX_G, iKRORGXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORGX-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORGXm_G, iKRORGXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORGY" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORGY_G, iKRORGYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORGY-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORGYm_G, iKRORGYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORGZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORGZ_G, iKRORGZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRORGZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRORGZm_G, iKRORGZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "PCW" Then
            ' PCW and PCG are single keys with no directional variants.
            Call setArrayKeyWordValues(iPos, zGrid, qPCW_G, iPCWKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PCG" Then
            Call setArrayKeyWordValues(iPos, zGrid, qPCG_G, iPCGKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "IMBNUM" Then
            ' Each NUM keyword in this run maps onto one group with no aliases. The plain IMBNUM
            ' here is separate from the directional IMBNUMX to IMBNUMZ- groups further down.
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUM_G, iIMBNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PVTNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qPVTNUM_G, iPVTNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "EOSNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qEOSNUM_G, iEOSNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "FIPNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qFIPNUM_G, iFIPNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "ROCKNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qROCKNUM_G, iROCKNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "EQLNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qEQLNUM_G, iEQLNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SATNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSATNUM_G, iSATNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MISCNUM" Then
            Call setArrayKeyWordValues(iPos, zGrid, qMISCNUM_G, iMISCNUMKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "KRNUMX" Or zKey = "KRNUMR" Then
            ' The directional KRNUM keys accept R as an alias for X. The second direction uses T,
            ' not THT as elsewhere, so "KRNUMTHT" would fall through unmatched.
            Call setArrayKeyWordValues(iPos, zGrid, qKRNUMX_G, iKRNUMXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRNUMX-" Or zKey = "KRNUMR-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRNUMXm_G, iKRNUMXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRNUMY" Or zKey = "KRNUMT" Then
            ' KRNUMY and KRNUMT share one group, and likewise KRNUMY- and KRNUMT- on the next
            ' branch.
            Call setArrayKeyWordValues(iPos, zGrid, qKRNUMY_G, iKRNUMYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRNUMY-" Or zKey = "KRNUMT-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRNUMYm_G, iKRNUMYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRNUMZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRNUMZ_G, iKRNUMZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "KRNUMZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qKRNUMZm_G, iKRNUMZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "IMBNUMX" Or zKey = "IMBNUMR" Then
            ' The directional IMBNUM keys use the same X/R and Y/T aliasing as the KRNUM keys.
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUMX_G, iIMBNUMXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "IMBNUMX-" Or zKey = "IMBNUMR-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUMXm_G, iIMBNUMXmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "IMBNUMY" Or zKey = "IMBNUMT" Then
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUMY_G, iIMBNUMYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "IMBNUMY-" Or zKey = "IMBNUMT-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUMYm_G, iIMBNUMYmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "IMBNUMZ" Then
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUMZ_G, iIMBNUMZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "IMBNUMZ-" Then
            Call setArrayKeyWordValues(iPos, zGrid, qIMBNUMZm_G, iIMBNUMZmKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG


        ElseIf zKey = "SGAS" Then
            ' The saturation and pressure keys in this run map one-to-one onto their groups and
            ' pass zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qSGAS_G, iSGASKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWAT" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWAT_G, iSWATKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SOIL" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSOIL_G, iSOILKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PBUB" Then
            Call setArrayKeyWordValues(iPos, zGrid, qPBUB_G, iPBUBKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "RS" Then
            ' RS is the only key in this run that carries a grid-name variable, zRSGrid_G.
            Call setArrayKeyWordValues(iPos, zGrid, qRS_G, iRSKey_G, zRSGrid_G, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "PRESSURE" Then
            Call setArrayKeyWordValues(iPos, zGrid, qPRESSURE_G, iPRESSUREKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "OILAPI" Then
            ' OILAPI and SWATINIT each have their own group and pass zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qOILAPI_G, iOILAPIKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "SWATINIT" Then
            Call setArrayKeyWordValues(iPos, zGrid, qSWATINIT_G, iSWATINITKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

        ElseIf zKey = "XMF" Then
            ' XMF and YMF each have their own group and pass zEmpty.
            Call setArrayKeyWordValues(iPos, zGrid, qXMF_G, iXMFKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "YMF" Then
            Call setArrayKeyWordValues(iPos, zGrid, qYMF_G, iYMFKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

            'Actually multt but considered as same grid
        ElseIf zKey = "MULTTR" Then
            ' MULTTR updates the same flag and key variables as MULTX and MULTR but passes zEmpty
            ' instead of zMULTXGrid_G. On this path, zMULTXGrid_G is therefore not handed to
            ' setArrayKeyWordValues.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTX_G, iMULTXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTTTHT" Then
            ' MULTTTHT reaches the MULTY flag and key variables in the same way, again with zEmpty
            ' in place of zMULTYGrid_G.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTY_G, iMULTYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG

            'Multt in X direction
        ElseIf zKey = "MULTTX" Then      'Corresponds to MULTR or MULTX
            ' MULTTX shares the MULTX flag and key with MULTTR above, so either spelling leads to
            ' the same call.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTX_G, iMULTXKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
            'Multt in Y direction
        ElseIf zKey = "MULTTY" Then      'Corresponds to MULTTHT or MULTY
            ' MULTTY reaches the MULTY flag and key in the same way as MULTTTHT.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTY_G, iMULTYKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        ElseIf zKey = "MULTTZ" Then      'Corresponds to MULTZ
            ' MULTTZ reaches the MULTZ flag and key, and likewise does not pass zMULTZGrid_G.
            Call setArrayKeyWordValues(iPos, zGrid, qMULTZ_G, iMULTZKey_G, zEmpty, qPrevSet, qDebug) 'DEBUG
        Else
            'Not an array keyword
        End If

        ' This runs for matched and unmatched keys alike. qOK = True therefore means only that no
        ' error was raised, not that zKey was an array keyword.
        qOK = True

' Both the normal path and the Resume from ErrorHandler leave through this label.
End_Sub:

        ' Without Exit Sub, the normal path would run on into ErrorHandler and log an error that
        ' never happened.
        Exit Sub

ErrorHandler:

        ' ErrorToString gives the message text of the current error. The log text names the
        ' routine directly instead of using zTHIS_SUB, and it passes qDebug, which is False here.
        Call DataImporterDebug("DEBUG", ErrorToString & " in SetArrayKeyWordFlags", qDebug)

        ' Resume End_Sub clears the error and leaves through Exit Sub. qOK stays False, and
        ' qPrevSet keeps the True set on entry along with whatever the callee had already done
        ' before the error.
        Resume End_Sub

    End Sub


End Module
