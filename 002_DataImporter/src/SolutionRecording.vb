''' <summary>
''' Reads one keyword from the SOLUTION section and sends it to the right recorder, and resets the
''' flags and positions that these recorders fill in. recordEclipseKeysSOLUTION chooses a handler by
''' matching the keyword text: BOX, the grid-modifier keywords, EQUIL, the depth-table keywords, or,
''' for anything else, keyword registration followed by optional array recording.
''' InitEclipseSOLUTIONKeywords clears the module-wide flags, so values from earlier input do not
''' carry over. Both routines report success through qOK, which they set True only after finishing
''' with no runtime error.
''' </summary>
Module SolutionRecording


    ''' <summary>
    ''' On any runtime error the handler logs the message and leaves qOK False; the matched branch
    ''' decides which shared globals get updated.
    ''' </summary>
    Public Sub recordEclipseKeysSOLUTION(ByRef zKey As String, _
                                          ByRef iPos As Integer, _
                                          ByRef zGrid As String, _
                                          ByRef nTrans As Integer, _
                                          ByRef nTransKey As Integer, _
                                          ByRef qOK As Boolean)

        Dim qFound As Boolean
        Dim qArray As Boolean

        qOK = False
        On Error GoTo L1


        Dim iCount As Integer
        '= = =
        Dim nOvis As Integer = NTEQUL_G
        ' TEMPVD tables are counted against NTEOS_G, while the other depth-table keywords use
        ' NTEQUL_G, held in nOvis.
        Dim nOs As Integer = NTEOS_G
        iCount = 1
        '= = =
        If (zKey = "BOX") Then
            TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, qFound)

        ElseIf (((((zKey = "EQUALS") Or _
                   (zKey = "MULTIPLY") Or _
                   (zKey = "ADD") Or _
                   (zKey = "COPY") Or _
                   (zKey = "MAXVALUE") Or _
                   (zKey = "MINVALUE"))))) Then
            recordEclipseModify(zKey, iPos, zGrid, 6, qFound)

        ElseIf (zKey = "EQUIL") Then
            ' EQUIL only records that it was seen and its position; no table count is updated
            ' here.
            qEQUIL_G = True
            iEQUILKey_G = iPos

        ElseIf (zKey = "APIVD") Then
            UpdateTableCount(iPos, nOvis, iCount, qAPIVD_G, iAPIVDKey_G, iAPIVD_AG, qFound)

        ElseIf (zKey = "PBVD") Then
            UpdateTableCount(iPos, nOvis, iCount, qPBVD_G, iPBVDKey_G, iPBVD_AG, qFound)

        ElseIf (zKey = "PRVD") Then
            UpdateTableCount(iPos, nOvis, iCount, qPRVD_G, iPRVDKey_G, iPRVD_AG, qFound)

        ElseIf (zKey = "RSVD") Then
            UpdateTableCount(iPos, nOvis, iCount, qRSVD_G, iRSVDKey_G, iRSVD_AG, qFound)

        ElseIf (zKey = "PDVD") Then
            UpdateTableCount(iPos, nOvis, iCount, qPDVD_G, iPDVDKey_G, iPDVD_AG, qFound)

        ElseIf (zKey = "RVVD") Then
            UpdateTableCount(iPos, nOvis, iCount, qRVVD_G, iRVVDKey_G, iRVVD_AG, qFound)

        ElseIf (zKey = "TEMPVD") Then
            UpdateTableCount(iPos, nOs, iCount, qTEMPVD_G, iTEMPVDKey_G, iTEMPVD_AG, qFound)

        Else
            ' Keywords not yet in the list are registered before the array check, so every
            ' unmatched keyword gets recorded even when it is not an array.
            If (Not CheckZKwords(zKey)) Then
                RedimzKword(zKey, zKWords_AG, nKWords_G, qFound)
            End If

            '= = =
            Call SetArrayKeywordFlags(zKey, iPos, zGrid, qArray, qFound)
            ' Only keywords that SetArrayKeywordFlags marks as arrays go on to array recording.
            If (qArray) Then
                Call recordEclipseByArray(zKey, iPos, zGrid, 6, qFound)
            End If
            '= = =
        End If

        qOK = True

ExitHere:

        Exit Sub


L1:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in Solutionrecording - recordEclipseKeysSOLUTION", qFound)
        Resume ExitHere


    End Sub

    ''' <summary>
    ''' Sets each listed keyword's flag to False and its stored position to 0.
    ''' </summary>
    Public Sub InitEclipseSOLUTIONKeywords(ByRef qOK As Boolean)

        Dim qFound As Boolean

        qOK = False
        On Error GoTo L1

        qPBUB_G = False
        iPBUBKey_G = 0
        qEQUIL_G = False
        iEQUILKey_G = 0
        qSGAS_G = False
        iSGASKey_G = 0
        qSWAT_G = False
        iSWATKey_G = 0
        qSOIL_G = False
        iSOILKey_G = 0
        qPRESSURE_G = False
        iPRESSUREKey_G = 0
        qOILAPI_G = False
        iOILAPIKey_G = 0
        qRS_G = False
        iRSKey_G = 0
        qRV_G = False
        iRVKey_G = 0

        qOK = True

ExitHere:

        Exit Sub


L1:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in SolutionRecording - InitEclipseSOLUTIONkeywords", qFound)
        Resume ExitHere

    End Sub



End Module
