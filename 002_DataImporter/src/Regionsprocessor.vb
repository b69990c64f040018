Option Strict On
Imports System.Math

Module Regionsprocessor

    ''' <summary>
    ''' Only SATNUM and IMBNUM return False; every other key, including an empty one, returns True.
    ''' </summary>
    Public Function checkIfEraseableREGIONSArray(ByRef zKey As String) As Boolean
        ' *** Set flag depending on type of REGIONS keyword
        ' *** Checks for ARRAYS
        On Error GoTo Err_

        Dim qOK As Boolean
        Dim qOKF As Boolean

        qOK = True
        If zKey = "SATNUM" Or zKey = "IMBNUM" Then
            qOK = False
        End If

        checkIfEraseableREGIONSArray = qOK

Exit_Err_:  ' Error Handling
        Exit Function
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsProcessor - checkifErasableREGIONSArray", qOKF)
        Resume Exit_Err_

    End Function

    ''' <summary>
    ''' qOK reports only that no error reached the handler; the qOKF results of the two calls below
    ''' do not change it.
    ''' </summary>
    Public Sub postProcessREGIONS(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' ***  Postprocess REGIONS section
        qOK = False
        On Error GoTo Err_

        Dim qOKF As Boolean

        ' REGIONS keys are processed before ROCK keys.
        processEclipseKeysREGIONS(qComments, nTrans, nTransKey, qOKF)
        processEclipseKeysROCK(qComments, nTrans, nTransKey, qOKF)

        qOK = True
Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsProcessor - postProcessREGIONS", qOKF)
        Resume Exit_Err_

    End Sub

    Public Sub processEclipseKeysREGIONS(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' ***  Process REGIONS section
        qOK = False
        On Error GoTo Err_

        Dim qOKF As Boolean

        TransLateEclipseDataArray("GLOBAL", 5, qOKF)

        ' Translate  REGION keywords
        ' All
        TransLateEclipseKeyFIPNUM(qOKF)

        ' REGION array
        ' RELPERM
        TransLateEclipseKeysRELPERM(qComments, nTrans, nTransKey, qOKF)

        ' PROPS arrays (scaled end points) follow the rel-perm tables
        TransLatePROPSArrays(qOKF)

        qOK = True

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsProcessor - processEclipseKeysREGIONS", qOKF)
        Resume Exit_Err_

    End Sub

    ''' <summary>
    ''' Translates ROCK, then the ROCKTAB, ROCKTABH and OVERBURD tables, then the ROCKNUM array.
    ''' </summary>
    Public Sub processEclipseKeysROCK(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_

        Dim qOKF As Boolean

        If qROCK_G Then TransLateEclipseKeyROCK(qComments, nTrans, nTransKey, qOKF)
        If qROCKTAB_G Or qROCKTABH_G Or qOVERBURD_G Then TransLateEclipseKeysROCK(qComments, nTrans, nTransKey, qOKF)
        TransLateEclipseKeyROCKNUM(qComments, nTrans, nTransKey, qOKF)

        qOK = True

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsProcessor - processEclipseKeysROCK", qOKF)
        Resume Exit_Err_

    End Sub

    ''' <summary>
    ''' Builds the list of distinct (PVT region, EQL region) pairs into iPVTA_AG and iEQUILA_AG and
    ''' sets NPVTEQL_G to their count. On any runtime error qOK stays False.
    ''' </summary>
    Public Sub setPVTEQLArray(ByRef qOK As Boolean)
        ' *** Set PNPEQLNUM array
        qOK = False

        On Error GoTo Err_

        Dim nPvt As Integer
        Dim nEql As Integer
        Dim sPVTNUM() As Integer
        Dim sEQLNUM() As Integer
        Dim ni As Integer
        Dim nj As Integer
        Dim nk As Integer
        Dim iPos As Integer
        Dim n As Integer
        Dim sPVT(,,) As Single = {{{0}}}
        Dim NDIVIX As Integer
        Dim NDIVIY As Integer
        Dim NDIVIZ As Integer
        Dim nTPVT As Integer
        Dim nTEQUL As Integer
        Dim nOK As Integer
        Dim qProcessed As Boolean
        Dim iSectionM As Integer
        Dim qProcessedArray As Boolean
        Dim qOKP As Boolean
        Dim n2 As Integer
        Dim iPositive() As Integer
        Dim iPairNum() As Integer
        Dim iPairIdx() As Integer

        ' ** This array links PVT# and EQL#
        ' ** Some table could be repeated

        ' *** Check
        If NPVTEQL_G > 0 Then
            ' Pairs are built once per import. InitEclipseREGIONSKeywords resets NPVTEQL_G to 0 so
            ' they can be built again.
            qOK = True

            Exit Sub
        End If

        ' *** Important that the order of search should match the nesting in Eclipse (K-J-I)
        NDIVIX = NDIVIX_G
        NDIVIY = NDIVIY_G
        NDIVIZ = NDIVIZ_G
        nTPVT = NTPVT_G
        nTEQUL = NTEQUL_G

        ' ***  Allocate arrays PVTNUM and EQLNUM
        If nTPVT < 1 Then nTPVT = 1
        ' Default pairing for one pair or fewer: entry n holds region n+1. Only element 0 of each
        ' array counts, since NPVTEQL_G is set to 1 below.
        ReDim iPVTA_AG(0 To nTPVT - 1)
        For n = 1 To nTPVT
            iPVTA_AG(n - 1) = n
        Next

        If nTEQUL < 1 Then nTEQUL = 1
        ReDim iEQUILA_AG(0 To nTEQUL - 1)
        For n = 1 To nTEQUL
            iEQUILA_AG(n - 1) = n
        Next

        ' *** Get maximum number of pairs
        nOK = nTPVT * nTEQUL
        ' With a single PVT and a single EQL region there is only pair (1,1), so the grid arrays
        ' are not read.
        If nOK <= 1 Then
            NPVTEQL_G = 1
        Else
            NPVTEQL_G = nOK

            ' *** Look for  PVTNUM
            iSectionM = iSections_AG(1, 4)
            ' The buffer is filled with 1.0, so 1 is the region number for cells the keyword does
            ' not set.
            allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0F, sPVT, qOKP)
            getKeywordArray("PVTNUM", "GLOBAL", 5, iSectionM, True, sPVT, qProcessedArray, qOKP)

            ' *** Copy 3Dsingle array to 3Dlong array
            Call copy3DSingleArrayTo3DLongArray(sPVT, sPVTNUM_AG, qOKP)


            ' ** Find  EQLNUM - We assume one equilibration region per different value.
            allocate3DSingleArray(NDIVIX_G, NDIVIY_G, NDIVIZ_G, True, 1.0F, sPVT, qOKP)
            ' The buffer is reallocated and refilled with 1.0 first, so PVTNUM values never carry
            ' over into EQLNUM.
            getKeywordArray("EQLNUM", "GLOBAL", 5, iSectionM, True, sPVT, qProcessed, qOKP)

            ' *** Copy 3Dsingle array to 3Dlong array
            Call copy3DSingleArrayTo3DLongArray(sPVT, sEQLNUM_AG, qOKP)

            ' *** Search with k-j-i order (Eclipse's)
            AllocateLongArray(nOK, True, 0, sPVTNUM, qOKP)
            AllocateLongArray(nOK, True, 0, sEQLNUM, qOKP)
            AllocateLongArray(nOK, True, 0, iPositive, qOKP)

            ' *** Find out the full set of values of unique pairs
            For nk = 1 To NDIVIZ
                For nj = 1 To NDIVIY
                    For ni = 1 To NDIVIX
                        nPvt = sPVTNUM_AG(ni - 1, nj - 1, nk - 1)
                        nEql = sEQLNUM_AG(ni - 1, nj - 1, nk - 1)
                        ' Zero or negative region numbers are counted as region 1.
                        If nEql <= 0 Then nEql = 1
                        If nPvt <= 0 Then nPvt = 1

                        ' *** Store unique pair
                        iPos = (nPvt - 1) * nTEQUL + nEql
                        iPositive(iPos - 1) += 1
                        ' The pair is stored the first time its slot is hit. Later hits only raise
                        ' the count.
                        If iPositive(iPos - 1) = 1 Then
                            sPVTNUM(iPos - 1) = nPvt
                            sEQLNUM(iPos - 1) = nEql
                        End If
                    Next
                Next
            Next


            ' *** Check the real positive number of unique pairs

            n2 = 0
            AllocateLongArray(nOK, True, 0, iPairNum, qOKP)
            AllocateLongArray(nOK, True, 0, iPairIdx, qOKP)

            ' Compacts the used slots in slot order. iPairIdx(n2-1) holds the 1-based slot of the
            ' n2-th distinct pair.
            For ni = 1 To nOK
                If iPositive(ni - 1) > 0 Then
                    n2 = n2 + 1
                    iPairNum(ni - 1) = n2
                    iPairIdx(n2 - 1) = ni
                End If
            Next

            ' *** Assign the not-repeated unique PVT-EQL pairs
            If n2 = nOK Then

                ' *** All unique values are positive 
                ReDim iPVTA_AG(0 To nOK - 1)
                ReDim iEQUILA_AG(0 To nOK - 1)

                NPVTEQL_G = nOK

                ' *** Save pairs
                For n = 1 To nOK
                    iPVTA_AG(n - 1) = sPVTNUM(n - 1)
                    iEQUILA_AG(n - 1) = sEQLNUM(n - 1)
                Next

            Else    ' ***  Not all unique values are positive 

                ' Trims iPairIdx to the n2 pairs actually found, so the result lists pairs in
                ' PVT-then-EQL order, not cell order.
                ReDim Preserve iPairIdx(0 To n2 - 1)

                ReDim iPVTA_AG(0 To n2 - 1)
                ReDim iEQUILA_AG(0 To n2 - 1)

                NPVTEQL_G = n2

                For n = 1 To n2
                    iPVTA_AG(n - 1) = sPVTNUM(iPairIdx(n - 1) - 1)
                    iEQUILA_AG(n - 1) = sEQLNUM(iPairIdx(n - 1) - 1)
                Next

            End If ' If n2=nOK    

        End If ' If nOK<=1

        qOK = True

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - setPVTEQLArray", qOKP)
        Resume Exit_Err_

    End Sub

    Public Sub TransLateEclipseKeyPVTEQLNUM(ByRef qOK As Boolean)
        ' *** Translates EQLNUM and PVTNUM
        qOK = False

        On Error GoTo Err_
        Dim sString As String = ""
        Dim sPVTNUM(,,) As Single = {{{0}}}
        Dim sEQLNUM(,,) As Single = {{{0}}}
        Dim qOKF As Boolean
        Dim iPos As Integer
        Dim iPosEql As Integer

        ' ***  Set PVT-EQL NUM correlation for most of PVT tables
        setPVTEQLArray(qOKF)
        If Not qOKF Then Exit Sub

        ' *** Process PVTNUM if is variable
        If NTPVT_G > 1 Then
            ' *** Initial assignment
            Call copy3DLongArrayTo3DSingleArray(sPVTNUM_AG, sPVTNUM, qOKF)

            ' ***  Reverse assignment  ( needed for post translation of InitPoro)
            Call Map3DSingleArrayToLong(sPVTNUM, qOKF)

            If Not QE300_G Then
                Call TranslateKeywordArray("PVTNUM", "GLOBAL", 5, 0, sPVTNUM, False, False, qOKF)
            End If
        End If

        ' *** Process EQLNUM
        If NTEQUL_G > 1 Then

            ' ***  Translates EQUIL
            sString = "*NREGIONS " & CStr(NTEQUL_G)
            ' The region count token is emitted before the EQLNUM array.
            Call TransLateToken(0, 0, 0, sString, "", 0, "", 5, iPos, iPosEql, qOKF)

            ' *** Initial assignment
            Call copy3DLongArrayTo3DSingleArray(sEQLNUM_AG, sEQLNUM, qOKF)

            ' ***  Reverse assignment (Needed for post translation of INITPORO)
            Call Map3DSingleArrayToLong(sEQLNUM, qOKF)

            Call TranslateKeywordArray("EQLNUM", "GLOBAL", 5, 0, sEQLNUM, False, False, qOKF)


        End If

        qOK = True

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyPVTEQLNUM", qOKF)
        Resume Exit_Err_


    End Sub

    ''' <summary>
    ''' Returns True for COPY, for any key starting with FIP except FIPNUM, and for any key starting
    ''' with EOS. Returns False for null or empty keys.
    ''' </summary>
    Public Function checkifREGIONSArray(ByRef zKey As String) As Boolean
        ' *** Set flag depending on type of REGIONS keyword
        ' *** Checks for ARRAYS
        On Error GoTo Err_

        Dim qOK As Boolean
        Dim qOKF As Boolean
        Dim zKey3 As String = ""

        qOK = False
        If Not String.IsNullOrEmpty(zKey) Then

            ' Keys of fewer than three characters leave zKey3 empty, so no prefix test can match
            ' them.
            If zKey.Length > 2 Then zKey3 = zKey.Substring(0, 3)
            If zKey = "COPY" Then
                qOK = True
                ' *** add more cases if needed
            ElseIf zKey3 = "FIP" Then
                If zKey <> "FIPNUM" Then qOK = True
            ElseIf zKey3 = "EOS" Then
                qOK = True
            End If
        End If

        checkifREGIONSArray = qOK

