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

    ''' <summary>
    ''' Builds the saturation tables of every saturation region and writes them with the oil
    ''' relative permeability model. SWOF, SGOF and SLGOF are taken as they stand; the family-2
    ''' keywords (SWFN, SGFN, SOF2, SOF3, SGWFN) are turned into SWOF- and SGOF-shaped tables
    ''' through getTableRules. With hysteresis the imbibition tables follow: one for each IMBNUM
    ''' region (each saturation region without IMBNUM), the SWOF-shaped table of that number in the
    ''' *SWTI layout.
    ''' </summary>
    Public Sub processEclipseKeysRELPERM(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim q As Boolean
        Dim iHead As Integer
        Dim zTables() As String = New String(0) {}
        Dim iSWOF(,) As Integer = New Integer(6, 0) {}
        Dim iSGOF(,) As Integer = New Integer(6, 0) {}
        Dim iSLGOF(,) As Integer = New Integer(6, 0) {}
        Dim iSWOFIMB(,) As Integer = New Integer(6, 0) {}
        Dim qSWOF As Boolean = qSWOF_G, qSGOF As Boolean = qSGOF_G, qSLGOF As Boolean = qSLGOF_G
        Dim zSWOF(,) As String = New String(0, 0) {}
        Dim zSGOF(,) As String = New String(0, 0) {}

        If qSWOF_G Then extractTableData(iSWOFKey_G, 1, True, iSWOF_AG, iHead, iSWOF, zTables, q)
        If qSGOF_G Then extractTableData(iSGOFKey_G, 1, True, iSGOF_AG, iHead, iSGOF, zTables, q)
        If qSLGOF_G Then extractTableData(iSLGOFKey_G, 1, True, iSLGOF_AG, iHead, iSLGOF, zTables, q)

        If Not qSWOF_G And (qSWFN_G Or qSGWFN_G) Then
            For n As Integer = 1 To NTSFUN_G
                If buildFamilyTwoTable("SWOF", n, zSWOF) Then
                    storeTableData("SWOF", zSWOF, n, 0, iHead, iSWOF, zTables, q)
                    qSWOF = True
                End If
            Next n
        End If
        If Not qSGOF_G And Not qSLGOF_G And (qSGFN_G Or qSGWFN_G) Then
            For n As Integer = 1 To NTSFUN_G
                If buildFamilyTwoTable("SGOF", n, zSGOF) Then
                    storeTableData("SGOF", zSGOF, n, 0, iHead, iSGOF, zTables, q)
                    qSGOF = True
                End If
            Next n
        End If

        If QHYSTR_G Then
            Dim nImb As Integer = NTSFUN_G
            If qIMBNUM_G Then nImb = getRegionCount("IMBNUM")
            Dim iColIn() As Integer = New Integer(0) {}
            Dim iColOut() As Integer = New Integer(0) {}
            Dim nRule As Integer
            For n As Integer = 1 To nImb
                If getSaturationTable(n, zSWOF) Then
                    ' The *SWTI layout: Sw, krow, krw, and Pcow in column 5.
                    Dim zImb(4, UBound(zSWOF, 2)) As String
                    getTableRules("SWOFIMBSWTI", "", iColIn, iColOut, nRule, q)
                    upDateTableColumns(iColIn, zSWOF, iColOut, zImb, q)
                    getTableRules("SWOFIMB", "", iColIn, iColOut, nRule, q)
                    upDateTableColumns(iColIn, zSWOF, iColOut, zImb, q)
                    storeTableData("SWOFIMB", zImb, n, 0, iHead, iSWOFIMB, zTables, q)
                End If
            Next n
        End If

        Call TransLateEclipseKeysSTONE(qComments, iRelPermModel_G, nTrans, nTransKey, q)
        Call TransLateRelPermTABLES(qComments, qSGOF, iSGOF, qSLGOF, iSLGOF, qSWOF, iSWOF, iSWOFIMB, zTables, nTrans, nTransKey, q)

        qOK = q
ExitPoint:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in Propsprocessor - processEclipseKeysRELPERM", q)
        Resume ExitPoint
    End Sub

    ''' <summary>
    ''' Table n of a SWOF-shaped (Sw, krw, krow, Pcow) set: the deck's own SWOF when it has one,
    ''' else one built from the family-2 keywords.
    ''' </summary>
    Private Function getSaturationTable(ByVal n As Integer, ByRef zOut(,) As String) As Boolean
        If qSWOF_G Then Return readTable(iSWOFKey_G, n, iSWOF_AG, zOut)
        Return buildFamilyTwoTable("SWOF", n, zOut)
    End Function

    ''' <summary>
    ''' Builds table n of SWOF or SGOF shape from SWFN/SGFN (or SGWFN) and the oil column of SOF3 or
    ''' SOF2, which is given against oil saturation: krow is read at So = 1 - Sw, krog at
    ''' So = 1 - Sg - Swco, Swco being the first water saturation of SWFN. False when the deck has
    ''' no saturation keyword for that shape.
    ''' </summary>
    Private Function buildFamilyTwoTable(ByVal zShape As String, ByVal n As Integer, ByRef zOut(,) As String) As Boolean
        Dim zIn(,) As String = New String(0, 0) {}
        Dim zOil(,) As String = New String(0, 0) {}
        Dim iColIn() As Integer = New Integer(0) {}
        Dim iColOut() As Integer = New Integer(0) {}
        Dim nCols As Integer
        Dim dSat() As Double = New Double(0) {}
        Dim dSwco As Double = 0
        Dim q As Boolean
        Dim zSatKey As String = If(zShape = "SWOF", "SWFN", "SGFN")

        If zShape = "SWOF" And qSWFN_G Then
            If Not readTable(iSWFNKey_G, n, iSWFN_AG, zIn) Then Return False
        ElseIf zShape = "SGOF" And qSGFN_G Then
            If Not readTable(iSGFNKey_G, n, iSGFN_AG, zIn) Then Return False
        ElseIf qSGWFN_G Then
            zSatKey = "SGWFN"
            If Not readTable(iSGWFNKey_G, n, iSGWFN_AG, zIn) Then Return False
        Else
            Return False
        End If
        ReDim zOut(3, UBound(zIn, 2))
        getTableRules(zSatKey, zShape, iColIn, iColOut, nCols, q)
        upDateTableColumns(iColIn, zIn, iColOut, zOut, q)

        If (qSOF3_G Or qSOF2_G) And zSatKey <> "SGWFN" Then
            Dim zOilKey As String = If(qSOF3_G, "SOF3", "SOF2")
            If qSOF3_G Then
                If Not readTable(iSOF3Key_G, n, iSOF3_AG, zOil) Then Return False
            ElseIf Not readTable(iSOF2Key_G, n, iSOF2_AG, zOil) Then
                Return False
            End If
            If zShape = "SGOF" And qSWFN_G Then
                Dim zWater(,) As String = New String(0, 0) {}
                If readTable(iSWFNKey_G, n, iSWFN_AG, zWater) Then dSwco = Val(zWater(0, 0))
            End If
            ' Oil saturation becomes the saturation of the table's own phase, ascending.
            Dim nRows As Integer = UBound(zOil, 2) + 1
            Dim zFlip(UBound(zOil, 1), nRows - 1) As String
            For r As Integer = 0 To nRows - 1
                For c As Integer = 0 To UBound(zOil, 1)
                    zFlip(c, r) = zOil(c, nRows - 1 - r)
                Next c
                zFlip(0, r) = (1 - dSwco - Val(zOil(0, nRows - 1 - r))).ToString()
            Next r
            getTableColumnValues(zOut, 1, dSat, q)
            reSampleTable(dSat, 1, zFlip, zOilKey, q)
            getTableRules(zOilKey, zShape, iColIn, iColOut, nCols, q)
            upDateTableColumns(iColIn, zFlip, iColOut, zOut, q)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads table n of a recorded keyword, defaults filled; False when the deck holds no such
    ''' table.
    ''' </summary>
    Public Function readTable(ByVal iKey As Integer, ByVal n As Integer, ByRef iTab(,) As Integer, ByRef zTable(,) As String) As Boolean
        Dim ncolumn, ncolumn_gor, ncolumn_Num, INUM, ipos As Integer
        Dim qkeyword As Boolean = False
        Dim q As Boolean
        getEclipseTable(iKey, n, 1, True, iTab, zEclipse_AG, INUM, ipos, zTable, ncolumn, ncolumn_gor, ncolumn_Num, qkeyword, q)
        If q Then processTableDefaults(zTable, q)
        Return q
    End Function

    ''' <summary>
    ''' The largest region number in a REGIONS array of the global grid.
    ''' </summary>
    Private Function getRegionCount(ByVal zKey As String) As Integer
        Dim sArr(,,) As Single = New Single(0, 0, 0) {}
        Dim qFound, q As Boolean
        Dim nMax As Integer = 1
        Call allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0, sArr, q)
        Call getKeywordArray(zKey, "GLOBAL", 5, iSections_AG(1, 4), True, sArr, qFound, q)
        If qFound Then
            For Each v As Single In sArr
                If v > nMax Then nMax = CInt(v)
            Next
        End If
        Return nMax
    End Function

End Module
