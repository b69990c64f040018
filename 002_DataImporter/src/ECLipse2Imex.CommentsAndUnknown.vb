' Moves lines from the source deck zEclipse_AG into one of seven global target-section string
' arrays, and records keywords that produced no translation. Each dispatcher maps the 1-based
' source section through iSectionsToImex_AG to a code from 1 to 7. That code picks a target array
' together with its count and capacity, all passed ByRef so the callee can grow the array and
' append to it. Lines that are handled are marked through FlagLineAsTransLated or
' FlagKeywordAsTransLated, which updates nTrans. Unknown and null keywords go into the shared
' zUnTransKeyWords_AG list, kept unique per keyword and section pair. REFINE argument lines select
' the current local grid and set box limits from its stored definition.
Partial Module ECLipse2Imex
    ''' <summary>
    ''' Copies pending comment lines into the target section chosen by iSect. A mapped code outside
    ''' 1 to 7 matches no Case, so nothing is copied, yet qOK still ends True. qDebug is a local
    ''' that is never assigned, so False is always passed on.
    ''' </summary>
    Public Sub TransLateComments(ByRef qComments As Boolean, ByRef iKeyPos As Integer, ByRef iTrans As Integer, ByRef iSect As Integer, ByRef nTrans As Integer, ByRef qOK As Boolean)

        Dim qDebug As Boolean

        qOK = False

        On Error GoTo Err_Renamed
        ' For example, if iSectionsToImex_AG(2) is 4, source section 3 writes into
        ' zImexRockFluid_AG and its own count and capacity.
        Select Case iSectionsToImex_AG(iSect - 1)
            Case 1
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, qDebug)
            Case 2
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qDebug)
            Case 3
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, qDebug)
            Case 4
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, qDebug)
            Case 5
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexInitial_AG, nImexInitial_G, mImexInitial_G, nTrans, qDebug)
            Case 6
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, nTrans, qDebug)
            Case 7
                TransLateCommentsToImex(qComments, iKeyPos, iTrans, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)
        End Select

        qOK = True
Ret_Renamed:
        Exit Sub
Err_Renamed:
        ' Any runtime error ends up here, and qOK stays False.
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateComments", qDebug)
        Resume Ret_Renamed
    End Sub
    ''' <summary>
    ''' Passes keyword iKey to the routine for its section, then adds its name and source section,
    ''' tagged "UNKNOWN", to the untranslated list. The entry is added only if that pair is not
    ''' already listed.
    ''' </summary>
    Public Sub TransLateUnknown(ByRef iKey As Integer, ByRef iKeyPos As Integer, ByRef iSect As Integer, ByRef nLine As Integer, ByRef qOK As Boolean)

        Dim iSectionToUse As Integer
        Dim qFound As Boolean
        Dim qDebug As Boolean

        qOK = False

        On Error GoTo Err_Renamed

        qFound = False
        iSectionToUse = iSectionsToImex_AG(iSect - 1)
        Select Case iSectionToUse
            Case 1
                TransLateUnknownToImex(iKey, iKeyPos, zImexIO_AG, nImexIO_G, mImexIO_G, nLine, qDebug)
            Case 2
                TransLateUnknownToImex(iKey, iKeyPos, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nLine, qDebug)
            Case 3
                TransLateUnknownToImex(iKey, iKeyPos, zImexModel_AG, nImexModel_G, mImexModel_G, nLine, qDebug)
            Case 4
                TransLateUnknownToImex(iKey, iKeyPos, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nLine, qDebug)
            Case 5
                TransLateUnknownToImex(iKey, iKeyPos, zImexInitial_AG, nImexInitial_G, mImexInitial_G, nLine, qDebug)
            Case 6
                TransLateUnknownToImex(iKey, iKeyPos, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, nLine, qDebug)
            Case 7
                TransLateUnknownToImex(iKey, iKeyPos, zImexRun_AG, nImexRun_G, mImexRun_G, nLine, qDebug)
        End Select

        ' This is a linear search for duplicates. Both the name and the section must match, so the
        ' same keyword in two sections gives two entries.
        If nUnTransKeyWords_G > 0 Then
            For i As Integer = 1 To nUnTransKeyWords_G
                If zKeyWords_AG(iKey - 1) = zUnTransKeyWords_AG(0, i - 1) And zECLSections_AG(iSect - 1) = zUnTransKeyWords_AG(1, i - 1) Then
                    qFound = True
                    Exit For
                End If
            Next
        End If

        If Not qFound Then
            nUnTransKeyWords_G = nUnTransKeyWords_G + 1
            ' Capacity grows in steps of 100, for example from 100 to 200 when entry 101 is added.
            ' ReDim Preserve can only resize the last dimension, so the list is stored as three
            ' rows (name, section, tag) by entries.
            If nUnTransKeyWords_G > mUnTransKeyWords_G Then
                mUnTransKeyWords_G = mUnTransKeyWords_G + 100
                ReDim Preserve zUnTransKeyWords_AG(2, mUnTransKeyWords_G - 1)
            End If
            zUnTransKeyWords_AG(0, nUnTransKeyWords_G - 1) = zKeyWords_AG(iKey - 1)
            zUnTransKeyWords_AG(1, nUnTransKeyWords_G - 1) = zECLSections_AG(iSect - 1)
            zUnTransKeyWords_AG(2, nUnTransKeyWords_G - 1) = "UNKNOWN"
        End If

        qOK = True