Exit_Err_:  ' Error Handling
        Exit Function
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsProcessor - checkifREGIONSArray", qOKF)
        Resume Exit_Err_


    End Function

    Public Function checkIfDualPoroREGIONSArray(ByRef zKey As String) As Boolean
        ' *** Set flag depending on type of REGIONS keyword
        ' *** Checks for ARRAYS
        On Error GoTo Err_

        Dim qOK As Boolean
        Dim qOKF As Boolean

        qOK = False
        If zKey = "PVTNUM" Then
            qOK = True
        ElseIf zKey = "EQLNUM" Then
            qOK = True
        ElseIf zKey = "SATNUM" Then
            qOK = True
        ElseIf zKey = "ROCKNUM" Then
            qOK = True
        ElseIf zKey = "FIPNUM" Then
            qOK = True
        ElseIf zKey = "EOSNUM" Then
            qOK = True
        End If
        ' True only for PVTNUM, EQLNUM, SATNUM, ROCKNUM, FIPNUM and EOSNUM.
        checkIfDualPoroREGIONSArray = qOK

Exit_Err_:  ' Error Handling
        Exit Function
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsProcessor - checkifdualPoroREGIONSArray", qOKF)
        Resume Exit_Err_

    End Function

    Public Function checkifREGIONSSpecialArray(ByRef zKey As String) As Boolean
        ' *** Special Eclipse 100 keywords that have a translation for new import
        ' *** Checks for Eclipse 100 keywords
        On Error GoTo Err_

        Dim qOK As Boolean
        Dim qOKF As Boolean

        qOKF = True

        qOK = False

        ' Returns False for every key.
        checkifREGIONSSpecialArray = qOK

Exit_Err_:  ' Error Handling
        Exit Function

Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in Regionsprocessor - checkifREGIONSSpecialArray", qOKF)
        Resume Exit_Err_

    End Function


End Module
