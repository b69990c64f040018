''' <summary>
''' Holds the SCHEDULE-section hooks. The four predicate functions return the same answer for every
''' zKey. postProcessSCHEDULE calls OutputFHF, then translates the data arrays for the GLOBAL grid,
''' and then resets the array operations, in that order. Any error is logged and execution resumes
''' at the next statement.
''' </summary>
Module scheduleprocessor
    Public Function checkIfDualPoroSCHEDULEArray(ByRef zKey As String) As Boolean
        Dim qError As Boolean
        On Error GoTo errorHandler
        ' This returns False whatever zKey is, so no SCHEDULE keyword is treated as dual-porosity.
        checkIfDualPoroSCHEDULEArray = False


        Exit Function
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in scheduleProcessor - checkifDualPoroSCHEDULEArray", qError)
        Resume Next
    End Function
    Public Function checkifSCHEDULEArray(ByRef zKey As String) As Boolean
        Dim qError As Boolean
        On Error GoTo errorHandler
        checkifSCHEDULEArray = False


        Exit Function
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in scheduleProcessor - checkifSCHEDULEArray", qError)
        Resume Next
    End Function
    Public Sub postProcessSCHEDULE(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        Dim qError As Boolean

        qOK = False
        On Error GoTo errorHandler

        Call OutputFHF(qError)
        If Not qError Then GoTo errorHandler

        ' This runs after OutputFHF and before ResetArrayOperations, and uses the same constant 8
        ' that the recording routines pass.
        Call TransLateEclipseDataArray("GLOBAL", 8, qError)

        Call ResetArrayOperations(qError)

        qOK = qError
        Exit Sub
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in scheduleProcessor - postProcessSCHEDULE", qError)
        Resume Next
    End Sub
    Public Function checkIfEraseableSCHEDULEArray(ByRef zKey As String) As Boolean
        Dim qError As Boolean
        On Error GoTo errorHandler
        ' Unlike the other checks, this one returns True, so every SCHEDULE keyword counts as
        ' erasable.
        checkIfEraseableSCHEDULEArray = True


        Exit Function
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in scheduleProcessor - checkifErasableSCHEDULEArray", qError)
        Resume Next
    End Function
    Public Function checkifSCHEDULESpecialArray(ByRef zKey As String) As Boolean
        Dim qError As Boolean
        On Error GoTo errorHandler
        ' This returns False whatever zKey is, so no SCHEDULE keyword counts as special.
        checkifSCHEDULESpecialArray = False

        Exit Function
errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in scheduleprocessor - checkifScheduleSpecialArray", qError)
        Resume Next
    End Function

End Module
