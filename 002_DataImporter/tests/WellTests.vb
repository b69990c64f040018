Imports System.Text.RegularExpressions
Imports Xunit

Public Class WellTests
    ''' <summary>
    ''' Two producers (completed through a name pattern with defaulted I and J) and an injector:
    ''' each *WELL, its *OPERATE and *MONITOR lines and *PERF rows with the deck's cells before
    ''' the next time card, then the shut-in and the later time cards in order; a comment among
    ''' the records is kept.
    ''' </summary>
    <Fact>
    Public Sub WellsReachTheRunSection()
        Dim dat As String = TranslateText(Deck("SCHEDULE",
            "WELSPECS" & vbLf & " 'PROD1' 'G1' 1 1 2000 'OIL' /" & vbLf & " 'PROD2' 'G1' 3 2 1* 'OIL' /" & vbLf & "-- the injector" & vbLf & " 'INJ1' 'G2' 2 1 2000 'WATER' /" & vbLf & "/" & vbLf &
            "COMPDAT" & vbLf & " 'PROD*' 2* 1 2 'OPEN' 1* 1* 0.2 /" & vbLf & " 'INJ1' 2 1 1 2 'OPEN' 1* 1* 0.2 /" & vbLf & "/" & vbLf &
            "WCONPROD" & vbLf & " 'PROD1' 'OPEN' 'ORAT' 1000 4* 100 /" & vbLf & " 'PROD2' 'OPEN' 'ORAT' 800 4* 100 /" & vbLf & "/" & vbLf &
            "WCONINJE" & vbLf & " 'INJ1' 'WATER' 'OPEN' 'RATE' 1500 1* 400 /" & vbLf & "/" & vbLf &
            "WCUTBACK" & vbLf & " 'PROD1' 0.8 /" & vbLf & "/" & vbLf &
            "DATES" & vbLf & " 1 MAR 2020 /" & vbLf & "/" & vbLf &
            "WELOPEN" & vbLf & " 'PROD2' 'SHUT' /" & vbLf & "/"))
        AssertInOrder(dat, "*WELL 'PROD1' *ATTACHTO 'G1'", "*BHPDEPTH 'PROD1' 2000.0", "*WELL 'PROD2' *ATTACHTO 'G1'", "*WELL 'INJ1' *ATTACHTO 'G2'",
                      "*PRODUCER 'PROD1'", "*OPERATE *MAX *STO 1000", "*OPERATE *MIN *BHP 10000", "*MONITOR *MAX *WCUT 0.8 *SHUTIN",
                      "*PERF *GEOA  'PROD1'", " 1 1 1 1.0", " 1 1 2 1.0", "*OPEN 'PROD1'",
                      "*PRODUCER 'PROD2'", " 3 2 1 1.0", " 3 2 2 1.0", "*INJECTOR *MOBWEIGHT 'INJ1'", "*INCOMP *WATER", "*OPERATE *MAX *STW 1500",
                      " 2 1 1 1.0", " 2 1 2 1.0", "*OPEN 'INJ1'", "*DATE 2020 3 1", "*SHUTIN 'PROD2'", "*TIME 70", "*TIME 90", "*STOP")
        ' A comment among a keyword's records is kept.
        Assert.Contains("** the injector", dat)
    End Sub

    ''' <summary>GCONPROD with its action items defaulted gives the group a *GTARGET, not a *MAX.</summary>
    <Fact>
    Public Sub GroupRateControlIsATarget()
        Dim dat As String = TranslateText(Deck("SCHEDULE", "WELSPECS" & vbLf & " 'P1' 'G1' 1 1 2000 'OIL' /" & vbLf & "/" & vbLf &
                                                           "GCONPROD" & vbLf & " 'G1' 'GRAT' 2* 5000 /" & vbLf & "/"))
        AssertInOrder(dat, "*GCONP 'G1'", "*GTARGET *STG  5000 *CONT")
    End Sub

    ''' <summary>VFPPROD gives a *PTUBE1 table in the run section, one BHP row per flow rate.</summary>
    <Fact>
    Public Sub ProductionTableReachesTheRunSection()
        Dim dat As String = TranslateText(Deck("SCHEDULE", "VFPPROD" & vbLf & " 1 2000 OIL WCT GOR THP /" & vbLf & " 100 200 /" & vbLf & " 50 /" & vbLf &
                                                           " 0 /" & vbLf & " 0 /" & vbLf & " 0 /" & vbLf & " 1 1 1 1 150 160 /"))
        AssertInOrder(dat, "*RUN", "*PTUBE1 1", "*DEPTH 2000", "*OIL", "100 200", "*WHP", "5000", "*BHP", "1 1 1 1 15000", "2 1 1 1 16000")
        Assert.Matches("2 1 1 1 16000\r?\n\S", dat)
    End Sub

    ''' <summary>
    ''' WELSPECL and COMPDATL in a CARFIN give refined-cell *PERF rows; an EQUALS there that gives
    ''' only the I bounds sets its array on the refined block group.
    ''' </summary>
    <Fact>
    Public Sub LocalGridWellIsPerforatedInRefinedCells()
        Dim dat As String = TranslateText(Deck("DISGAS", "LGR" & vbLf & " 1 100 /",
                                               "NOECHO", "CARFIN" & vbLf & " 'LGR1' 1 2 1 1 1 2 4 2 4 /" & vbLf & "EQUALS" & vbLf & " 'PORO' 0.3 1 2 /" & vbLf & "/" & vbLf & "ENDFIN",
                                               "SCHEDULE", "WELSPECL" & vbLf & " 'P1' 'G1' 'LGR1' 2 1 2000 'OIL' /" & vbLf & "/" & vbLf &
                                                           "COMPDATL" & vbLf & " 'P1' 'LGR1' 2 1 1 2 'OPEN' /" & vbLf & "/" & vbLf &
                                                           "WCONPROD" & vbLf & " 'P1' 'OPEN' 'ORAT' 1000 4* 100 /" & vbLf & "/"))
        AssertInOrder(dat, "*SBLOCKGROUP 'LGR1_EQUALS'", "*POR *SBG 'LGR1_EQUALS'", "2*0.3",
                      "*WELL 'P1' *ATTACHTO 'G1'", "*PERF *GEOA  'P1'", " 1 1 1 / 2 1 1 1.0", " 1 1 1 / 2 1 2 1.0", "*OPEN 'P1'")
    End Sub

    ''' <summary>
    ''' A name pattern reaches each matching well alone: each gets the record's own converted WI
    ''' and its own model shut-in, and a shorter name that does not match gets nothing.
    ''' </summary>
    <Fact>
    Public Sub PatternRecordsReachEachMatchingWell()
        Dim dat As String = TranslateText(Deck("SCHEDULE",
            "WELSPECS" & vbLf & " 'PROD1' 'G1' 1 1 2000 'OIL' 3* 'NO' /" & vbLf & " 'P3' 'G1' 3 1 2000 'OIL' /" & vbLf & " 'PROD2' 'G1' 2 1 2000 'OIL' /" & vbLf & "/" & vbLf &
            "COMPDAT" & vbLf & " 'PROD*' 2* 1 1 'OPEN' 1* 1.5 /" & vbLf & "/" & vbLf &
            "WCONHIST" & vbLf & " 'PROD*' 'STOP' 'ORAT' 100 /" & vbLf & "/"))
        AssertInOrder(dat, "*PERF *WI  'PROD1'", " 1 1 1 175.91181", "*PERF *WI  'PROD2'", " 2 1 1 175.91181")
        Assert.DoesNotMatch("\*PERF .*'P3'", dat)
        Assert.Single(Regex.Matches(dat, "\*MODELSHUT 'PROD1' \*OFF"))
    End Sub

    ''' <summary>GLIFTOPT with a defaulted lift gas rate sets nothing; the records after it are translated.</summary>
    <Fact>
    Public Sub GasLiftAfterADefaultedRate()
        Dim dat As String = TranslateText(Deck("SCHEDULE", "WELSPECS" & vbLf & " 'P1' 'G1' 1 1 2000 'OIL' /" & vbLf & " 'P2' 'G2' 2 1 2000 'OIL' /" & vbLf & "/" & vbLf &
                                                           "GLIFTOPT" & vbLf & " 'G1' /" & vbLf & " 'G2' 5000 /" & vbLf & "/"))
        AssertInOrder(dat, "*GLIFT *RATE 'P2'", "5000")
        Assert.DoesNotContain("*GLIFT *RATE 'P1'", dat)
    End Sub

    ''' <summary>In dual porosity, COMPDAT layers of the lower half are fracture cells.</summary>
    <Fact>
    Public Sub DualPorosityPerforationsAreFractureCells()
        Dim dat As String = TranslateText(Deck("DISGAS", "DUALPORO", "NOECHO", "SIGMAV" & vbLf & " 24*0.1 /",
                                               "SCHEDULE", "WELSPECS" & vbLf & " 'P1' 'G1' 1 1 2000 'OIL' /" & vbLf & "/" & vbLf &
                                                           "COMPDAT" & vbLf & " 'P1' 2* 3 4 'OPEN' /" & vbLf & "/" & vbLf &
                                                           "WCONPROD" & vbLf & " 'P1' 'OPEN' 'ORAT' 1000 4* 100 /" & vbLf & "/").
                                          Replace(" 3 2 2 /", " 3 2 4 /").Replace("12*", "24*").Replace("6*10 6*20", "12*10 12*20"))
        AssertInOrder(dat, "*DUALPOR", "*PERF *GEOA  'P1'", " 1 1 1 FR 1.0", " 1 1 2 FR 1.0", "*OPEN 'P1'")
    End Sub
End Class
