' Registers the simulator keywords that begin with L in the shared keyword dictionary, giving each
' a section name and a tag through addToDictionary. The value of NumKeyWords_G is stored in row 11
' of iAlpha_AG twice: in column 0 right after the first entry, and in column 1 after the last. The
' caller learns through qOK whether the run reached its end.
Partial Module EclipseDictionary

    Private Sub addEclipseKeywords_L(ByRef qOK As Boolean)
        Dim ok As Boolean


      'returns qOK true if no problems encountered
      qOK = False

      ' Any runtime error skips the remaining entries and jumps to the handler, which leaves
      ' through ExitHere without setting qOK.
      On Error GoTo ErrorHandler
      Dim n As String
      Dim s As String
      Dim t As String

      n = "LAB"
      s = "RUNSPEC"
      t = "E100"

      ' Every call passes the keyword, the section and the tag in that order, with the same
      ' dictionary, counter and ok flag.
      Call addToDictionary(n, s, t, zDictionary_AG, NumKeyWords_G, ok, 1)


      ' Column 0 is recorded after LAB has been added, not before it.
      iAlpha_AG(11, 0) = NumKeyWords_G

        ' From here on t holds the keyword and n the tag, the reverse of the LAB entry, but the
        ' argument order stays the same.
        t = "LANGMUIR"
        s = "PROPS"
        n = "E200"

        Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)


        t = "LANGSOLV"
        s = "PROPS"
        n = "E200"

        Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LBCCOEF"
      s = "PROPS"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LGR"
      s = "RUNSPEC"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LGRFREE"
      s = "SCHEDULE"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LGRLOCK"
      s = "SCHEDULE"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)


      t = "LGROFF"
      s = "SCHEDULE"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LGRON"
      s = "SCHEDULE"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LICENSES"
      s = "RUNSPEC"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LIFTOPT"
      s = "SCHEDULE"
      n = "E200"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LILIM"
      s = "PROPS"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LINKPERM"
      s = "GRID"
      n = "E100"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LOAD"
      s = "RUNSPEC"
      n = "E100"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LOTUS"
      s = "SUMMARY"
      n = "E100"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LSCRIT"
      s = "SCHEDULE"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LSCRITL"
      s = "SCHEDULE"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LSCRITS"
      s = "SCHEDULE"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LTOSIGMA"
      s = "GRID"
      n = "E100"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LUMPDIMS"
      s = "RUNSPEC"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LUMPING"
      s = "SCHEDULE"
      n = "E300"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1)

      t = "LX"
      s = "GRID"
      n = "E100"

      ' LX, LY and LZ pass 1001 as the final argument, where every other entry passes 1.
      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1001)

      t = "LY"
      s = "GRID"
      n = "E100"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1001)

      t = "LZ"
      s = "GRID"
      n = "E100"

      Call addToDictionary(t, s, n, zDictionary_AG, NumKeyWords_G, ok, 1001)

      ' Column 1 is recorded only after the last entry, LZ, has been added.
      iAlpha_AG(11, 1) = NumKeyWords_G

      ' qOK takes whatever value ok holds after the final call, not a combination of the results
      ' of all calls.
      qOK = ok

ExitHere:
      Exit Sub
ErrorHandler:
      ' Resume clears the error state before leaving, so the caller sees only qOK as False.
      Resume ExitHere

    End Sub

End Module
