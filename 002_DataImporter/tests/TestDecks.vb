Imports System.IO

''' <summary>
''' Runs what frmECL_Load runs after the licence check, then the translation of a deck, on the
''' program's own modules.
''' </summary>
Friend Module TestDecks
    Private ReadOnly Gate As New Object()

    Public Function DeckPath(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "decks", name)
    End Function

    ''' <summary>
    ''' BASIC.DATA with text added after the named keyword lines; pairs of keyword, text.
    ''' </summary>
    Public Function Deck(ParamArray inserts As String()) As String
        Dim lines As New List(Of String)(File.ReadAllLines(DeckPath("BASIC.DATA")))
        For i As Integer = 0 To inserts.Length - 1 Step 2
            lines.Insert(lines.IndexOf(inserts(i)) + 1, inserts(i + 1))
        Next
        Return String.Join(vbLf, lines) & vbLf
    End Function

    ''' <summary>Translates text as a deck; returns the written IMEX deck.</summary>
    Public Function TranslateText(deckText As String, Optional qNulls As Boolean = True) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "di-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim zIn As String = Path.Combine(dir, "CASE.DATA")
        File.WriteAllText(zIn, deckText)
        Return File.ReadAllText(TranslateFile(zIn, Path.Combine(dir, "CASE_imex.dat"), qNulls))
    End Function

    Public Function TranslateFile(zIn As String, zOut As String, Optional qNulls As Boolean = True) As String
        SyncLock Gate
            Dim q As Boolean
            StartBehindLicence()
            qSilent_G = True
            DataImporterDebug("OPEN", zOut, q)
            TransLate(zIn, zOut, qNulls, True, q)
            DataImporterDebug("PRINT", "", q)
            DataImporterDebug("CLOSE", "", q)
            Return zOut
        End SyncLock
    End Function

    ''' <summary>Asserts that the texts stand in the deck in this order.</summary>
    Public Sub AssertInOrder(dat As String, ParamArray texts As String())
        Dim at As Integer = 0
        dat = dat.Replace(vbCr, "")
        For Each text As String In texts
            Dim found As Integer = dat.IndexOf(text, at, StringComparison.Ordinal)
            Xunit.Assert.True(found >= 0, text & " missing or out of order")
            at = found
        Next
    End Sub

    ''' <summary>The reason the list of keywords not translated gives for a keyword, or Nothing.</summary>
    Public Function UnTranslatedReason(zKey As String) As String
        For i As Integer = 1 To nUnTransKeyWords_G
            If zUnTransKeyWords_AG(0, i - 1) = zKey Then Return zUnTransKeyWords_AG(2, i - 1)
        Next
        Return Nothing
    End Function

    Public Sub StartBehindLicence()
        Dim q As Boolean
        InitClasses(q)
        InitGlobals(q)
        InitialiseDictionary(q)
        InitialiseImexDictionary(q)
        setDataImporterDefaults(q)
        setEclipseDefaults(q)
    End Sub
End Module
