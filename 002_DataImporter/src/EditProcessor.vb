''' <summary>
''' Translates recorded EDIT-section keywords onto the calculation grid, and classifies keywords for
''' the EDIT section by name. postProcessEDIT runs a fixed sequence against the first calculation
''' grid: NNCS, the grid data arrays, an optional pinch-out pass, the TRANX/Y/Z, PORV and MULTPV
''' dependencies, and then MULT keywords for the global grid and for each refinement in zRefineList.
''' The check functions decide from the keyword name alone and share no state with that sequence.
''' Each routine logs runtime errors through DataImporterDebug and then exits.
''' </summary>
Module editprocessor
    Public Sub postProcessEDIT(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo errorHandler

        Dim k, n, nSect As Integer
        Dim bResult2 As Boolean
        Dim zKey As String = ""

        Call TransLateNNCS(bResult2)

        'Translate the calculation grid
        nSect = 1                           'Could change with NTG handling ?
        ' Column index nSect - 1 picks the first section, so with nSect = 1 the target grid name
        ' is vGrids_AG(0, 0).
        zKey = vGrids_AG(0, nSect - 1)      'This returns the calculation grid that the data must be transferred to
        n = 3                               '3 for matrix ZCORN
        Call TransLateEclipseDataArray(zKey, n, bResult2)

        ' The pinch-out pass runs only when pinch-out handling is on and both COORD and ZCORN are
        ' flagged for grid 0.
        If QPINCH_G Then
            If qCOORD_AG(0) And qZCORN_AG(0) Then
                Call TransLatePINCHOUTArray(bResult2)
            End If
        End If

        'Now go and deal with dependencies
        n = 3                               '3 for matrix ZCORN
        ' The dependent translations all target the zKey grid used by the array pass above, in the
        ' fixed order TRANXYZ, PORV, MULTPV, then MULT.
        Call TransLateEclipseKeyNewTRANXYZ(zKey, n, bResult2)

        n = 3                               '3 for matrix ZCORN
        Call TransLateEclipseKeyNewPORV(zKey, n, bResult2)
        Call TransLateEclipseKeyNewMULTPV(zKey, bResult2)

        n = 3                               '3 for matrix ZCORN
        Call TransLateEclipseKeysMULT(zKey, n, bResult2)

        ' Each refinement name in zRefineList, read zero-based as k - 1, gets its own MULT pass;
        ' with nRefineList = 0 only the global pass above runs.
        If nRefineList > 0 Then
            For k = 1 To nRefineList
                n = 3
                Call TransLateEclipseKeysMULT(zRefineList(k - 1), n, bResult2)
            Next k
        End If

        ' bResult2 is reassigned by every call, so qOK reports only the last translation made, for
        ' example the last refinement's MULT pass when refinements exist.
        qOK = bResult2

exitFunction:
        Exit Sub

errorHandler:
        ' qOK stays False on this path because it is only set at the end of the normal flow.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in EditProcessor - postProcessEDIT", bResult2)
        Resume exitFunction
    End Sub
    Public Function checkIfEDITSpecialArray(ByRef zKey As String) As Boolean


        On Error GoTo errorHandler
        Dim qOK As Boolean = False

        ' Only PORV and MULTPV count as special; any other name returns False.
        If zKey = "PORV" Then
            qOK = True
        ElseIf zKey = "MULTPV" Then
            qOK = True
        End If
        checkIfEDITSpecialArray = qOK

exitFunction:
        Exit Function

errorHandler:
        Dim bResult2 As Boolean
        Call DataImporterDebug("DEBUG", ErrorToString() & " in editProcessor - checkifEDITSpecialArray", bResult2)
        Resume exitFunction
    End Function
    Public Function checkIfEDITArray(ByRef zKey As String) As Boolean


        On Error GoTo errorHandler
        Dim qOK As Boolean = False

        ' No keyword is classed as an EDIT array here, because qOK starts False and is returned
        ' unchanged.
        checkIfEDITArray = qOK

exitFunction:
        Exit Function

errorHandler:
        Dim bResult2 As Boolean
        Call DataImporterDebug("DEBUG", ErrorToString() & " in EditProcessor - checkifEDITArray", bResult2)
        Resume exitFunction
    End Function
    Public Function checkIfDualPoroEDITArray(ByRef zKey As String) As Boolean

        On Error GoTo errorHandler
        Dim qOK As Boolean = False

        ' Accepted names are PORV, MULTPV and the six directional multipliers MULTX/Y/Z with their
        ' minus forms; anything else returns False.
        Select Case zKey

            Case "PORV"
                qOK = True
            Case "MULTX"
                qOK = True
            Case "MULTY"
                qOK = True
            Case "MULTZ"
                qOK = True
            Case "MULTX-"
                qOK = True
            Case "MULTY-"
                qOK = True
            Case "MULTZ-"
                qOK = True
            Case "MULTPV"
                qOK = True
        End Select

        checkIfDualPoroEDITArray = qOK

exitFunction:
        Exit Function

errorHandler:
        Dim bResult2 As Boolean
        Call DataImporterDebug("DEBUG", ErrorToString() & " in EditProcessor - checkifDualPoroArray", bResult2)
        Resume exitFunction
    End Function
    Public Function checkifEraseableEDITArray(ByRef zKey As String) As Boolean


        On Error GoTo errorHandler
        Dim qOK As Boolean = True

        ' Every zKey is reported erasable, because qOK starts True and is never changed.
        checkifEraseableEDITArray = qOK

exitFunction:
        Exit Function

errorHandler:
        Dim bResult2 As Boolean
        Call DataImporterDebug("DEBUG", ErrorToString() & " in EditProcessor - checkifErasableEditArray", bResult2)
        Resume exitFunction
    End Function

End Module