Ret_Renamed:
        Exit Sub
Err_Renamed:
        ' Unlike the other routines, this error path returns silently with qOK False and writes no
        ' debug message.
        Resume Ret_Renamed
    End Sub
    Public Sub TransLateCommentsToImex(ByRef qComments As Boolean,
                                              ByRef iKeyPos As Integer,
                                              ByRef iTrans As Integer,
                                              ByRef zSect() As String,
                                              ByRef nSect As Integer,
                                              ByRef mSect As Integer,
                                              ByRef nTrans As Integer,
                                              ByRef qOK As Boolean
                                            )

        Dim iii As Integer, kk As Integer
        Dim zArgLine As String

        Dim qDebug As Boolean

        qOK = False

        On Error GoTo Err_Renamed

        zArgLine = ""
        kk = iKeyPos - iTrans
        ' A key position at or before iTrans leaves kk at zero or below, so nothing is read or
        ' flagged.
        If kk > 0 Then
            If qComments Then
                ' Room for nSect+kk entries is requested before the loop, because at most kk lines
                ' can be appended. That lets the loop index zSect directly.
                checkLoadStringArray(zSect, nSect + kk, 100, mSect, qDebug)
            End If
            For iii = iTrans To iKeyPos - 1
                If Not qEclipse_AG(iii - 1) Then
                    zArgLine = zEclipse_AG(iii - 1)
                    If qComments Then
                        If checkIfCommentLine(zArgLine) Then
                            nSect = nSect + 1
                            zSect(nSect - 1) = TransLateEclipseComment(zArgLine)
                        End If
                    End If
                    FlagLineAsTransLated(iii, nTrans, qDebug)
                End If
            Next
        End If
        qOK = True
