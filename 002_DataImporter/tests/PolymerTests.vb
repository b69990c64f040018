Imports Xunit

Public Class PolymerTests
    ''' <summary>
    ''' PLYVISC, PLYROCK and PLYADS reach the IMEX deck as the three polymer tables; POLYMER and
    ''' API go into *MODEL, so neither gets a warning bracket or an entry in the list.
    ''' </summary>
    <Fact>
    Public Sub PolymerTablesAreTranslated()
        Dim dat As String = TranslateText(Deck("DISGAS", "POLYMER" & vbLf & "API",
                                               "PROPS", "PLYVISC" & vbLf & " 0.0 1.0" & vbLf & " 2.0 20.0 /" & vbLf &
                                                        "PLYROCK" & vbLf & " 0.1 1.5 2000 2 0.0001 /" & vbLf &
                                                        "PLYADS" & vbLf & " 0.0 0.0" & vbLf & " 2.0 0.00005 /" & vbLf &
                                                        "PLYMAX" & vbLf & " 2.0 0 /"))
        Assert.Matches("\*PMIX \*TABLE\s+0\.0\s+1\.0\s+2\.0\s+20\.0", dat)
        Assert.Matches("\*PPERM\s+1\s+0\.9\s+1\.5\s+0\.2\s+0\.2", dat)
        Assert.Matches("\*PADSORP\s+0\.0\s+0\s+2\.0\s+0\.1\s", dat)
        Assert.Contains("*MODEL *API-INT_POLY", dat)
        Assert.DoesNotMatch("\*\* (POLYMER|API)\s", dat)
        Assert.Null(UnTranslatedReason("POLYMER"))
        Assert.Null(UnTranslatedReason("API"))
    End Sub
End Class
