' Builds and queries an in-memory table of deck keywords, and fills default text arrays for
' run-specification records. InitialiseDictionary must run before any lookup. It sizes
' zDictionary_AG and has b load every keyword through the per-letter routines. Those routines
' append rows via addToDictionary and record each letter's first and last 1-based row in
' iAlpha_AG; InitialiseDictionary then fills the nine section names in zECLSections_AG.
' checkIfKeyWord and checkIfGlobalKeyWord search only the rows between the bounds of the key's
' first letter, so each letter's rows must stay one contiguous block. Every routine traps errors
' with On Error and returns quietly, reporting through qOK or the function's default result.
Partial Module EclipseDictionary

    ''' <summary>
    ''' Appends the X keywords. The row-23 start mark is taken right after the first add and the end
    ''' mark after the last, so a new X keyword must be added between those two marks or lookups
    ''' will not see it.
    ''' </summary>
    Private Sub addEclipseKeywords_X(ByRef qOK As Boolean)

        Dim oldSect As Boolean

        qOK = False
        On Error GoTo errHandler

        addToDictionary("XMF", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1001)
        ' NumKeyWords_G now holds the 1-based row of XMF. Row index 23 is X because lookups
        ' compute Asc("X") = 88, minus 64, minus 1.
        iAlpha_AG(23, 0) = NumKeyWords_G

        addToDictionary("XMFVP", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=2)

        addToDictionary("XSTC", "GRID", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
        ' Closing mark: the X block spans rows iAlpha_AG(23,0) to iAlpha_AG(23,1), three keywords
        ' here.
        iAlpha_AG(23, 1) = NumKeyWords_G

        ' Only the outcome of the last addToDictionary call is passed back to the caller.
        qOK = oldSect

exitSub:
Exit Sub

errHandler:
        Resume exitSub
End Sub

''' <summary>
''' Same pattern for Y (row index 24): the start mark follows YLDNUM and the end mark follows YSTC.
''' </summary>
Private Sub addEclipseKeywords_Y(ByRef qOK As Boolean)

    Dim oldSect As Boolean

    qOK = False
    On Error GoTo errHandler

    addToDictionary("YLDNUM", "REGIONS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1000)
    iAlpha_AG(24, 0) = NumKeyWords_G

    addToDictionary("YMF", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1001)
    addToDictionary("YMFVP", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=2)
    addToDictionary("YOUNGMOD", "GRID", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1001)

    addToDictionary("YSTC", "GRID", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)

    iAlpha_AG(24, 1) = NumKeyWords_G

    qOK = oldSect

exitSub:
Exit Sub

errHandler:
    Resume exitSub
End Sub

''' <summary>
''' Same pattern for Z (row index 25). Z loads last, so its end mark also equals the total keyword
''' count after a full load.
''' </summary>
Private Sub addEclipseKeywords_Z(ByRef qOK As Boolean)

    Dim oldSect As Boolean

    qOK = False
    On Error GoTo errHandler

    addToDictionary("ZCORN", "GRID", "E100", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1001)
    iAlpha_AG(25, 0) = NumKeyWords_G

    addToDictionary("ZCRIT", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)

    addToDictionary("ZCRITDET", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
    addToDictionary("ZCRITS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
    addToDictionary("ZCRITSDE", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
    addToDictionary("ZCRITVIS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)

    addToDictionary("ZFACTOR", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
    addToDictionary("ZFACTORS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
    addToDictionary("ZI", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)

    addToDictionary("ZIPP2OFF", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)
    addToDictionary("ZIPPY2", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1)

    addToDictionary("ZMF", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=1001)
    addToDictionary("ZMFVD", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, oldSect, iType:=2)

    iAlpha_AG(25, 1) = NumKeyWords_G

    qOK = oldSect

exitSub:
Exit Sub

errHandler:
    Resume exitSub
End Sub


''' <summary>
''' Writes default strings into caller-supplied arrays by fixed index, with T and F as flag values.
''' Each array must already be large enough, for example 14 elements for zRecord6 and 11 for
''' zRecord30. Otherwise the out-of-range write jumps to errHandler, leaving qOK False with the
''' earlier records already written. Elements 0 to 2 of zRecord4 are not touched.
''' </summary>
Public Sub initRUNSPECDefaults(ByRef zRecord1() As String, ByRef zRecord2() As String, ByRef zRecord4() As String, _
                               ByRef zRecord6() As String, ByRef zRecord8() As String, ByRef zRecord10() As String, _
                                ByRef zRecord12() As String, ByRef zRecord14() As String, ByRef zRecord16() As String, _
                                ByRef zRecord18() As String, ByRef zRecord20() As String, ByRef zRecord22() As String, _
                                ByRef zRecord24() As String, ByRef zRecord26() As String, ByRef zRecord28() As String, _
                                ByRef zRecord30() As String, ByRef qOK As Boolean)
    qOK = False
    On Error GoTo errHandler

    zRecord1(0) = "RUNSPEC"
    zRecord2(0) = ""
    ' Record 4
    zRecord4(3) = "F"
    zRecord4(4) = "1"
    zRecord4(5) = "T"
    zRecord4(6) = "0"
    zRecord4(7) = "0"
    zRecord4(8) = "0"
    zRecord4(9) = "0"
    zRecord4(10) = "0"
    zRecord4(11) = "F"
    ' Record 6
    zRecord6(0) = "F"
    zRecord6(1) = "F"
    zRecord6(2) = "F"
    zRecord6(3) = "F"
    zRecord6(4) = "F"
    zRecord6(5) = "F"
    zRecord6(6) = "0"
    zRecord6(7) = "0"
    zRecord6(8) = "0"
    zRecord6(9) = "F"
    zRecord6(10) = "F"
    zRecord6(11) = "F"
    zRecord6(12) = "F"
    zRecord6(13) = "F"
    ' Record 8
    zRecord8(0) = ""
    ' Record 10
    zRecord10(0) = "20"
    zRecord10(1) = "20"
    zRecord10(2) = "1"
    zRecord10(3) = "1"
    zRecord10(4) = "F"
    zRecord10(5) = "T"
    zRecord10(6) = "F"
    zRecord10(7) = "F"
    zRecord10(8) = "F"
    zRecord10(9) = "F"
    zRecord10(10) = "F"
    zRecord10(11) = "F"
    ' Record 12
    zRecord12(0) = "20"
    zRecord12(1) = "1"
    zRecord12(2) = "F"
    zRecord12(3) = "T"
    zRecord12(4) = "F"
    zRecord12(5) = "F"
    zRecord12(6) = "F"
    zRecord12(7) = "F"
    zRecord12(8) = "T"
    zRecord12(9) = "20"
    zRecord12(10) = "1"
    zRecord12(11) = "F"
    zRecord12(12) = "20"
    zRecord12(13) = "1"
    ' Record 14
    zRecord14(0) = "20"
    zRecord14(1) = "1"
    zRecord14(2) = "100"
    zRecord14(3) = "F"
    zRecord14(4) = "F"
    zRecord14(5) = "T"
    zRecord14(6) = "F"
    zRecord14(7) = "1"
    zRecord14(8) = "20"
    ' Record 16
    zRecord16(0) = "1"
    zRecord16(1) = "F"
    zRecord16(2) = "F"
    zRecord16(3) = "F"
    zRecord16(4) = "0"
    zRecord16(5) = "F"
    zRecord16(6) = "0"
    zRecord16(7) = "1"
    zRecord16(8) = "0"
    zRecord16(9) = "F"
    ' Record 18
    zRecord18(0) = "0"
    zRecord18(1) = "0"
    zRecord18(2) = "0"
    zRecord18(3) = "0"
    zRecord18(4) = "0"
    zRecord18(5) = "0"
    zRecord18(6) = "0"
    zRecord18(7) = "10"
    zRecord18(8) = "0"
    zRecord18(9) = "0"
    ' Record 20
    zRecord20(0) = "F"
    zRecord20(1) = "0"
    zRecord20(2) = "3"
    ' Record 22
    zRecord22(0) = "0"
    zRecord22(1) = "0"
    zRecord22(2) = "0"
    zRecord22(3) = "0"
    zRecord22(4) = "0"
    zRecord22(5) = "0"
    ' Record 24
    zRecord24(0) = "0"
    zRecord24(1) = "0"
    zRecord24(2) = "0"
    zRecord24(3) = "0"
    zRecord24(4) = "0"
    zRecord24(5) = "0"
    zRecord24(6) = "0"
    ' Record 26
    zRecord26(0) = "0"
    zRecord26(1) = "0"
    zRecord26(2) = "0"
    zRecord26(3) = "0"
    zRecord26(4) = "3000"
    zRecord26(5) = "F"
    ' Record 28
    zRecord28(0) = "1"
    zRecord28(1) = "JAN"
    zRecord28(2) = "1993"
    zRecord28(3) = ""
    zRecord28(4) = ""
    zRecord28(5) = ""
    ' Record 30
    zRecord30(0) = "T"
    zRecord30(1) = "10"
    zRecord30(2) = "F"
    zRecord30(3) = "F"
    zRecord30(4) = "F"
    zRecord30(5) = "F"
    zRecord30(6) = "0"
    zRecord30(7) = "0"
    zRecord30(8) = "F"
    zRecord30(9) = "1"
    zRecord30(10) = "T"

    qOK = True

exitSub:
Exit Sub

errHandler:
    Resume exitSub
End Sub

    ''' <summary>
    ''' Returns the 1-based position of zStr in zECLSections_AG, or 0 when no name matches; the
    ''' comparison is exact and case-sensitive. After InitEclipseSections, GRID gives 2. If the
    ''' section array was never allocated, the access fails and the function returns its default 0.
    ''' </summary>
    Public Function IsEclipseSectionHeader(ByVal zStr As String) As Integer

        Dim iret As Integer

        On Error GoTo errHandler

        Dim i As Integer
        iret = 0
        ' Nine passes match the nine names InitEclipseSections stores at indices 0 to 8.
        For i = 1 To 9
            If zStr = zECLSections_AG(i - 1) Then
                iret = i
                Exit For
            End If
        Next
        IsEclipseSectionHeader = iret

exitFunction:
Exit Function

errHandler:
        Resume exitFunction
    End Function

    ''' <summary>
    ''' Loads the whole keyword table. zDictionary_AG must already be allocated and MaxKeyWords_G
    ''' set, as InitialiseDictionary does before calling this.
    ''' </summary>
    Private Sub b(ByRef qOK As Boolean)


        Dim oldSect As Boolean


        qOK = False
        On Error GoTo errHandler

        ' Fresh 26-by-2 table of zeros. A letter whose routine sets no marks keeps 0 bounds, and
        ' lookups skip it because both bounds must be positive.
        ReDim iAlpha_AG(25, 1)

        ' Restarting the count makes row numbers begin at 1 again, keeping the marks in iAlpha_AG
        ' consistent with the new rows.
        NumKeyWords_G = 0

        ' Each routine appends its own letter's keywords as one block and marks that block's
        ' bounds, so each routine must run exactly once per load.
        Call addEclipseKeywords_A(oldSect)
        Call addEclipseKeywords_B(oldSect)
        Call addEclipseKeywords_C(oldSect)
        Call addEclipseKeywords_D(oldSect)
        Call addEclipseKeywords_E(oldSect)
        Call addEclipseKeywords_F(oldSect)
        Call addEclipseKeywords_G(oldSect)
        Call addEclipseKeywords_H(oldSect)
        Call addEclipseKeywords_I(oldSect)
        Call addEclipseKeywords_J(oldSect)
        Call addEclipseKeywords_K(oldSect)
        Call addEclipseKeywords_L(oldSect)
        Call addEclipseKeywords_M(oldSect)
        Call addEclipseKeywords_N(oldSect)
        Call addEclipseKeywords_O(oldSect)
        Call addEclipseKeywords_P(oldSect)
        Call addEclipseKeywords_Q(oldSect)
        Call addEclipseKeywords_R(oldSect)
        Call addEclipseKeywords_S(oldSect)
        Call addEclipseKeywords_T(oldSect)
        Call addEclipseKeywords_U(oldSect)
        Call addEclipseKeywords_V(oldSect)
        Call addEclipseKeywords_W(oldSect)
        Call addEclipseKeywords_X(oldSect)
        Call addEclipseKeywords_Y(oldSect)
        Call addEclipseKeywords_Z(oldSect)

        ' Reports success whatever the letter routines returned in oldSect.
        qOK = True

exitSub:
Exit Sub

errHandler:
        Resume exitSub
End Sub

    ''' <summary>
    ''' Increments nKeys, then writes the new row at column nKeys - 1, so nKeys is both the count
    ''' and the new key's 1-based row. The four rows of the column hold key, section name, program
    ''' tag and type. Str adds a leading space to non-negative numbers, so 1001 is stored as "
    ''' 1001", which CInt in checkIfKeyWord still parses.
    ''' </summary>
    Public Sub addToDictionary(ByRef zKey As String, ByRef zSection As String, _
                                          ByRef zProg As String, ByRef zDictionary(,) As String, _
                                          ByRef nKeys As Integer, ByRef qOK As Boolean, _
                                          Optional ByRef iType As Integer = 1)


        Dim oldArrays As Boolean


        qOK = False
        On Error GoTo errHandler

        nKeys = nKeys + 1
        ' Grows the table when nKeys passes MaxKeyWords_G. MaxKeyWords_G is passed ByRef and comes
        ' back with the new capacity.
        Call checkLoad2DStringArray(zDictionary, nKeys, 100, MaxKeyWords_G, oldArrays)
        ' The row is written only when the size check finished without an error.
        If (oldArrays) Then
            zDictionary(0, nKeys - 1) = zKey
            zDictionary(1, nKeys - 1) = zSection
            zDictionary(2, nKeys - 1) = zProg
            zDictionary(3, nKeys - 1) = Str(iType)
        End If

        qOK = True

exitSub:
Exit Sub

errHandler:
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Makes sure zLines has at least nLines columns. When growth is needed, it grows by nInc if
    ''' that is enough, otherwise to nLines + 10. Example with nInc 100 and MaxLines 1000: nLines
    ''' 1001 gives 1100 columns, and nLines 1205 gives 1215.
    ''' </summary>
    Private Sub checkLoad2DStringArray(ByRef zLines(,) As String, ByRef nLines As Integer, _
                                       ByRef nInc As Integer, ByRef MaxLines As Integer, _
                                       ByRef qOK As Boolean)

        Dim size2D As Integer

        qOK = False
        On Error GoTo errHandler

        If nLines > MaxLines Then
            If nLines > MaxLines + nInc Then
                MaxLines = nLines + 10
            Else
                MaxLines = MaxLines + nInc
            End If
            ' Keeps the first dimension's length, four for the keyword table. Only the last
            ' dimension may change under ReDim Preserve, and existing entries are kept.
            size2D = UBound(zLines, 1) + 1
            ReDim Preserve zLines(size2D - 1, MaxLines - 1)
        End If

        qOK = True

exitSub:
Exit Sub

errHandler:
        Resume exitSub
    End Sub


    ''' <summary>
    ''' Looks up zKey and returns its 1-based row in iKey, its type in iType and its section number
    ''' in iSect. On no match, iKey and iSect are 0 and iType keeps its previous value. The key is
    ''' first reduced to a root, and only rows of its first letter are searched.
    ''' </summary>
    Public Sub checkIfKeyWord(ByRef zKey As String, ByRef iKey As Integer, _
                              ByRef iSect As Integer, ByRef iType As Integer, _
                              ByRef iCurrentSect As Integer, ByRef qOK As Boolean)

        Dim nchar As Integer
        Dim zkey1 As String
        Dim zFirst As String
        Dim i As Integer
        Dim j As Integer
        Dim iFirst As Integer
        Dim jFirst As Integer
        Dim qgoodKey As Boolean
        Dim zKey2 As String

        Dim zDef As String
        Dim qok2 As Boolean
        Dim nDef As Integer

        qOK = False
        On Error GoTo errHandler

        zkey1 = ""
        zFirst = ""
        zDef = ""

        zFirst = ""
        zKey2 = ""

        If Not String.IsNullOrEmpty(zKey) Then
            zFirst = zKey
            zDef = zFirst.Substring(0, 1)
            nDef = zFirst.Length
        End If

        ' Keys of four or more characters starting with TNUM, TBLK, TVDP or FIP are looked up by
        ' that prefix, so FIPABC looks up FIP.
        If nDef > 3 Then
            zkey1 = zKey.Substring(0, 4)
            If zkey1 = "TNUM" Then
                zFirst = "TNUM"
            ElseIf zkey1 = "TBLK" Then
                zFirst = "TBLK"
            ElseIf zkey1 = "TVDP" Then
                zFirst = "TVDP"
            ElseIf zkey1.Substring(0, 3) = "FIP" Then
                zFirst = "FIP"
            End If
        End If

        ' InStr is 1-based and returns 0 when there is no underscore. An underscore after the
        ' first character overrides the prefix rule, so ABC_2 looks up ABC; a leading underscore
        ' is ignored.
        nchar = InStr(1, zKey, "_", CompareMethod.Binary)

        If nchar > 1 Then
            zFirst = zKey.Substring(0, nchar - 1)
        End If

        iKey = 0
        iSect = 0
        ' An empty key leaves zDef empty, so Asc raises an error and the sub exits with qOK False
        ' and iKey and iSect already 0. Upper-case A to Z map to 1 to 26; any other first
        ' character, lower case included, finds nothing.
        iFirst = Asc(zDef)
        iFirst = iFirst - 64

        If iFirst >= 1 And iFirst <= 26 Then
            ' Both bounds are 1-based rows from the per-letter routines, hence the jFirst - 1
            ' column index below.
            i = iAlpha_AG(iFirst - 1, 0)
            j = iAlpha_AG(iFirst - 1, 1)
            If i > 0 And j > 0 Then
                For jFirst = i To j
                    If zFirst = zDictionary_AG(0, jFirst - 1) Then
                        qgoodKey = True
                        ' A section-header keyword is always accepted, and through the ByRef
                        ' argument it sets iCurrentSect to that section's number. Any other key is
                        ' accepted only if its row's section equals the current section, once one
                        ' is known. Otherwise the loop goes on to later rows with the same key.
                        If Not checkIfSectionHeader(zFirst, iCurrentSect) Then
                            If iCurrentSect > 0 Then
                                zKey2 = zDictionary_AG(1, jFirst - 1)
                                whichEclipseSectionIndex(zKey2, iSect, qok2)
                                If iCurrentSect <> iSect Then
                                    qgoodKey = False
                                End If
                            End If
                        End If
                        If qgoodKey Then
                            iKey = jFirst
                            iType = CInt(zDictionary_AG(3, jFirst - 1))
                            zKey2 = zDictionary_AG(1, jFirst - 1)
                            ' A section name missing from zECLSections_AG gives iSect 0.
                            whichEclipseSectionIndex(zKey2, iSect, qok2)
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        qOK = True

exitSub:
Exit Sub

errHandler:
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Returns True only when the exact key appears in at least eight rows of its letter's block;
    ''' no prefix or underscore reduction is done. An empty key makes Asc fail, and the function
    ''' returns its default False.
    ''' </summary>
    Public Function checkIfGlobalKeyWord(ByRef zKey As String) As Boolean

        Dim zkey1 As String
        Dim zFirst As String
        Dim i As Integer
        Dim j As Integer
        Dim iFirst As Integer
        Dim jFirst As Integer
        Dim igoodKeyCount As Integer
        Dim qGoodKey As Boolean


        On Error GoTo errHandler


        zkey1 = ""
        zFirst = ""
        igoodKeyCount = 0
        qGoodKey = False

        If Not String.IsNullOrEmpty(zKey) Then
            zFirst = zKey
            zkey1 = zFirst.Substring(0, 1)
        End If


        iFirst = Asc(zkey1)
        iFirst = iFirst - 64


        If iFirst >= 1 And iFirst <= 26 Then
            i = iAlpha_AG(iFirst - 1, 0)
            j = iAlpha_AG(iFirst - 1, 1)
            If i > 0 And j > 0 Then
                For jFirst = i To j
                    If zFirst = zDictionary_AG(0, jFirst - 1) Then
                        igoodKeyCount = igoodKeyCount + 1
                        ' Stops at the eighth match; fewer matches leave the result False.
                        If igoodKeyCount = 8 Then
                            qGoodKey = True
                            Exit For
                        End If
                    End If
                Next
            End If
        End If


        checkIfGlobalKeyWord = qGoodKey

exitFunction:
Exit Function

errHandler:
        Resume exitFunction
    End Function

    ''' <summary>
    ''' Matches the nine section names exactly, numbering them in the order of zECLSections_AG.
    ''' IsSect is written only on a match and otherwise keeps the caller's value, which
    ''' checkIfKeyWord relies on to keep its current section.
    ''' </summary>
    Public Function checkIfSectionHeader(ByRef zKey As String, ByRef IsSect As Integer) As Boolean

        checkIfSectionHeader = False
        On Error GoTo errHandler

        If zKey = "RUNSPEC" Then
            IsSect = 1
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "GRID" Then
            IsSect = 2
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "EDIT" Then
            IsSect = 3
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "PROPS" Then
            IsSect = 4
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "REGIONS" Then
            IsSect = 5
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "SOLUTION" Then
            IsSect = 6
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "SUMMARY" Then
            IsSect = 7
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "SCHEDULE" Then
            IsSect = 8
            checkIfSectionHeader = True
            Exit Function
        ElseIf zKey = "OPTIMIZE" Then
            IsSect = 9
            checkIfSectionHeader = True
            Exit Function
        End If

exitFunction:
        Exit Function

errHandler:
        Resume exitFunction
    End Function

    ''' <summary>
    ''' Allocates a 4-by-1000 table, loads all keywords, then the section names. qOK ends as the
    ''' section setup's result because both calls reuse oldSect.
    ''' </summary>
    Public Sub InitialiseDictionary(ByRef qOK As Boolean)


        Dim oldSect As Boolean

        On Error GoTo errHandler

            NumKeyWords_G = 0
            MaxKeyWords_G = 1000
            ReDim zDictionary_AG(0 To 3, 0 To MaxKeyWords_G - 1)

            Call b(oldSect)
            Call InitEclipseSections(oldSect)



        qOK = oldSect

exitSub:
        Exit Sub

errHandler:
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Fills default text for eight keyword arrays by fixed index, setting element 0 of each to an
    ''' empty string. Caller arrays must hold at least the indices written, for example 9 elements
    ''' for zTABDIMS and 7 for zAQUDIMS. Otherwise the sub stops at the first out-of-range write
    ''' with qOK False.
    ''' </summary>
    Public Sub InitTransLateOldRUNSPEC(ByRef zAQUDIMS() As String, ByRef zDISKING() As String, ByRef zLgr() As String, _
                                       ByRef zMISCIBLE() As String, ByRef zSATOPTS() As String, ByRef zTABDIMS() As String, _
                                       ByRef zTRACERS() As String, ByRef zVE() As String, ByRef qOK As Boolean)


        qOK = False
        On Error GoTo errHandler


        zAQUDIMS(0) = ""
        zAQUDIMS(1) = "0"
        zAQUDIMS(2) = "0"
        zAQUDIMS(3) = "0"
        zAQUDIMS(4) = "0"
        zAQUDIMS(5) = "0"
        zAQUDIMS(6) = "0"


        zDISKING(0) = ""
        zDISKING(1) = "0"
        zDISKING(2) = "0"
        zDISKING(3) = "NOTRACER"

        zLgr(0) = ""
        zLgr(1) = ""
        zLgr(2) = ""
        zLgr(3) = ""
        zLgr(4) = ""
        zLgr(5) = ""

        zMISCIBLE(0) = ""
        zMISCIBLE(1) = "1"
        zMISCIBLE(2) = "20"
        zMISCIBLE(3) = "NONE"


        zSATOPTS(0) = ""
        zSATOPTS(1) = ""

        zTABDIMS(0) = ""
        zTABDIMS(1) = "1"
        zTABDIMS(2) = "1"
        zTABDIMS(3) = "20"
        zTABDIMS(4) = "20"
        zTABDIMS(5) = "1"
        zTABDIMS(6) = "20"
        zTABDIMS(7) = ""
        zTABDIMS(8) = "1"

        zTRACERS(0) = ""
        zTRACERS(1) = "0"
        zTRACERS(2) = "0"
        zTRACERS(3) = "0"
        zTRACERS(4) = "0"
        zTRACERS(5) = "NODIFF"

        zVE(0) = ""
        zVE(1) = ""


        qOK = True


exitSub:
        Exit Sub

errHandler:
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Same search as IsEclipseSectionHeader but returns the index through iSect. qOK is True even
    ''' when no name matched and iSect is 0, so callers must test iSect rather than qOK.
    ''' </summary>
    Public Sub whichEclipseSectionIndex(ByRef zSect As String, ByRef iSect As Integer, ByRef qOK As Boolean)


        Dim i As Integer

        qOK = False
        On Error GoTo errHandler


        iSect = 0
        For i = 1 To 9
            If zSect = zECLSections_AG(i - 1) Then
                iSect = i
                Exit For
            End If
        Next

        qOK = True

exitSub:
        Exit Sub
errHandler:
        Resume exitSub
    End Sub

    ''' <summary>
    ''' Allocates nine section names at indices 0 to 8 and a zeroed 4-by-9 iSections_AG that is not
    ''' filled here.
    ''' </summary>
    Public Sub InitEclipseSections(ByRef qOK As Boolean)

        qOK = False
        On Error GoTo errHandler

        ReDim zECLSections_AG(8)
        ReDim iSections_AG(3, 8)

        ' Index + 1 is the section number used throughout, so SOLUTION at index 5 is section 6,
        ' matching checkIfSectionHeader.
        zECLSections_AG(0) = "RUNSPEC"
        zECLSections_AG(1) = "GRID"
        zECLSections_AG(2) = "EDIT"
        zECLSections_AG(3) = "PROPS"
        zECLSections_AG(4) = "REGIONS"
        zECLSections_AG(5) = "SOLUTION"
        zECLSections_AG(6) = "SUMMARY"
        zECLSections_AG(7) = "SCHEDULE"
        zECLSections_AG(8) = "OPTIMIZE"

        qOK = True

exitSub:
        Exit Sub

errHandler:
        Resume exitSub
    End Sub

End Module
