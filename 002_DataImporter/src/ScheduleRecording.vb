''' <summary>
''' Sends one SCHEDULE-section keyword to a handler picked by its text, and resets schedule-level
''' flags and well lists before keywords are recorded. BOX, the six array operators and the six MULT
''' keywords each have their own handler. Any other keyword is first added to the keyword list if it
''' is not already known, and is recorded only when its flags mark it as an array. Each routine logs
''' an error and then resumes at the next statement.
''' </summary>
Module ScheduleRecording
    Public Sub recordEclipseKeysSCHEDULE(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qError As Boolean, qArray As Boolean

        qOK = False
        On Error GoTo errorHandler

        If zKey = "BOX" Then
            Call TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, qError)
        ElseIf zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "COPY" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Then
            Call recordEclipseModify(zKey, iPos, zGrid, 8, qError)

        ElseIf zKey = "MULTX" Or zKey = "MULTY" Or zKey = "MULTZ" Or zKey = "MULTX-" Or zKey = "MULTY-" Or zKey = "MULTZ-" Then
            ' The GLOBAL grid takes the schedule-specific MULT translation, and every other grid
            ' name takes the directional one.
            If zGrid = "GLOBAL" Then
                Call TransLateEclipseKeysMULTSCHEDULE(zKey, iPos, nTrans, nTransKey, qError)
            Else
                Call TransLateEclipseKeysMULTXYZ(zKey, iPos, nTrans, nTransKey, qError)
            End If
        Else
            ' Registering an unknown keyword first means SetArrayKeywordFlags always receives a
            ' keyword that is in the list.
            If CheckZKwords(zKey) = False Then Call RedimzKword(zKey, zKWords_AG, nKWords_G, qError)

            Call SetArrayKeywordFlags(zKey, iPos, zGrid, qArray, qError)
            ' A keyword that is not flagged as an array is not recorded, yet qOK still becomes
            ' True.
            If qArray Then
                Call recordEclipseByArray(zKey, iPos, zGrid, 8, qError)
            End If
        End If

        qOK = True
        Exit Sub
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeysSCHEDULE", qError)
        ' Resume Next carries on after the failing statement, so qOK is set to True at the end.
        Resume Next

    End Sub
    Public Sub InitEclipseSCHEDULEKeywords(ByRef qOK As Boolean)
        Dim qError As Boolean
        qOK = False
        On Error GoTo errorHandler

        qMULTXYZ_S = False
        qPriority = False

        nWCONHISTWellList_G = 0
        ' An upper bound of 0 gives each list five rows (0 to 4) and one column (index 0).
        ReDim zWCONHISTWellList_AG(4, nWCONHISTWellList_G)

        nWCONINJHWellList_G = 0
        ReDim zWCONINJHWellList_AG(4, nWCONINJHWellList_G)

        qWELLWAG = False
        nWELLWAGList_G = 0
        ReDim zWELLWAGList_AG(4, nWCONINJHWellList_G)

        qWHISTCTLOverride_G = False
        zWHISTCTLMode_G = ""

        qOK = True
        Exit Sub
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in schedulerecording - InitEclipseSCHEDULEKeywords", qError)
        Resume Next
    End Sub

End Module
