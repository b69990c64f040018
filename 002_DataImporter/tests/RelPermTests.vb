Imports System.Text.RegularExpressions
Imports Xunit

Public Class RelPermTests
    Private Const SWOF As String = "SWOF" & vbLf & " 0.2 0.0 1.0 0" & vbLf & " 0.6 0.3 0.2 0" & vbLf & " 1.0 1.0 0.0 0 /"
    Private Const SGOF As String = "SGOF" & vbLf & " 0.0 0.0 1.0 0" & vbLf & " 0.4 0.5 0.1 0" & vbLf & " 0.8 1.0 0.0 0 /"

    ''' <summary>
    ''' SWOF and SGOF of two saturation regions give *RPT 1 and 2, each with *SGT and *SWT, after
    ''' the *KROIL model of STONE1.
    ''' </summary>
    <Fact>
    Public Sub SwofSgofTwoRegionsWithStone()
        Dim dat As String = TranslateText(Deck("PROPS", SWOF & vbLf & " 0.25 0.0 1.0 0" & vbLf & " 1.0 0.8 0.0 0 /" & vbLf &
                                                        SGOF & vbLf & " 0.0 0.0 1.0 0" & vbLf & " 0.8 0.9 0.0 0 /" & vbLf & "STONE1" & vbLf &
                                                        "REGIONS" & vbLf & "SATNUM" & vbLf & " 6*1 6*2 /").Replace(" 1 1 10 10 /", " 2 1 10 10 /"))
        Assert.Matches("\*KROIL \*STONE1\s+\*RPT 1\s+\*SGT\s+0\s+0\s+1\.0\s+0\s", dat)
        Assert.Matches("\*RPT 1(\s+\S+)*?\s+\*SWT\s+0\.2\s+0\s+1\.0\s+0\s(\s+\S+)*?\s+0\.6\s+0\.3\s+0\.2\s+0\s", dat)
        Assert.Matches("\*RPT 2\s+\*SGT(\s+\S+)*?\s+0\.8\s+0\.9\s+0\s+0\s+\*SWT\s+0\.25\s+0\s+1\.0\s+0\s", dat)
    End Sub

    ''' <summary>SWFN, SGFN and SOF3 give the same *SWT and *SGT as the equivalent SWOF and SGOF.</summary>
    <Fact>
    Public Sub FamilyTwoMatchesSwofSgof()
        Dim familyOne As String = TranslateText(Deck("PROPS", SWOF & vbLf & SGOF))
        Dim familyTwo As String = TranslateText(Deck("PROPS", "SWFN" & vbLf & " 0.2 0.0 0" & vbLf & " 0.6 0.3 0" & vbLf & " 1.0 1.0 0 /" & vbLf &
                                                              "SGFN" & vbLf & " 0.0 0.0 0" & vbLf & " 0.4 0.5 0" & vbLf & " 0.8 1.0 0 /" & vbLf &
                                                              "SOF3" & vbLf & " 0.0 0.0 0.0" & vbLf & " 0.4 0.2 0.1" & vbLf & " 0.8 1.0 1.0 /"))
        Assert.Equal(Tables(familyOne), Tables(familyTwo))
        Assert.Contains("*SWT", Tables(familyTwo))
    End Sub

    ''' <summary>A relative permeability above 1, out of the checked limits, is held at 1.</summary>
    <Fact>
    Public Sub OutOfLimitValueIsHeld()
        Dim dat As String = TranslateText(Deck("PROPS", "SWOF" & vbLf & " 0.2 0.0 1.0 0" & vbLf & " 1.0 1.5 0.0 0 /"))
        Assert.Matches("\*SWT(\s+\S+)*?\s+1\.0\s+1\s+0\s+0\s", dat)
    End Sub

    ''' <summary>With hysteresis, each region also gets its imbibition table, *SWTI (Sw, krow, krw).</summary>
    <Fact>
    Public Sub HysteresisAddsImbibitionTables()
        Dim dat As String = TranslateText(Deck(" 1 1 10 10 /", "SATOPTS" & vbLf & " HYSTER /", "PROPS", SWOF & vbLf & "REGIONS" & vbLf & "IMBNUM" & vbLf & " 12*1 /"))
        AssertInOrder(dat, "*RPT 1", "*SWT", "*SWTI" & vbLf & "0.2  1.0  0.0", "0.6  0.2  0.3", "1.0  0.0  1.0")
    End Sub

    Private Function Tables(dat As String) As String
        Dim m As Match = Regex.Match(dat, "\*RPT 1\s+(\*SGT[\s\S]*?)\s*\*\*\*\*")
        Return Regex.Replace(m.Groups(1).Value, "\s+", " ").Replace(".0 ", " ")
    End Function
End Class
