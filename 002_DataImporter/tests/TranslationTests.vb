Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Xunit

Public Class TranslationTests
    ''' <summary>
    ''' The IMEX dictionary puts the sections in IMEX order with the grid arrays, and the list of
    ''' keywords not translated tells an unknown keyword from a null one, each echoed in its warning
    ''' bracket.
    ''' </summary>
    <Fact>
    Public Sub DeckTranslatesInImexSectionOrder()
        Dim dat As String = TranslateText(File.ReadAllText(DeckPath("BASIC.DATA")))
        AssertInOrder(dat.Replace("*GRID  *VARI", "*GRID *VARI"), "RESULTS SIMULATOR IMEX", "*INUNIT *SI", vbLf & "*GRID *VARI 3 2 2", "*DI *IVAR", "*POR *ALL",
                      "*PERMK *ALL", vbLf & "*MODEL *BLACKOIL", vbLf & "*INITIAL", "*REFPRES 20000", vbLf & "*NUMERICAL", vbLf & "*RUN",
                      "*DATE 2020 1 1", "*TIME 30", "*STOP")
        ' Each is echoed as comments inside the bracket of its warning type.
        AssertInOrder(dat, "** WARNING: keyword not translated to IMEX", "** NUPCOL", "** END OF KEYWORD NOT TRANSLATED",
                      "** NOTE: keyword has no effect in IMEX", "** NOECHO", "** END OF KEYWORD WITH NO EFFECT")
        Assert.Equal("UNKNOWN", UnTranslatedReason("NUPCOL"))
        Assert.Equal("NULL", UnTranslatedReason("NOECHO"))
        Assert.Null(UnTranslatedReason("OIL"))
    End Sub

    ''' <summary>On a machine whose culture writes a decimal comma, the deck still gets decimal points.</summary>
    <Fact>
    Public Sub DecimalPointUnderCommaCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Matches("\*POR \*ALL\s+12\*0\.25\s", TranslateText(Deck()))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' The command line's silent path (-IN, -OUT, -SILENT, -NONULLS): DoTranslation writes the
    ''' deck, the debug log and the list, and no window opens. A keyword repeated in a section is
    ''' listed once, even as the list's first entry.
    ''' </summary>
    <Fact>
    Public Sub SilentCommandLineWritesDeckLogAndList()
        Dim dir As String = SilentTranslation(Deck("NUPCOL", " 4 /" & vbLf & "NUPCOL"), "CASE_imex.dat")
        Assert.Empty(System.Windows.Forms.Application.OpenForms)
        Assert.Contains("*RUN", File.ReadAllText(Path.Combine(dir, "CASE_imex.dat")))
        Assert.True(File.Exists(Path.Combine(dir, "CASE_imex.dbg")))
        Dim list As String = File.ReadAllText(Path.Combine(dir, "CASE_imex.txt"))
        Assert.Single(Regex.Matches(list, "NUPCOL\s+RUNSPEC\s+UNKNOWN"))
        ' The list ends with every processed keyword, the last one included.
        Assert.EndsWith("END", list.TrimEnd())
    End Sub

    ''' <summary>
    ''' A deck with no keywords still gets its list, ending with the model lines, and an output
    ''' extension in mixed case gives the list its own .txt file beside the deck.
    ''' </summary>
    <Fact>
    Public Sub ListOfADeckWithoutKeywords()
        Dim dir As String = SilentTranslation("-- nothing yet" & vbLf, "CASE_imex.Dat")
        Assert.Contains("*RUN", File.ReadAllText(Path.Combine(dir, "CASE_imex.Dat")))
        Assert.EndsWith("TOTAL WELLS: 0", File.ReadAllText(Path.Combine(dir, "CASE_imex.txt")).TrimEnd())
    End Sub

    ''' <summary>
    ''' Writes the deck as CASE.DATA in a new folder and runs frmECL's DoTranslation on it as the
    ''' command line's silent path does; returns the folder.
    ''' </summary>
    Private Function SilentTranslation(deckText As String, outName As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "di-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim zIn As String = Path.Combine(dir, "CASE.DATA")
        File.WriteAllText(zIn, deckText)
        StartBehindLicence()
        qSilent_G = True : qSendback_G = False
        Using form As New frmECL()
            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            GetType(frmECL).GetField("zInFile", flags).SetValue(form, zIn)
            GetType(frmECL).GetField("zOutFile", flags).SetValue(form, Path.Combine(dir, outName))
            GetType(frmECL).GetField("qNulls", flags).SetValue(form, False)
            GetType(frmECL).GetField("qComments", flags).SetValue(form, True)
            GetType(frmECL).GetMethod("DoTranslation", flags).Invoke(form, Nothing)
            Assert.False(form.Visible)
        End Using
        Return dir
    End Function
End Class
