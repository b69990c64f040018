Partial Module EclipseDictionary
#Region "Notes"

    'This file contains all of the empty Eclipse dictionary values
    'When updating the code to a New version Of eclipse, Then change the dictionary here.

#End Region
    Private Sub addEclipseKeywords_Q(ByRef qOK As Boolean)
        Dim ok As Boolean
        ' Stays False on any error, because the handler skips the assignment below.
        qOK = False

        On Error GoTo errHandler

        Dim a1 As String = "QDRILL", a2 As String = "SCHEDULE", a3 As String = "E100"
        addToDictionary(a1, a2, a3, EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, ok, 1)
        ' The count after QDRILL marks where Q entries start; row 16 is Q, counting A as 0.
        EclipseDictionaryGlobals.iAlpha_AG(16, 0) = EclipseDictionaryGlobals.NumKeyWords_G

        a1 = "QMOBIL" : a2 = "GRID" : a3 = "E200"
        addToDictionary(a1, a2, a3, EclipseDictionaryGlobals.zDictionary_AG, EclipseDictionaryGlobals.NumKeyWords_G, ok, 1)
        ' The count after QMOBIL marks where Q entries end.
        EclipseDictionaryGlobals.iAlpha_AG(16, 1) = EclipseDictionaryGlobals.NumKeyWords_G

        qOK = ok
finish:
        Exit Sub
errHandler:
        Resume finish
    End Sub
End Module
