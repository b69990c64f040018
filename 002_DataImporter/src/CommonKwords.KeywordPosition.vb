' Translates a keyword name into the integer key slot the importer uses for that keyword, or 0
' when there is no slot. It reads module-level grid-name strings (the z…Grid_G values) and key
' integers (the i…Key_G values) but never sets them, so they must hold their intended values
' before any call. Control falls through one ElseIf chain on the keyword. Some keywords also
' require the caller's grid name to equal a stored grid name before a slot is returned. All other
' keywords map to their slot whatever grid is passed.
Partial Module CommonKwords

    ''' <summary>
    ''' Compares zEclipse with literal names in order, and the first branch whose name matches
    ''' decides the result, so later branches with the same name are never reached. Although both
    ''' arguments are ByRef, neither is assigned here, so the caller's strings come back unchanged.
    ''' zGrid is read only by the branches that gate on a grid name.
    ''' </summary>
    Public Function getKwordPos(ByRef zEclipse As String, ByRef zGrid As String) As Integer
        ' 0 is the result for an unrecognised keyword and also for a gated keyword whose zGrid
        ' does not match. A caller therefore cannot tell these two cases apart from the return
        ' value alone.
        getKwordPos = 0
        'Reservoir Description Section
        If zEclipse = "COPY" Then
            getKwordPos = iCOPYKey_G
        ElseIf zEclipse = "DX" Or zEclipse = "DR" Then
            If zGrid = zDXGrid_G Then getKwordPos = iDXKey_G
        ElseIf zEclipse = "DY" Or zEclipse = "DTHETA" Then
            If zGrid = zDYGrid_G Then getKwordPos = iDYKey_G
        ElseIf zEclipse = "DZ" Then
            If zGrid = zDZGrid_G Then getKwordPos = iDZKey_G
        ElseIf zEclipse = "PERMX" Or zEclipse = "PERMR" Or zEclipse = "PERMI" Then
            If zGrid = zPERMXGrid_G Then getKwordPos = iPERMXKey_G
        ElseIf zEclipse = "PERMY" Or zEclipse = "PERMTHT" Or zEclipse = "PERMJ" Then
            If zGrid = zPERMYGrid_G Then getKwordPos = iPERMYKey_G
        ElseIf zEclipse = "PERMZ" Or zEclipse = "PERMK" Then
            If zGrid = zPERMZGrid_G Then getKwordPos = iPERMZKey_G
        ElseIf zEclipse = "PORO" Then
            If zGrid = zPOROGrid_G Then getKwordPos = iPOROKey_G
        ElseIf zEclipse = "MULTX" Or zEclipse = "MULTR" Then
            If zGrid = zMULTXGrid_G Then getKwordPos = iMULTXKey_G
        ElseIf zEclipse = "MULTY" Or zEclipse = "MULTTHT" Then
            If zGrid = zMULTYGrid_G Then getKwordPos = iMULTYKey_G
        ElseIf zEclipse = "MULTZ" Then
            If zGrid = zMULTZGrid_G Then getKwordPos = iMULTZKey_G
        ElseIf zEclipse = "MULTX-" Or zEclipse = "MULTR-" Then
            If zGrid = zMULTXmGrid_G Then getKwordPos = iMULTXmKey_G
        ElseIf zEclipse = "MULTY-" Or zEclipse = "MULTTHT-" Then
            If zGrid = zMULTYmGrid_G Then getKwordPos = iMULTYmKey_G
        ElseIf zEclipse = "MULTZ-" Then
            If zGrid = zMULTZmGrid_G Then getKwordPos = iMULTZmKey_G
        ElseIf zEclipse = "HMMULTX" Then
            If zGrid = zMULTXGrid_G Then getKwordPos = iHMMULTXKey_G
        ElseIf zEclipse = "HMMULTY" Then
            If zGrid = zMULTXGrid_G Then getKwordPos = iHMMULTYKey_G
        ElseIf zEclipse = "HMMULTZ" Then
            If zGrid = zMULTXGrid_G Then

            End If
        ElseIf zEclipse = "ACTNUM" Then
            ' ACTNUM, NTG, DZNET, TOPS and MIDS are the last keywords in this stretch that require
            ' a matching grid name. Each returns 0 on any other grid.
            If zGrid = zACTNUMGrid_G Then getKwordPos = iACTNUMKey_G
        ElseIf zEclipse = "NTG" Then
            If zGrid = zNTGGrid_G Then getKwordPos = iNTGKey_G
        ElseIf zEclipse = "DZNET" Then
            If zGrid = zDZNETGrid_G Then getKwordPos = iDZNETKey_G
        ElseIf zEclipse = "TOPS" Then
            If zGrid = zTOPSGrid_G Then getKwordPos = iTOPSKey_G
        ElseIf zEclipse = "MIDS" Then
            If zGrid = zMIDSGrid_G Then getKwordPos = iMIDSKey_G
        ElseIf zEclipse = "LX" Then
            getKwordPos = iLXKey_G
        ElseIf zEclipse = "LY" Then
            getKwordPos = iLYKey_G
        ElseIf zEclipse = "LZ" Then
            getKwordPos = iLZKey_G
        ElseIf zEclipse = "FLUXNUM" Then
            getKwordPos = iFLUXNUMKey_G
        ElseIf zEclipse = "OPERNUM" Then
            getKwordPos = iOPERNUMKey_G
        ElseIf zEclipse = "MULTNUM" Then
            getKwordPos = iMULTNUMKey_G
        ElseIf zEclipse = "SIGMAV" Then
            getKwordPos = iSIGMAVKey_G
        ElseIf zEclipse = "SIGMAGDV" Then
            getKwordPos = iSIGMAGDVKey_G
        ElseIf zEclipse = "DIFFMMF" Then
            getKwordPos = iDIFFMMFKey_G
        ElseIf zEclipse = "MULTPV" Then
            getKwordPos = iMULTPVKey_G
        ElseIf zEclipse = "DZMTRXV" Then
            getKwordPos = iDZMTRXVKey_G
        ElseIf zEclipse = "DPNUM" Then
            getKwordPos = iDPNUMKey_G
        ElseIf zEclipse = "TRANX" Or zEclipse = "TRANR" Then
            getKwordPos = iTRANXKey_G
        ElseIf zEclipse = "TRANY" Or zEclipse = "TRANTHT" Then
            getKwordPos = iTRANYKey_G
        ElseIf zEclipse = "TRANZ" Then
            getKwordPos = iTRANZKey_G
        ElseIf zEclipse = "TRANX-" Or zEclipse = "TRANR-" Then
            ' The minus forms of TRAN map to separate m slots, mirroring the MULT minus entries
            ' but without a grid test.
            getKwordPos = iTRANXmKey_G
        ElseIf zEclipse = "TRANY-" Or zEclipse = "TRANTHT-" Then
            getKwordPos = iTRANYmKey_G
        ElseIf zEclipse = "TRANZ-" Then
            getKwordPos = iTRANZmKey_G
            'Fluid in Place
        ElseIf zEclipse = "PORV" Then
            ' PORV, like every keyword in this section, is returned without checking zGrid.
            getKwordPos = iPORVKey_G
        ElseIf zEclipse = "MULTPV" Then
            getKwordPos = iMULTPVKey_G
        ElseIf zEclipse = "SWATINIT" Then
            getKwordPos = iSWATINITKey_G
        ElseIf zEclipse = "PCW" Then
            getKwordPos = iPCWKey_G
        ElseIf zEclipse = "PCG" Then
            getKwordPos = iPCGKey_G
        ElseIf zEclipse = "SGCR" Then
            ' Each endpoint family in this run has seven entries: the base name plus X, X-, Y, Y-,
            ' Z and Z-, each with its own slot. For example, "SGCRY-" returns iSGCRYmKey_G and
            ' "SGCRY" returns iSGCRYKey_G.
            getKwordPos = iSGCRKey_G
        ElseIf zEclipse = "SGCRX" Then
            getKwordPos = iSGCRXKey_G
        ElseIf zEclipse = "SGCRX-" Then
            getKwordPos = iSGCRXmKey_G
        ElseIf zEclipse = "SGCRY" Then
            getKwordPos = iSGCRYKey_G
        ElseIf zEclipse = "SGCRY-" Then
            getKwordPos = iSGCRYmKey_G
        ElseIf zEclipse = "SGCRZ" Then
            getKwordPos = iSGCRZKey_G
        ElseIf zEclipse = "SGCRZ-" Then
            getKwordPos = iSGCRZmKey_G
        ElseIf zEclipse = "SGL" Then
            getKwordPos = iSGLKey_G
        ElseIf zEclipse = "SGLX" Then
            getKwordPos = iSGLXKey_G
        ElseIf zEclipse = "SGLX-" Then
            getKwordPos = iSGLXmKey_G
        ElseIf zEclipse = "SGLY" Then
            getKwordPos = iSGLYKey_G
        ElseIf zEclipse = "SGLY-" Then
            getKwordPos = iSGLYmKey_G
        ElseIf zEclipse = "SGLZ" Then
            getKwordPos = iSGLZKey_G
        ElseIf zEclipse = "SGLZ-" Then
            getKwordPos = iSGLZmKey_G
        ElseIf zEclipse = "SGU" Then
            getKwordPos = iSGUKey_G
        ElseIf zEclipse = "SGUX" Then
            getKwordPos = iSGUXKey_G
        ElseIf zEclipse = "SGUX-" Then
            getKwordPos = iSGUXmKey_G
        ElseIf zEclipse = "SGUY" Then
            getKwordPos = iSGUYKey_G
        ElseIf zEclipse = "SGUY-" Then
            getKwordPos = iSGUYmKey_G
        ElseIf zEclipse = "SGUZ" Then
            getKwordPos = iSGUZKey_G
        ElseIf zEclipse = "SGUZ-" Then
            getKwordPos = iSGUZmKey_G
        ElseIf zEclipse = "SOGCR" Then
            ' SOGCR and SOWCR follow the same seven-entry layout. Exact string equality keeps
            ' "SOGCRX" from being confused with "SOGCR".
            getKwordPos = iSOGCRKey_G
        ElseIf zEclipse = "SOGCRX" Then
            getKwordPos = iSOGCRXKey_G
        ElseIf zEclipse = "SOGCRX-" Then
            getKwordPos = iSOGCRXmKey_G
        ElseIf zEclipse = "SOGCRY" Then
            getKwordPos = iSOGCRYKey_G
        ElseIf zEclipse = "SOGCRY-" Then
            getKwordPos = iSOGCRYmKey_G
        ElseIf zEclipse = "SOGCRZ" Then
            getKwordPos = iSOGCRZKey_G
        ElseIf zEclipse = "SOGCRZ-" Then
            getKwordPos = iSOGCRZmKey_G
        ElseIf zEclipse = "SOWCR" Then
            getKwordPos = iSOWCRKey_G
        ElseIf zEclipse = "SOWCRX" Then
            getKwordPos = iSOWCRXKey_G
        ElseIf zEclipse = "SOWCRX-" Then
            getKwordPos = iSOWCRXmKey_G
        ElseIf zEclipse = "SOWCRY" Then
            getKwordPos = iSOWCRYKey_G
        ElseIf zEclipse = "SOWCRY-" Then
            getKwordPos = iSOWCRYmKey_G
        ElseIf zEclipse = "SOWCRZ" Then
            getKwordPos = iSOWCRZKey_G
        ElseIf zEclipse = "SOWCRZ-" Then
            getKwordPos = iSOWCRZmKey_G
        ElseIf zEclipse = "SWCR" Then
            ' SWCR, SWL and SWU repeat the seven-slot pattern, ungated by grid.
            getKwordPos = iSWCRKey_G
        ElseIf zEclipse = "SWCRX" Then
            getKwordPos = iSWCRXKey_G
        ElseIf zEclipse = "SWCRX-" Then
            getKwordPos = iSWCRXmKey_G
        ElseIf zEclipse = "SWCRY" Then
            getKwordPos = iSWCRYKey_G
        ElseIf zEclipse = "SWCRY-" Then
            getKwordPos = iSWCRYmKey_G
        ElseIf zEclipse = "SWCRZ" Then
            getKwordPos = iSWCRZKey_G
        ElseIf zEclipse = "SWCRZ-" Then
            getKwordPos = iSWCRZmKey_G
        ElseIf zEclipse = "SWL" Then
            getKwordPos = iSWLKey_G
        ElseIf zEclipse = "SWLX" Then
            getKwordPos = iSWLXKey_G
        ElseIf zEclipse = "SWLX-" Then
            getKwordPos = iSWLXmKey_G
        ElseIf zEclipse = "SWLY" Then
            getKwordPos = iSWLYKey_G
        ElseIf zEclipse = "SWLY-" Then
            getKwordPos = iSWLYmKey_G
        ElseIf zEclipse = "SWLZ" Then
            getKwordPos = iSWLZKey_G
        ElseIf zEclipse = "SWLZ-" Then
            getKwordPos = iSWLZmKey_G
        ElseIf zEclipse = "SWU" Then
            getKwordPos = iSWUKey_G
        ElseIf zEclipse = "SWUX" Then
            getKwordPos = iSWUXKey_G
        ElseIf zEclipse = "SWUX-" Then
            getKwordPos = iSWUXmKey_G
        ElseIf zEclipse = "SWUY" Then
            getKwordPos = iSWUYKey_G
        ElseIf zEclipse = "SWUY-" Then
            getKwordPos = iSWUYmKey_G
        ElseIf zEclipse = "SWUZ" Then
            getKwordPos = iSWUZKey_G
        ElseIf zEclipse = "SWUZ-" Then
            getKwordPos = iSWUZmKey_G
        ElseIf zEclipse = "KRG" Then
            ' KRG, KRO and KRW use the same directional layout of base, X, X-, Y, Y-, Z and Z-.
            getKwordPos = iKRGKey_G
        ElseIf zEclipse = "KRGX" Then
            getKwordPos = iKRGXKey_G
        ElseIf zEclipse = "KRGX-" Then
            getKwordPos = iKRGXmKey_G
        ElseIf zEclipse = "KRGY" Then
            getKwordPos = iKRGYKey_G
        ElseIf zEclipse = "KRGY-" Then
            getKwordPos = iKRGYmKey_G
        ElseIf zEclipse = "KRGZ" Then
            getKwordPos = iKRGZKey_G
        ElseIf zEclipse = "KRGZ-" Then
            getKwordPos = iKRGZmKey_G
        ElseIf zEclipse = "KRO" Then
            getKwordPos = iKROKey_G
        ElseIf zEclipse = "KROX" Then
            getKwordPos = iKROXKey_G
        ElseIf zEclipse = "KROX-" Then
            getKwordPos = iKROXmKey_G
        ElseIf zEclipse = "KROY" Then
            getKwordPos = iKROYKey_G
        ElseIf zEclipse = "KROY-" Then
            getKwordPos = iKROYmKey_G
        ElseIf zEclipse = "KROZ" Then
            getKwordPos = iKROZKey_G
        ElseIf zEclipse = "KROZ-" Then
            getKwordPos = iKROZmKey_G
        ElseIf zEclipse = "KRW" Then
            getKwordPos = iKRWKey_G
        ElseIf zEclipse = "KRWX" Then
            getKwordPos = iKRWXKey_G
        ElseIf zEclipse = "KRWX-" Then
            getKwordPos = iKRWXmKey_G
        ElseIf zEclipse = "KRWY" Then
            getKwordPos = iKRWYKey_G
        ElseIf zEclipse = "KRWY-" Then
            getKwordPos = iKRWYmKey_G
        ElseIf zEclipse = "KRWZ" Then
            getKwordPos = iKRWZKey_G
        ElseIf zEclipse = "KRWZ-" Then
            getKwordPos = iKRWZmKey_G
        ElseIf zEclipse = "KRWR" Then
            ' KRWR and KRGR are distinct names from KRW and KRG, and each family carries its own
            ' seven slots. An exact match on "KRW" never returns a KRWR slot.
            getKwordPos = iKRWRKey_G
        ElseIf zEclipse = "KRWRX" Then
            getKwordPos = iKRWRXKey_G
        ElseIf zEclipse = "KRWRX-" Then
            getKwordPos = iKRWRXmKey_G
        ElseIf zEclipse = "KRWRY" Then
            getKwordPos = iKRWRYKey_G
        ElseIf zEclipse = "KRWRY-" Then
            getKwordPos = iKRWRYmKey_G
        ElseIf zEclipse = "KRWRZ" Then
            getKwordPos = iKRWRZKey_G
        ElseIf zEclipse = "KRWRZ-" Then
            getKwordPos = iKRWRZmKey_G
        ElseIf zEclipse = "KRGR" Then
            getKwordPos = iKRGRKey_G
        ElseIf zEclipse = "KRGRX" Then
            getKwordPos = iKRGRXKey_G
        ElseIf zEclipse = "KRGRX-" Then
            getKwordPos = iKRGRXmKey_G
        ElseIf zEclipse = "KRGRY" Then
            getKwordPos = iKRGRYKey_G
        ElseIf zEclipse = "KRGRY-" Then
            getKwordPos = iKRGRYmKey_G
        ElseIf zEclipse = "KRGRZ" Then
            getKwordPos = iKRGRZKey_G
        ElseIf zEclipse = "KRGRZ-" Then
            getKwordPos = iKRGRZmKey_G
        ElseIf zEclipse = "KRORW" Then
            ' KRORW and KRORG complete the directional families with the same seven-entry layout.
            getKwordPos = iKRORWKey_G
        ElseIf zEclipse = "KRORWX" Then
            getKwordPos = iKRORWXKey_G
        ElseIf zEclipse = "KRORWX-" Then
            getKwordPos = iKRORWXmKey_G
        ElseIf zEclipse = "KRORWY" Then
            getKwordPos = iKRORWYKey_G
        ElseIf zEclipse = "KRORWY-" Then
            getKwordPos = iKRORWYmKey_G
        ElseIf zEclipse = "KRORWZ" Then
            getKwordPos = iKRORWZKey_G
        ElseIf zEclipse = "KRORWZ-" Then
            getKwordPos = iKRORWZmKey_G
        ElseIf zEclipse = "KRORG" Then
            getKwordPos = iKRORGKey_G
        ElseIf zEclipse = "KRORGX" Then
            getKwordPos = iKRORGXKey_G
        ElseIf zEclipse = "KRORGX-" Then
            getKwordPos = iKRORGXmKey_G
        ElseIf zEclipse = "KRORGY" Then
            getKwordPos = iKRORGYKey_G
        ElseIf zEclipse = "KRORGY-" Then
            getKwordPos = iKRORGYmKey_G
        ElseIf zEclipse = "KRORGZ" Then
            getKwordPos = iKRORGZKey_G
        ElseIf zEclipse = "KRORGZ-" Then
            getKwordPos = iKRORGZmKey_G
        ElseIf zEclipse = "SATNUM" Then
            ' These region-number keywords have a single slot each and no directional variants.
            ' IMBNUM here is a different slot from IMBNUMX further down.
            getKwordPos = iSATNUMKey_G
        ElseIf zEclipse = "EOSNUM" Then
            getKwordPos = iEOSNUMKey_G
        ElseIf zEclipse = "FIPNUM" Then
            getKwordPos = iFIPNUMKey_G
        ElseIf zEclipse = "IMBNUM" Then
            getKwordPos = iIMBNUMKey_G
        ElseIf zEclipse = "PVTNUM" Then
            getKwordPos = iPVTNUMKey_G
        ElseIf zEclipse = "MISCNUM" Then
            getKwordPos = iMISCNUMKey_G
        ElseIf zEclipse = "EQLNUM" Then
            getKwordPos = iEQLNUMKey_G
        ElseIf zEclipse = "ROCKNUM" Then
            getKwordPos = iROCKNUMKey_G
        ElseIf zEclipse = "KRNUMX" Or zEclipse = "KRNUMR" Then
            ' The R suffix aliases X and the T suffix aliases Y, for both plain and minus forms.
            ' For example, "KRNUMT-" returns iKRNUMYmKey_G, while KRNUMZ has no alias.
            getKwordPos = iKRNUMXKey_G
        ElseIf zEclipse = "KRNUMX-" Or zEclipse = "KRNUMR-" Then
            getKwordPos = iKRNUMXmKey_G
        ElseIf zEclipse = "KRNUMY" Or zEclipse = "KRNUMT" Then
            getKwordPos = iKRNUMYKey_G
        ElseIf zEclipse = "KRNUMY-" Or zEclipse = "KRNUMT-" Then
            getKwordPos = iKRNUMYmKey_G
        ElseIf zEclipse = "KRNUMZ" Then
            getKwordPos = iKRNUMZKey_G
        ElseIf zEclipse = "KRNUMZ-" Then
            getKwordPos = iKRNUMZmKey_G
        ElseIf zEclipse = "IMBNUMX" Or zEclipse = "IMBNUMR" Then
            ' IMBNUM directional entries use the same R/X and T/Y aliasing as the KRNUM entries
            ' just above.
            getKwordPos = iIMBNUMXKey_G
        ElseIf zEclipse = "IMBNUMX-" Or zEclipse = "IMBNUMR-" Then
            getKwordPos = iIMBNUMXmKey_G
        ElseIf zEclipse = "IMBNUMY" Or zEclipse = "IMBNUMT" Then
            getKwordPos = iIMBNUMYKey_G
        ElseIf zEclipse = "IMBNUMY-" Or zEclipse = "IMBNUMT-" Then
            getKwordPos = iIMBNUMYmKey_G
        ElseIf zEclipse = "IMBNUMZ" Then
            getKwordPos = iIMBNUMZKey_G
        ElseIf zEclipse = "IMBNUMZ-" Then
            getKwordPos = iIMBNUMZmKey_G
        ElseIf zEclipse = "SGAS" Then
            ' SGAS, SWAT, SOIL, PRESSURE, PBUB and OILAPI are returned without a grid test.
            getKwordPos = iSGASKey_G
        ElseIf zEclipse = "SWAT" Then
            getKwordPos = iSWATKey_G
        ElseIf zEclipse = "SOIL" Then
            getKwordPos = iSOILKey_G
        ElseIf zEclipse = "PRESSURE" Then
            getKwordPos = iPRESSUREKey_G
        ElseIf zEclipse = "PBUB" Then
            getKwordPos = iPBUBKey_G
        ElseIf zEclipse = "OILAPI" Then
            getKwordPos = iOILAPIKey_G
        ElseIf zEclipse = "RS" Then
            ' RS is the only keyword after MIDS that is gated on a grid name. "RS" on any grid
            ' other than zRSGrid_G falls through with the initial 0.
            If zGrid = zRSGrid_G Then getKwordPos = iRSKey_G
        End If
    End Function

End Module
