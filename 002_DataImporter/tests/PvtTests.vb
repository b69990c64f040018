Imports System.IO
Imports Xunit

Public Class PvtTests
    Private Const PVDG As String = "PVDG" & vbLf & " 100 0.010 0.015" & vbLf & " 300 0.004 0.020 /"
    Private Const PVTW As String = "PVTW" & vbLf & " 200 1.02 4.5E-5 0.5 0 /"
    Private Const PVTO As String = "PVTO" & vbLf & " 50 100 1.20 1.0" & vbLf & "    200 1.18 1.1 /" & vbLf & " 90 150 1.30 0.9" & vbLf & "    250 1.28 1.0 /" & vbLf & "/"

    Private Function Rows(dat As String, header As String) As String
        dat = dat.Replace(vbCr, "")
        Dim at As Integer = dat.IndexOf(header & vbLf, StringComparison.Ordinal)
        Assert.True(at >= 0, header & " missing")
        Dim body As New List(Of String)
        For Each line As String In dat.Substring(at + header.Length + 1).Split(CChar(vbLf))
            If line.Trim() = "" OrElse line.StartsWith("*") Then Exit For
            body.Add(String.Join(" ", line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))
        Next
        Return String.Join("; ", body)
    End Function

    ''' <summary>
    ''' Dead oil (PVDO, PVDG, PVTW) in two PVT regions: one *PVT table a region on one pressure
    ''' column (bar to kPa), Bg interpolated as its reciprocal, and the water properties.
    ''' </summary>
    <Fact>
    Public Sub DeadOilInTwoRegions()
        Dim dat As String = TranslateText(Deck("PROPS", "PVDO" & vbLf & " 100 1.20 1.0" & vbLf & " 200 1.18 1.1 /" & vbLf & " 100 1.10 2.0" & vbLf & " 200 1.08 2.1 /" & vbLf &
                                                        PVDG & vbLf & " 100 0.011 0.015" & vbLf & " 300 0.005 0.020 /" & vbLf & PVTW & vbLf & " 200 1.03 4.5E-5 0.5 0 /" & vbLf &
                                                        "REGIONS" & vbLf & "PVTNUM" & vbLf & " 6*1 6*2 /").Replace("DISGAS" & vbLf, "").Replace(" 1 1 10 10 /", " 1 2 10 10 /"))
        Assert.Equal("10000 0 1.2 0.01 1 0.015; 20000 0 1.18 0.00571428571428571 1.1 0.0175; 30000 0 1.16 0.004 1.2 0.02", Rows(dat, "*PVT BG 1"))
        Assert.Equal("10000 0 1.1 0.011 2 0.015; 20000 0 1.08 0.006875 2.1 0.0175; 30000 0 1.06 0.005 2.2 0.02", Rows(dat, "*PVT BG 2"))
        AssertInOrder(dat, "*REFPW 20000", "*BWI 1.02", "*BWI 1.03")
    End Sub

    ''' <summary>
    ''' Live oil with an extended PVTO: the saturated rows in *PVT, and each record's undersaturated
    ''' branch in *BOT and *VOT.
    ''' </summary>
    <Fact>
    Public Sub LiveOilWithUndersaturatedBranches()
        Dim dat As String = TranslateText(Deck("PROPS", PVTO & vbLf & PVDG & vbLf & PVTW))
        Assert.StartsWith("10000 50 1.2 0.01 1 0.015; 15000 90 1.3 0.00727272727272727 0.9 0.01625", Rows(dat, "*PVT BG 1"))
        AssertInOrder(dat, "*BOT 1" & vbLf & "10000 1.20" & vbLf & "20000 1.18", "*BOT 1" & vbLf & "15000 1.30" & vbLf & "25000 1.28",
                      "*VOT 1" & vbLf & "10000 1.0 " & vbLf & "20000 1.1 ")
    End Sub

    ''' <summary>PVTO with PVTG (vaporised oil): the *PVTCOND table with Rv, and *BGUST/*VGUST.</summary>
    <Fact>
    Public Sub VaporisedOil()
        Dim dat As String = TranslateText(Deck("PROPS", PVTO & vbLf & "PVTG" & vbLf & " 100 0.0001 0.010 0.015" & vbLf & "     0.0 0.011 0.016 /" & vbLf &
                                                        " 300 0.0002 0.004 0.020" & vbLf & "     0.0 0.0045 0.021 /" & vbLf & "/" & vbLf & PVTW).Replace("DISGAS", "DISGAS" & vbLf & "VAPOIL"))
        Assert.StartsWith("10000 50 0.0001 1.2 0.01 1 0.015; 15000 90 0.000125 1.3", Rows(dat, "*PVTCOND BG 1"))
        Assert.Equal("0.0001 0.010; 0.0 0.011", Rows(dat, "*BGUST 1"))
        Assert.Equal("0.0001 0.015; 0.0 0.016", Rows(dat, "*VGUST 1"))
    End Sub

    ''' <summary>
    ''' API tracking: an *APIGRAD table for each oil's API (converted), *PVTAPI tables, and the oil
    ''' tables kept in PVCO order in zPVO_G for the API readers.
    ''' </summary>
    <Fact>
    Public Sub ApiTracking()
        Dim dat As String = TranslateText(Deck("DISGAS", "API", "PROPS", "PVTO" & vbLf & " 50 100 1.20 1.0" & vbLf & " 90 150 1.30 0.9" & vbLf & "    250 1.28 1.0 /" & vbLf & "/" & vbLf &
                                               " 60 100 1.25 0.8" & vbLf & " 95 150 1.35 0.7" & vbLf & "    250 1.33 0.8 /" & vbLf & "/" & vbLf & PVDG & vbLf & PVDG.Substring(5) & vbLf &
                                               PVTW & vbLf & " 200 1.02 4.5E-5 0.5 0 /" & vbLf & "GRAVITY" & vbLf & " 40 1.0 0.7 /" & vbLf & " 30 1.0 0.7 /").Replace(" 1 1 10 10 /", " 1 2 10 10 /"))
        Assert.Equal("10000 60 1.25 0.8; 15000 95 1.35 0.7", Rows(dat, "*APIGRAD 876.160990712074"))
        Assert.Equal("10000 50 1.20 1.0; 15000 90 1.30 0.9", Rows(dat, "*APIGRAD 825.072886297376"))
        Assert.StartsWith("10000 60 1.25 0.01 0.8 0.015", Rows(dat, "*PVTAPI BG 2"))
        Assert.Contains("150 95 1.35 0.7", zPVO_G)
    End Sub

    ''' <summary>A PVTO record short of a column leaves its region untranslated and says why.</summary>
    <Fact>
    Public Sub ShortPvtoRecordIsRejected()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "di-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "CASE.DATA"), Deck("PROPS", "PVTO" & vbLf & " 50 100 1.20" & vbLf & "    200 1.18 1.1 /" & vbLf & "/" & vbLf & PVDG & vbLf & PVTW))
        Dim dat As String = File.ReadAllText(TranslateFile(Path.Combine(dir, "CASE.DATA"), Path.Combine(dir, "CASE_imex.dat")))
        Assert.DoesNotContain("*PVT BG", dat)
        Assert.Contains("ERROR: PVTO table 1 has a record with fewer than four columns", File.ReadAllText(Path.Combine(dir, "CASE_imex.dbg")))
    End Sub
End Class
