Imports Xunit

Public Class PropsTests
    ''' <summary>
    ''' ROCK, DENSITY and a PROPS array reach the IMEX deck, the array after the rel-perm tables (*SWT).
    ''' </summary>
    <Fact>
    Public Sub RockDensityAndArrayAreTranslated()
        Dim dat As String = TranslateText(Deck("PROPS", "ROCK" & vbLf & " 250 5.0E-5 /" & vbLf &
                                                       "DENSITY" & vbLf & " 850 1000 0.9 /" & vbLf &
                                                       "SWL" & vbLf & " 12*0.2 /"))
        Assert.Matches("\*PRPOR\s+25000", dat)
        Assert.Matches("\*CPOR\s+5(\.0)?E-0*7", dat)
        Assert.Matches("\*DENSITY \*OIL 850", dat)
        Assert.Matches("\*DENSITY \*GAS 0\.9", dat)
        Assert.Matches("\*DENSITY \*WATER 1000", dat)
        Assert.Matches("\*BSWCON \*ALL\s+12\*0\.2", dat)
        Assert.True(dat.IndexOf("*BSWCON") > dat.IndexOf("*SWT"))
    End Sub

    ''' <summary>
    ''' ROCKTAB with ROCKNUM gives *CROCKTAB tables with *CTYPE; GRAVITY gives densities.
    ''' </summary>
    <Fact>
    Public Sub RockTablesWithRegionsAndGravity()
        Dim dat As String = TranslateText(Deck(" 1 1 10 10 /", "ROCKCOMP" & vbLf & " REVERS 2 /",
                                               "PROPS", "ROCKTAB" & vbLf & " 100 0.99 1.0" & vbLf & " 300 1.01 1.0 /" & vbLf &
                                                        " 100 0.98 1.0" & vbLf & " 300 1.02 1.0 /" & vbLf &
                                                        "GRAVITY" & vbLf & " 30 1.0 0.7 /" & vbLf &
                                                        "REGIONS" & vbLf & "ROCKNUM" & vbLf & " 6*1 6*2 /"))
        Assert.Matches("\*CROCKTYPE 1\s+\*CROCKTAB \*TRANMULT\s+10000 0\.99 1", dat)
        Assert.Matches("\*CROCKTYPE 2\s+\*CROCKTAB \*TRANMULT\s+10000 0\.98 1", dat)
        Assert.Matches("\*CTYPE \*ALL\s+6\*1\s+6\*2", dat)
        Assert.Matches("\*DENSITY \*OIL 87", dat)
    End Sub
End Class
