''' <summary>
''' The PROPS section: which of its arrays are translated, and its post-processing.
''' </summary>
Module Propsprocessor

    ''' <summary>
    ''' True for the PROPS arrays that have an IMEX counterpart, the ones processSpeicalPROPArray
    ''' converts. Any other key, or an error, returns False.
    ''' </summary>
    Public Function checkifPROPSArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = False
        Select Case zKey
            Case "SWATINIT", "SWCR", "SOGCR", "SOWCR", "SGCR", "SWL", "SGL", "SWU", "SGU", "KRW", "KRO", "KRG",
                 "KRWR", "KRGR", "KRORW", "KRORG", "PCW", "PCG", "DUMMY_CONNATE_LIQUID_KEY"
                q = True
        End Select
        checkifPROPSArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - checkifPROPSArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Returns False for every key.
    ''' </summary>
    Public Function checkifPROPSSpecialArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = False
        checkifPROPSSpecialArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - checkifPROPSSpecialArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Returns True for every key: no later section reads a PROPS array.
    ''' </summary>
    Public Function checkIfEraseablePROPSArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = True
        checkIfEraseablePROPSArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - checkIfEraseablePROPSArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' The same arrays as checkifPROPSArray: each covers matrix and fracture cells.
    ''' </summary>
    Public Function checkifDualPoroPROPSArray(ByRef zKey As String) As Boolean
        On Error GoTo ErrorHandler
        Dim q As Boolean = checkifPROPSArray(zKey)
        checkifDualPoroPROPSArray = q
ExitPoint:
        Exit Function
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - checkifDualPoroPROPSArray", q)
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Post-processes PROPS: the reservoir temperature from a recorded TEMPVD. The section's arrays
    ''' are scaled end points that IMEX reads after the rel-perm tables, which REGIONS writes, so
    ''' processEclipseKeysREGIONS translates them through TransLatePROPSArrays after those tables.
    ''' </summary>
    Public Sub postprocessProps(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim q As Boolean

        Call TransLateEclipseKeyTEMPVD(qComments, nTrans, nTransKey, q)

        qOK = q
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - postprocessProps", q)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Translates the PROPS arrays for the global grid, then for each refined grid.
    ''' </summary>
    Public Sub TransLatePROPSArrays(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim q As Boolean

        Call TransLateEclipseDataArray("GLOBAL", 4, q)
        For k As Integer = 1 To nRefineList
            Call TransLateEclipseDataArray(zRefineList(k - 1), 4, q)
        Next k

        qOK = q
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - TransLatePROPSArrays", q)
        Resume ExitPoint
    End Sub

End Module
