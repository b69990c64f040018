''' <summary>
''' Records EDIT-section keywords into the importer's shared arrays by choosing a handler for each
''' keyword name. recordEclipseKeysEDIT first uses the global qNewTRANV flag to decide whether
''' TRANX/Y/Z go down the plain array path or through recordEclipseKeyTRANXYZ. It then sends BOX,
''' the box and region operators, MULTFLT and plain arrays to their recorders.
''' recordEclipseKeyTRANXYZ clamps a stored transmissibility array to 0/1 and renames it to the
''' matching MULT keyword before recording it. InitEclipseEDITKeywords resets the global
''' per-direction TRANX/Y/Z state.
''' </summary>
Module EditRecording

    Public Sub recordEclipseKeysEDIT(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim bResult2, qArray As Boolean
        qOK = False

        On Error GoTo errorHandler

        ' With the checkbox on, only the first TRAN key, seen while nNewTRANV is 0, sets qNewTRANV
        ' and bumps the counter; with it off, every TRAN key sets it. Nothing here sets it back to
        ' False.
        If zKey = "TRANX" Or zKey = "TRANY" Or zKey = "TRANZ" Then      ' user decides whether to use the new TRANV keys
            If qCheckBox_G = True Then
                If nNewTRANV = 0 Then
                    qNewTRANV = True
                    nNewTRANV += 1
                End If
            Else
                qNewTRANV = True
            End If
        End If

        If zKey = "BOX" Then
            Call TransLateEclipseKeyBOX(iPos, nTrans, nTransKey, bResult2)
        ElseIf zKey = "EQUALS" Or zKey = "MULTIPLY" Or zKey = "ADD" Or zKey = "COPY" Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Then
            ' The box operators and their region forms are both recorded with section 3, as are
            ' plain arrays below.
            Call recordEclipseModify(zKey, iPos, zGrid, 3, bResult2)
        ElseIf zKey = "EQUALREG" Or zKey = "MULTIREG" Or zKey = "ADDREG" Or zKey = "COPYREG" Then
            Call recordEclipseModify(zKey, iPos, zGrid, 3, bResult2)

        ElseIf zKey = "MULTFLT" Then
            Call recordEclipseKeyMULTFLT(qComments, iPos, zGrid, nTrans, nTransKey, bResult2)
        ElseIf (zKey = "TRANX" Or zKey = "TRANY" Or zKey = "TRANZ") And qNewTRANV = False Then
            Call recordEclipseKeyTRANXYZ(zKey, iPos, zGrid, 3, bResult2)     'The TRANX keywords are treated as EDIT keywords NOW
        Else


            ' The keyword is added to zKWords_AG only when it is absent, so repeated keywords do
            ' not grow the list.
            If Not CheckZKwords(zKey) Then
                Call RedimzKword(zKey, zKWords_AG, nKWords_G, bResult2)
            End If

            Call SetArrayKeywordFlags(zKey, iPos, zGrid, qArray, bResult2)

            ' Once qNewTRANV is set, this override applies to any keyword reaching this branch,
            ' not only TRANX/Y/Z.
            If qNewTRANV = True Then        ' Treat the TRANX as an EDIT keyword and be hammered for multiplication
                qArray = True
            End If

            If qArray Then

                Call recordEclipseByArray(zKey, iPos, zGrid, 3, bResult2)

            End If
        End If

        ' qOK only shows that dispatch finished without a runtime error; the handlers' bResult2
        ' values are not checked.
        qOK = True

exitFunction:
        Exit Sub

errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeysEDIT", bResult2)
        Resume exitFunction
    End Sub
    ''' <summary>
    ''' Turns a recorded TRANX, TRANY or TRANZ array into a MULT array. zKey is ByRef, so the
    ''' caller's variable holds the new name whenever the rename happens.
    ''' </summary>
    Public Sub recordEclipseKeyTRANXYZ(ByRef zKey As String, ByRef iPos As Integer, ByRef zGrid As String, ByRef iSect As Integer, ByRef qOK As Boolean)

        qOK = False

        On Error GoTo errorHandler
        Dim bResult2 As Boolean

        Dim n, t, k, kt, kEcl As Integer
        Dim zWarning As String
        Dim qOK2 As Boolean = Nothing

        k = 0
        ' The loop does not stop at a match, so k ends as the 1-based index of the last entry
        ' named zKey. When there is no match, k stays 0 and nothing is changed.
        For n = 1 To nArrayData_G
            If zKey = tArrayData_AG(n - 1).zArray Then
                k = n
            End If
        Next n

        If k > 0 Then
            t = tArrayData_AG(k - 1).nArray
            ' Every non-zero value becomes 1 and is counted in kt, which starts at 0. For example,
            ' values 0, 5, 0.3, 0 become 0, 1, 1, 0, giving kt = 2 and t = 4.
            For n = 1 To t
                If tArrayData_AG(k - 1).sArray(n - 1) <> 0 Then
                    tArrayData_AG(k - 1).sArray(n - 1) = 1
                    kt = kt + 1
                End If
            Next n

            If kt > 0 Then                              'Test to see if we have an MULT-able array
                zWarning = "WARNING: " & zKey &
                " cannot be translated in " & kt &
                " blocks.The transmissibility values are larger than zero"
                If Not qSilent_G Then MsgBox(zWarning)
                Call DataImporterDebug("DEBUG", zWarning, bResult2)
            End If

            ' The rename and record run only if at least one block is zero. In the example, kt = 2
            ' < t = 4, so they run; an array with no zeros keeps its TRAN name and is not
            ' recorded.
            If kt < t Then
                ' Row 1 of iKeyWords_AG gives the 1-based slot in zEclipse_AG for the keyword at
                ' iPos, so the array table and the keyword list both receive the new name.
                kEcl = iKeyWords_AG(1, iPos - 1)

                If zKey = "TRANX" Then
                    zKey = "MULTX"
                    tArrayData_AG(k - 1).zArray = zKey
                    zEclipse_AG(kEcl - 1) = zKey
                ElseIf zKey = "TRANY" Then
                    zKey = "MULTY"
                    tArrayData_AG(k - 1).zArray = zKey
                    zEclipse_AG(kEcl - 1) = zKey
                ElseIf zKey = "TRANZ" Then
                    zKey = "MULTZ"
                    tArrayData_AG(k - 1).zArray = zKey
                    zEclipse_AG(kEcl - 1) = zKey
                End If

                If Not CheckZKwords(zKey) Then
                    Call RedimzKword(zKey, zKWords_AG, nKWords_G, bResult2)
                End If

                Call SetArrayKeywordFlags(zKey, iPos, zGrid, qOK2, bResult2)

                If qOK2 Then
                    ' This array is recorded with section 2, unlike the section 3 used by
                    ' recordEclipseKeysEDIT.
                    Call recordEclipseByArray(zKey, iPos, zGrid, 2, bResult2)
                End If
            End If
        End If

        qOK = True

exitFunction:
        Exit Sub

errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in recordEclipseKeyTRANXYZ", bResult2)
        Resume exitFunction
    End Sub
    Public Sub InitEclipseEDITKeywords(ByRef qOK As Boolean)

        qOK = False

        On Error GoTo errorHandler

        Dim bResult2 As Boolean

        ' Each direction and its m variant start unset, with key index 0 and grid GLOBAL;
        ' qNewTRANV and nNewTRANV are not reset here.
        qTRANX_G = False
        iTRANXKey_G = 0
        zTRANXGrid_G = "GLOBAL"
        qTRANXm_G = False
        iTRANXmKey_G = 0
        zTRANXmGrid_G = "GLOBAL"

        qTRANY_G = False
        iTRANYKey_G = 0
        zTRANYGrid_G = "GLOBAL"
        qTRANYm_G = False
        iTRANYmKey_G = 0
        zTRANYmGrid_G = "GLOBAL"

        qTRANZ_G = False
        iTRANZKey_G = 0
        zTRANZGrid_G = "GLOBAL"
        qTRANZm_G = False
        iTRANZmKey_G = 0
        zTRANZmGrid_G = "GLOBAL"

        qOK = True
exitFunction:
        Exit Sub

errorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in EditRecorder - InitEclipseEDITKeywords", bResult2)
        Resume exitFunction
    End Sub

End Module
