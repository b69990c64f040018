''' <summary>
''' Records one Eclipse REGIONS keyword and resets the REGIONS state before a new read.
''' recordEclipseKeysREGIONS picks a handler by keyword: BOX goes to the box translator, and the
''' array operations (EQUALS, MULTIPLY, ADD, COPY, MAXVALUE, MINVALUE, COPYBOX) go to
''' recordEclipseModify with zGrid_G and 5. Any other keyword is treated as a region array,
''' registered and flagged. InitEclipseREGIONSKeywords clears the per-keyword flags, key indices and
''' PVT/EQL pair arrays shared with Regionsprocessor.
''' </summary>
Module RegionsRecording

    Public Sub recordEclipseKeysREGIONS(ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, _
    ByRef nTransKey As Integer, ByRef qOK As Boolean)
        ' ***  Process REGIONS section
        ' ***  Modify array?
        ' *** qModArr_G  - Modifying Array
        ' *** qByArray_G  - By Array
        ' *** Translates properties in REGION arrays 
        ' **** Boolean arrays  
        qOK = False
        ' qOK becomes True only after the chosen branch finishes; a runtime error jumps to Err_,
        ' is logged, and leaves qOK False.
        On Error GoTo Err_

        Dim qModArr As Boolean
        Dim qByArray As Boolean

        If zKey = "BOX" Then
            TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, qModArr)
        ElseIf zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "COPY" Or _
            zKey = "MAXVALUE" Or zKey = "MINVALUE" Or zKey = "COPYBOX" Then

            recordEclipseModify(zKey, iPos, zGrid_G, 5, qModArr)
        Else
            ' ***  Modify Arrays
            '  *** Keyword with zKey as a REGIONS/PROPS array
            If Not CheckZKwords(zKey) Then
                ' RedimzKword runs only when CheckZKwords returns False for the key, so an already
                ' listed keyword is not registered again.
                RedimzKword(zKey, zKWords_AG, nKWords_G, qModArr)
            End If
            SetArrayKeywordFlags(zKey, iPos, zGrid_G, qByArray, qModArr)

            ' SetArrayKeywordFlags sets qByArray, which decides whether the keyword is recorded as
            ' a full array.
            If qByArray Then
                recordEclipseByArray(zKey, iPos, zGrid_G, 5, qModArr)
            End If
        End If
        qOK = True

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsRecording - recordEclipseKeysREGIONS", qModArr)
        Resume Exit_Err_


    End Sub

    Public Sub InitEclipseREGIONSKeywords(ByRef qOK As Boolean)
        ' *** Initialization of REGIONS arrays Flags for recording
        qOK = False
        On Error GoTo Err_

        Dim qOKF As Boolean

        qIMBNUM_G = False
        iIMBNUMKey_G = 0
        qSATNUM_G = False
        iSATNUMKey_G = 0
        qPVTNUM_G = False
        iPVTNUMKey_G = 0
        qROCKNUM_G = False
        iROCKNUMKey_G = 0
        qEQLNUM_G = False
        iEQLNUMKey_G = 0
        qMISCNUM_G = False
        iMISCNUMKey_G = 0
        qKRNUMX_G = False
        iKRNUMXKey_G = 0
        qKRNUMXm_G = False
        iKRNUMXmKey_G = 0
        qKRNUMY_G = False
        iKRNUMYKey_G = 0
        qKRNUMYm_G = False
        iKRNUMYmKey_G = 0
        qKRNUMZ_G = False
        iKRNUMZKey_G = 0
        qKRNUMZm_G = False
        iKRNUMZmKey_G = 0
        qIMBNUMX_G = False
        iIMBNUMXKey_G = 0
        qIMBNUMXm_G = False
        iIMBNUMXmKey_G = 0
        qIMBNUMY_G = False
        iIMBNUMYKey_G = 0
        qIMBNUMYm_G = False
        iIMBNUMYmKey_G = 0
        qIMBNUMZ_G = False
        iIMBNUMZKey_G = 0
        qIMBNUMZm_G = False
        iIMBNUMZmKey_G = 0
        ' The arrays shrink to one element each instead of being erased, so later indexing of
        ' element zero stays valid.
        ReDim sPVTEQL_AG(0, 0, 0)
        ReDim sPVTNUM_AG(0, 0, 0)
        ReDim sEQLNUM_AG(0, 0, 0)
        ReDim iPVTA_AG(0 To 0)
        ReDim iEQUILA_AG(0 To 0)
        ' setPVTEQLArray returns at once while NPVTEQL_G is positive, so resetting it to zero
        ' makes the PVT–EQL pairs be rebuilt rather than reused.
        NPVTEQL_G = 0
        qOK = True

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in regionsRecording - InitEclipseREGIONSKeywords", qOKF)
        Resume Exit_Err_


    End Sub

End Module
