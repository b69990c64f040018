''' <summary>
''' Sends Eclipse post-processing to a routine chosen by section number, and runs the aquifer
''' translation only when a global flag is set. Each routine passes the nTrans and nTransKey
''' counters and a qOK result flag by reference. On any error, it logs a DEBUG message through
''' DataImporterDebug and exits with qOK left False.
''' </summary>
Module processEclipseKeys
    ''' <summary>
    ''' Sets qOK True and leaves the counters unchanged, so section 7 ends with nTrans and nTransKey
    ''' at the zero set by postProcessSection.
    ''' </summary>
    Sub postProcessSUMMARY(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:   ' Error-handling routine.
        Dim qOK1 As Boolean
        DataImporterDebug("DEBUG", ErrorToString() + " in processEclipseKeys - postProcessSUMMARY", qOK1)
        Resume ExitHere
    End Sub
    Sub postProcessSection(ByRef qComments As Boolean, ByRef iSect As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qOK1 As Boolean = False
        qOK = False
        On Error GoTo ErrorHandler
        ' Both counters restart at zero before dispatch, so they hold only the chosen section's
        ' totals.
        nTrans = 0
        nTransKey = 0
        ' Only iSect values 1 to 8 call a routine. For any other value nothing runs and qOK takes
        ' qOK1's starting False.
        If iSect = 1 Then
            Call postprocessrunspec(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 2 Then
            Call postprocessGRID(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 3 Then
            Call postprocessEDIT(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 4 Then
            Call postprocessProps(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 5 Then
            Call postPRocessREGIONS(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 6 Then
            Call postprocessSOLUTION(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 7 Then
            Call postprocessSUMMARY(qComments, nTrans, nTransKey, qOK1)
        ElseIf iSect = 8 Then
            Call postprocessSCHEDULE(qComments, nTrans, nTransKey, qOK1)
        End If
        qOK = qOK1
ExitHere:
        Exit Sub
ErrorHandler:   ' Error-handling routine.
        DataImporterDebug("DEBUG", ErrorToString() + " in processEclipseKeys - postProcessSection", qOK1)
        Resume ExitHere
    End Sub
    '
    Sub processEclipseKeysAQUIFERS(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qOK1 As Boolean = False
        qOK = False
        On Error GoTo ErrorHandler
        '
        If qAQUANCON_G Then
            Call TransLateEclipseKeysAQUIFERS(qComments, nTrans, nTransKey, qOK1)
        End If
        qOK = qOK1
ExitHere:
        Exit Sub
ErrorHandler:   ' Error-handling routine.
        DataImporterDebug("DEBUG", ErrorToString() + " in processEclipseKeys - processEclipseKeysAQUIFERS", qOK1)
        Resume ExitHere
    End Sub

End Module
