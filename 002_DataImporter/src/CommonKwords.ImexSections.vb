' Translates a grid or property keyword into the integer section it belongs to, using one
' case-sensitive Select Case lookup. Any key not listed yields 0, the Integer default. On a
' runtime error the message is reported and the value assigned so far is returned.
Partial Module CommonKwords

    ''' <summary>
    ''' iSect is the caller's current section. Only the multiplier keywords read it, and the
    ''' function changes neither argument despite ByRef.
    ''' </summary>
    Public Function getImexSectionEquiv(ByRef zKey As String, ByRef iSect As Integer) As Integer
        On Error GoTo gerror

        Select Case zKey


            Case "DX", "DY", "DZ", "DR", "DTHETA"
                getImexSectionEquiv = 2
            Case "PERMX", "PERMR", "PERMY", "PERMTHT", "PERMZ"
                getImexSectionEquiv = 2
            Case "PORO"
                getImexSectionEquiv = 2
            Case "LX", "LY", "LZ"
                getImexSectionEquiv = 2
            Case "MULTX", "MULTR", "MULTY", "MULTTHT", "MULTZ"
                ' Multipliers seen while iSect is 8 map to 7. For example, MULTX with iSect 8
                ' returns 7, while with iSect 2 it returns 2.
                If iSect = 8 Then
                    getImexSectionEquiv = 7
                Else
                    getImexSectionEquiv = 2
                End If
            Case "MULTX-", "MULTR-", "MULTY-", "MULTTHT-", "MULTZ-"
                If iSect = 8 Then
                    getImexSectionEquiv = 7
                Else
                    getImexSectionEquiv = 2
                End If
            Case "TOPS", "NTG", "DZNET"
                getImexSectionEquiv = 2
            Case "ACTNUM"
                getImexSectionEquiv = 2
            Case "MULTPV"
                getImexSectionEquiv = 2
            Case "MULTNUM", "FLUXNUM", "OPERNUM", "MIDS", "DPNUM"
                getImexSectionEquiv = 2
            Case "PORV"
                getImexSectionEquiv = 2
            Case "MULTPV"
                getImexSectionEquiv = 2
            Case "SWATINIT"
                getImexSectionEquiv = 5
            Case "SWCR", "SOGCR", "SOWCR", "SGCR", "SWL", "SGL", "DUMMY_CONNATE_LIQUID_KEY", "SGL", "SWL", "SWU", "SGU", "KRW", "KRO", "KRG", "KRWR", "KRGR", "KRORW", "KRORG", "PCW", "PCG"
                getImexSectionEquiv = 4
            Case "SWAT", "PBUB", "PRESSURE", "SGAS", "SWAT", "SOIL", "RS"
                getImexSectionEquiv = 5
            Case "PVTNUM"
                getImexSectionEquiv = 3
            Case "EQLNUM"
                getImexSectionEquiv = 5
            Case "EOSNUM"
                getImexSectionEquiv = 3
            Case "SATNUM"
                getImexSectionEquiv = 4
            Case "ROCKNUM"
                getImexSectionEquiv = 2
        End Select

' The normal path and the error handler both exit here, so errors inside the lookup do not
' propagate to the caller.
L80:
        Exit Function

gerror:
        ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - getImexSectionEquiv", False)
        Resume L80
    End Function

End Module
