' Registers the simulator keywords that start with V in the shared keyword dictionary. It makes
' one addToDictionary call per keyword/section pair, passing the keyword name, its section, the
' simulator variant and an associate count. Every call also receives the shared zDictionary_AG
' table and the NumKeyWords_G counter. Around the calls it copies NumKeyWords_G into row 21 of
' iAlpha_AG: column 0 right after the first registration, and column 1 after the last. The ByRef
' qOK flag tells the caller whether every step finished without a runtime error.
Partial Module EclipseDictionary
    
    
    ''' <summary>
    ''' qOK is written back to the caller. It is False at the start of the body and becomes True
    ''' only when execution gets past every addToDictionary call and both iAlpha_AG writes.
    ''' </summary>
    Private Sub addEclipseKeywords_V(ByRef qOK As Boolean)

        ' Cleared before the error handler is armed, so any failure path, including one in the
        ' first call, leaves the caller with False.
        qOK = False

        ' Any runtime error below jumps to ErrorHandler, which resumes at EndSub and exits. This
        ' skips qOK = True and any registrations or iAlpha_AG writes that had not yet run. Entries
        ' added before the error are not undone here.
        On Error GoTo ErrorHandler



        Dim Keyword As String 'keyword
        Dim KeyWordSet As String 'keyword set
        Dim EclipseVersion As String ' "E100", "E200" or "E300"
        Dim KeyWordExists As Boolean
        Dim NumAssociates As Integer

        ' Set once and never reset between calls, so whatever value one call leaves in it is
        ' passed into the next call.
        KeyWordExists = False 'Default value
        KeyWordSet = "RUNSPEC"
        Keyword = "VAPOIL"
        EclipseVersion = "E100"
        NumAssociates = 1
        ' The same zDictionary_AG table and NumKeyWords_G counter are passed in every call in this
        ' routine; only the four local values change between calls.
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)
        ' Captured right after the first registration, so it holds the counter after VAPOIL has
        ' been processed, not before. Moving any call above this line changes what it records.
        iAlpha_AG(21, 0) = NumKeyWords_G


        ' VAPPARS is registered twice, under SOLUTION and then SCHEDULE, with the same other
        ' arguments; only the section differs between the two entries.
        KeyWordSet = "SOLUTION"
        Keyword = "VAPPARS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        KeyWordSet = "SCHEDULE"
        Keyword = "VAPPARS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VCOMPACT"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VCRIT"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)


        Keyword = "VCRITDET"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VCRITS"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VCRITSDE"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)


        Keyword = "VCRITVIS"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        ' VDFLOW, VDFLOWR, VDKRG and VDKRO are the only keywords in this routine passed
        ' NumAssociates = 2; every other one passes 1.
        Keyword = "VDFLOW"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 2
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VDFLOWR"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 2
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)


        Keyword = "VDKRG"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 2
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VDKRO"
        KeyWordSet = "PROPS"
        EclipseVersion = "E300"
        NumAssociates = 2
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VE"
        KeyWordSet = "RUNSPEC"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VECTABLE"
        KeyWordSet = "RUNSPEC"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VEDEBUG"
        KeyWordSet = "GRID"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VEFIN"
        KeyWordSet = "GRID"
        EclipseVersion = "E200"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VEFRAC"
        KeyWordSet = "PROPS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VEFRACP"
        KeyWordSet = "PROPS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VEFRACPV"
        KeyWordSet = "PROPS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VEFRACV"
        KeyWordSet = "PROPS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VELDEP"
        KeyWordSet = "RUNSPEC"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        ' VFPCHECK is tagged E300, while the similarly named VFPCHK below is tagged E100. They are
        ' separate entries with different names, not one keyword registered twice.
        Keyword = "VFPCHECK"
        KeyWordSet = "SCHEDULE"
        EclipseVersion = "E300"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VFPCHK"
        KeyWordSet = "SCHEDULE"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)


        Keyword = "VFPIDIMS"
        KeyWordSet = "RUNSPEC"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VFPINJ"
        KeyWordSet = "SCHEDULE"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)


        Keyword = "VFPPDIMS"
        KeyWordSet = "RUNSPEC"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VFPPROD"
        KeyWordSet = "SCHEDULE"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VFPTABL"
        KeyWordSet = "SCHEDULE"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        Keyword = "VISCD"
        KeyWordSet = "RUNSPEC"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)


        Keyword = "VISCREF"
        KeyWordSet = "PROPS"
        EclipseVersion = "E100"
        NumAssociates = 1
        Call addToDictionary(Keyword, KeyWordSet, EclipseVersion, zDictionary_AG, NumKeyWords_G, KeyWordExists, NumAssociates)

        ' Written only after the last call, VISCREF, so together with column 0 it brackets the
        ' counter values seen across this routine. If an error occurs earlier, this cell keeps
        ' whatever it held before.
        iAlpha_AG(21, 1) = NumKeyWords_G


        ' Reached only when no runtime error was raised above.
        qOK = True

EndSub:
        Exit Sub

ErrorHandler:
        ' Resume clears the pending error before control goes to EndSub, so the caller gets qOK =
        ' False and no exception is raised to it.
        Resume EndSub

    End Sub

End Module