Ret_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateCommentsToImex", qDebug)
        Resume Ret_Renamed
    End Sub
    ''' <summary>
    ''' Swaps the first two characters of a comment line for "**". For example, "ab note" becomes
    ''' "** note", and a comment of two characters or fewer becomes exactly "**". Lines that
    ''' checkIfCommentLine rejects come back unchanged.
    ''' </summary>
    Public Function TransLateEclipseComment(ByVal zArgLine As String) As String

        Dim nChars As Integer
        Dim qDebug As Boolean

        On Error GoTo Err_Renamed
        If checkIfCommentLine(zArgLine) Then
            If Not String.IsNullOrEmpty(zArgLine) Then
                nChars = zArgLine.Length
                If nChars > 2 Then
                    zArgLine = zArgLine.Substring(2, nChars - 2)
                    zArgLine = zArgLine.Insert(0, "**")
                Else
                    zArgLine = "**"
                End If
            End If
        End If

        ' An error before this assignment skips it, so the function then returns Nothing, the
        ' default for a String result.
        TransLateEclipseComment = zArgLine

Ret_Renamed:
        Exit Function
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseComment", qDebug)
        Resume Ret_Renamed
    End Function
    ''' <summary>
    ''' Decides whether keyword zKey in section zSect should be treated as null, and reports the
    ''' result in qNull. When it is null, the keyword goes to its section routine. Only when qNulls
    ''' is also set is it recorded in the untranslated list with the tag "NULL", again once per name
    ''' and section pair.
    ''' </summary>
    Public Sub TransLateNullKeyWords(ByRef qNulls As Boolean,
                                            ByRef iKey As Integer,
                                            ByRef zKey As String,
                                            ByRef iSect As Integer,
                                            ByRef zSect As String,
                                            ByRef nTrans As Integer,
                                            ByRef nTransKey As Integer,
                                            ByRef qNull As Boolean,
                                            ByRef qOK As Boolean
                                          )
        Dim iISect As Integer
        Dim zNulKey, zNulSec As String
        Dim qFound As Boolean
        Dim qDebug As Boolean

        qOK = False

        On Error GoTo Err_Renamed

        zNulKey = ""
        zNulSec = ""
        qFound = False
        qNull = False

        ' This compares the raw source index iSect with 7, not the mapped code, and makes every
        ' keyword in that source section null.
        If iSect = 7 Then
            qNull = True
        Else
            ' A row matches on column 0 (keyword) and column 2 (section). Column 1 is not read
            ' here.
            For i As Integer = 1 To NumNullEcl2Imex_G
                zNulKey = zNullECL2Imex_AG(0, i - 1)
                zNulSec = zNullECL2Imex_AG(2, i - 1)
                If zNulKey = zKey And zSect = zNulSec Then
                    qNull = True
                    Exit For
                End If
            Next
        End If

        If qNull Then
            iISect = iSectionsToImex_AG(iSect - 1)
            Select Case iISect
                Case 1
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexIO_AG, nImexIO_G, mImexIO_G, nTrans, nTransKey, qDebug)
                Case 2
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, nTransKey, qDebug)
                Case 3
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexModel_AG, nImexModel_G, mImexModel_G, nTrans, nTransKey, qDebug)
                Case 4
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qDebug)
                Case 5
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexInitial_AG, nImexInitial_G, mImexInitial_G, nTrans, nTransKey, qDebug)
                Case 6
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexNumerical_AG, nImexNumerical_G, mImexNumerical_G, nTrans, nTransKey, qDebug)
                Case 7
                    TransLateNullKeywordsToImex(qNulls, iKey, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, nTransKey, qDebug)
            End Select

            If qNulls Then
                If nUnTransKeyWords_G > 0 Then
                    For i As Integer = 1 To nUnTransKeyWords_G
                        If zKey = zUnTransKeyWords_AG(0, i - 1) And zSect = zUnTransKeyWords_AG(1, i - 1) Then
                            qFound = True
                            Exit For
                        End If
                    Next
                End If

                If Not qFound Then
                    nUnTransKeyWords_G = nUnTransKeyWords_G + 1
                    If nUnTransKeyWords_G > mUnTransKeyWords_G Then
                        mUnTransKeyWords_G = mUnTransKeyWords_G + 100
                        ReDim Preserve zUnTransKeyWords_AG(2, mUnTransKeyWords_G - 1)
                    End If
                    zUnTransKeyWords_AG(0, nUnTransKeyWords_G - 1) = zKey
                    zUnTransKeyWords_AG(1, nUnTransKeyWords_G - 1) = zSect
                    zUnTransKeyWords_AG(2, nUnTransKeyWords_G - 1) = "NULL"
                End If
            End If
        End If

        qOK = True
Ret_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateNullKeywords", qDebug)
        Resume Ret_Renamed
    End Sub
    ''' <summary>
    ''' Handles a REFINE keyword. If qRefineList is set, the refine blocks are translated first. The
    ''' keyword is then flagged using the limits from getEclipseKeywordLimits, and each line from
    ''' iTEnd to iNums is processed when iNumr is positive.
    ''' </summary>
    Public Sub TransLateEclipseKeyREFINE(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        Dim ii As Integer, iTBgn As Integer, iTEnd As Integer, iNums As Integer, iNumr As Integer
        Dim qDebug As Boolean
        Dim zArgLine As String
        Dim zVal(2) As String
        Dim ireply As Integer
        Dim LGRDef_Loc As LGRDefStruct

        qOK = False

        On Error GoTo Err_Renamed

        zArgLine = ""
        If qRefineList Then
            TranslateEclipseREFINEBLOCKS(qDebug)
        End If
        getEclipseKeywordLimits(iPos, iTBgn, iTEnd, iNums, iNumr, qDebug)
        FlagKeywordAsTransLated(iPos, iTBgn, nTrans, nTransKey, qDebug)
        If iNumr > 0 Then
            For ii = iTEnd To iNums
                zArgLine = zEclipse_AG(ii - 1)
                If checkIfCommentLine(zArgLine) Then
                    ' Passing ii+1 and ii gives kk=1, so only line ii is copied and flagged. It
                    ' always goes to the run section, whatever the current source section is.
                    TransLateCommentsToImex(qComments, ii + 1, ii, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qDebug)
                Else
                    ' Comment lines are flagged inside TransLateCommentsToImex, so only
                    ' non-comment lines reach the flag call below.
                    getEclipseData.processEclipseArgumentLine(zArgLine, zVal, ireply, qDebug)
                    ' A line is used only when ireply is positive. Its first value names the grid,
                    ' and a line with none leaves the current grid unchanged but is still flagged.
                    If ireply > 0 Then
                        zLgrName_AG = zVal(0)
                        zGrid_G = zVal(0)
                        LGRDef_Loc = xLGRDef_G(zGrid_G)
                        ' Each named grid overwrites zLgrName_AG, zGrid_G and the box limits, so
                        ' the last grid listed wins. The limits run from 1 to iCarfin(6),
                        ' iCarfin(7) and iCarfin(8) of that grid's stored definition.
                        setBoxLimits(1, LGRDef_Loc.iCarfin(6), 1, LGRDef_Loc.iCarfin(7), 1, LGRDef_Loc.iCarfin(8), qDebug)
                    End If
                    FlagLineAsTransLated(ii, nTrans, qDebug)
                End If
            Next
        End If

        qOK = True
Ret_Renamed:
        Exit Sub
Err_Renamed:
        DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipsekeyREFINE", qDebug)
        Resume Ret_Renamed
    End Sub
End Module
