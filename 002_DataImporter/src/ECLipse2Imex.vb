' Holds the converter's global option flags and shared state, and provides the defaults, a debug
' log, unit conversion and the handling of ACTIONX/ACTIONR blocks. The two default routines set
' the flags before a conversion. DataImporterDebug keeps messages in memory until a PRINT writes
' them to the file opened by OPEN, so OPEN must come first and CLOSE last. convertValue rescales a
' value by a unit key and a unit system. TranslateEclipsekeyACTIONX copies an action block into
' the output as comment lines instead of translating it.
Imports MemoryCopy.BasicConvert
Imports MemoryCopy.DialogUtils
Imports MemoryCopy.FileSystem

Imports System.Math
Imports MemoryCopy.fromLibs

Partial Module ECLipse2Imex

    Public zOutFile_G As String = ""
    Public zRootName_G As String = ""
    Public zFullPath_G As String = ""

    ''' <summary>
    ''' Modes for iGridOffset_G; setDataImporterDefaults starts it at IS_NOGRIDOFFSET_CG.
    ''' </summary>
    Public Const IS_NOGRIDOFFSET_CG As Integer = 0
    Public Const IS_GRIDOFFSET_CG As Integer = 1
    Public Const IS_UTM_CG As Integer = 2
    Public Const IS_UTMROTATE_CG As Integer = 3

    Public OffsetX_G As Double
    Public OffSetY_G As Double
    Public OffSetZ_G As Double
    Public GridScaleFactor_G As Single
    Public qSilent_G As Boolean
    Public qSendback_G As Boolean
    Public qSpecials_G As Boolean
    Public qNulls_G As Boolean
    Public qComments_G As Boolean
    Public qIncludes_G As Boolean
    Public qWellNames_G As Boolean
    Public qIncFaults_G As Boolean
    Public qDebug_G As Boolean

    Public iGridOffset_G As Integer
    Public qObsFile_G As Boolean

    Public qRUNSPEC_G As Boolean
    Public qGRID_G As Boolean
    Public qEDIT_G As Boolean
    Public qPROPS_G As Boolean
    Public qREGIONS_G As Boolean
    Public qSUMMARY_G As Boolean
    Public qSOLUTION_G As Boolean
    Public qSCHEDULE_G As Boolean
    Public qOPTIMIZE_G As Boolean

    Public qCorners_G As Boolean
    Public qGridArrays_G As Boolean

    Public sTOPS_AG(,,) As Single
    Public qRefDepthTOPS_G As Boolean
    Public sDZ(,,) As Single

    Public qEclipseSection_G As Boolean

    ''' <summary>
    ''' qOK is cleared first, so it stays False if any step errs. The error is logged through
    ''' DataImporterDebug and control resumes at Finish.
    ''' </summary>
    Public Sub setEclipseDefaults(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        qRUNSPEC_G = True
        qGRID_G = True
        qEDIT_G = True
        qPROPS_G = True
        qREGIONS_G = True
        ' SUMMARY is the only section left off by default; all other section flags start True.
        qSUMMARY_G = False
        qSOLUTION_G = True
        qSCHEDULE_G = True
        qOPTIMIZE_G = True

        qEclipseSection_G = True

        qCorners_G = True
        qGridArrays_G = True
        qOK = True
Finish:
        Exit Sub
ErrorHandler:
        Dim qOK2 As Boolean
        DataImporterDebug("DEBUG", ErrorToString() & " in setEclipseDefaults", qOK2)
        Resume Finish
    End Sub

    ''' <summary>
    ''' Resets the importer options to their starting values and follows the same qOK and error
    ''' pattern as setEclipseDefaults.
    ''' </summary>
    Public Sub setDataImporterDefaults(ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        qNulls_G = False
        qComments_G = True
        qIncludes_G = True
        qSpecials_G = False
        qWellNames_G = False
        qIncFaults_G = True

        iGridOffset_G = IS_NOGRIDOFFSET_CG
        qObsFile_G = False
        MaxRepeatCount_G = 300000000
        sMissing_G = -99999
        qCheckBox_G = True
        qOK = True
Finish:
        Exit Sub
ErrorHandler:
        Dim qOK2 As Boolean
        DataImporterDebug("DEBUG", ErrorToString() & " in setE2VDefaults", qOK2)
        Resume Finish
    End Sub

    ''' <summary>
    ''' zOperation picks the action: OPEN, DEBUG, ADD, PRINT or CLOSE. Any other value does nothing
    ''' and still returns qOK True. Errors are not logged here, which avoids calling itself again;
    ''' they just leave qOK False.
    ''' </summary>
    Public Sub DataImporterDebug(ByRef zOperation As String,
                                      ByRef zDebug As String, ByRef qOK As Boolean)
        Dim qOK2 As Boolean
        qOK = False
        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim k As Long
        ' Static, so the handle opened by OPEN survives until later PRINT and CLOSE calls.
        Static aDebug As FILETYPE
        Dim zDebugFile As String = ""
        Dim zFileWithExt As String = ""
        Dim zFileNoExt As String = ""
        Select Case zOperation
            Case Is = "CLOSE"
                CloseFile(aDebug, qOK2)
            Case Is = "DEBUG"
                ' The list grows by one slot per message; nDebugMessage_G is the count, so the
                ' newest message sits at index count-1.
                nDebugMessage_G = nDebugMessage_G + 1
                ReDim Preserve zDebugList(nDebugMessage_G - 1)
                zDebugList(nDebugMessage_G - 1) = zDebug
            Case Is = "OPEN"
                ' InStrRev gives the 1-based position of the last dot, and Substring keeps
                ' everything up to and including it. For example, "C:\runs\CASE.DATA" gives k=13,
                ' "C:\runs\CASE." and then "C:\runs\CASE.dbg".
                k = InStrRev(zDebug, ".")
                zDebugFile = zDebug.Substring(0, k)
                zDebugFile = zDebugFile & "dbg"
                Sendbackdbg = zDebugFile
                OpenFileForOutput(zDebugFile, aDebug, qOK2)
                ' This keeps the bare case name between the last backslash and the dot. In the
                ' example the backslash is at 8, so Substring(8, 13-8-1) gives "CASE".
                zFileWithExt = zDebug.Substring(InStrRev(zDebug, "\"), k - InStrRev(zDebug, "\") - 1)
                ' If OPEN is the first logging call, this message becomes entry 0, which ADD later
                ' extends.
                DataImporterDebug("DEBUG", "Conversion case " & zFileWithExt, qOK2)
                DataImporterDebug("DEBUG", "DataImporter version is " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor, qOK2)
            Case Is = "ADD"
                ' ADD appends text to entry 0, so at least one message must already exist. With
                ' QE300_G set, each ADD also puts "E300 " in front of that entry.
                If QE300_G Then
                    zDebugList(0) = "E300 " & zDebugList(0) & " " & zDebug
                Else
                    zDebugList(0) = zDebugList(0) & " " & zDebug
                End If
            Case Is = "PRINT"
                ' Writes every stored message in order. The list is not cleared, so a second PRINT
                ' repeats them all.
                For i = 1 To nDebugMessage_G
                    PrintLine(aDebug.Unit, zDebugList(i - 1))
                Next
            Case Else
        End Select
        qOK = True
Finish:
        Exit Sub
ErrorHandler:
        Resume Finish
    End Sub

    ''' <summary>
    ''' Matching is exact string equality on zUnitIn, zUnitOut and zUnitSystem, so keys must be
    ''' spelled exactly as below (e.g. "TRANSMISSBILITY"). An unknown zUnitIn, or an API or GRAVITY
    ''' input with an unhandled zUnitOut, returns 0. A unit system that no branch names returns the
    ''' value unscaled.
    ''' </summary>
    Public Function convertValue(ByRef zUnitIn As String, ByRef zUnitOut As String, ByRef zUnitSystem As String, ByRef vVal As Double) As Double
        On Error GoTo ErrorHandler
        Dim xVal As Double = vVal
        Dim cVal As Double = 0.0

        If zUnitIn = "API" Then
            If zUnitOut = "OILDENSITY" Then
                ' This is the standard API-gravity to specific-gravity formula. For example, API
                ' 35 gives 141.5/166.5 ≈ 0.8498, then about 53.03 under FIELD or 849.8 under
                ' METRIC.
                cVal = 141.5 / (xVal + 131.5)
                If zUnitSystem = "FIELD" Then
                    cVal = cVal * 62.4
                ElseIf zUnitSystem = "METRIC" Then
                    cVal = cVal * 1000
                End If
            End If
        ElseIf zUnitIn = "GRAVITY" Then
            If zUnitOut = "WATERDENSITY" Then
                cVal = xVal
                If zUnitSystem = "FIELD" Then
                    cVal = cVal * 62.4261
                ElseIf zUnitSystem = "LAB" Then
                    cVal = cVal * 0.999973
                ElseIf zUnitSystem = "METRIC" Then
                    cVal = cVal * 999.973
                End If
            ElseIf zUnitOut = "GASDENSITY" Then
                cVal = xVal
                If zUnitSystem = "FIELD" Then
                    cVal = cVal * 0.076362
                ElseIf zUnitSystem = "LAB" Then
                    cVal = cVal * 0.0012232
                ElseIf zUnitSystem = "METRIC" Then
                    cVal = cVal * 1.2232
                End If
            End If
        ElseIf zUnitIn = "GRAT" Then
            ' For example, 2.5 under FIELD becomes 2500 and 120 under LAB becomes 2.
            cVal = xVal
            If zUnitSystem = "FIELD" Then
                cVal = cVal * 1000
            ElseIf zUnitSystem = "LAB" Then
                cVal = cVal / 60.0
            End If
        ElseIf zUnitIn = "ORAT" Or zUnitIn = "LRAT" Or zUnitIn = "WRAT" Then
            cVal = xVal
            If zUnitSystem = "LAB" Then
                cVal = cVal / 60.0
            End If
        ElseIf zUnitIn = "PRES" Then
            cVal = xVal
            If zUnitSystem = "METRIC" Then
                cVal = cVal * 100.0
            ElseIf zUnitSystem = "LAB" Then
                cVal = cVal * 101.3
            End If
        ElseIf zUnitIn = "COMPRESSIBILITY" Then
            cVal = xVal
            If zUnitSystem = "METRIC" Then
                cVal = cVal * 0.01
            ElseIf zUnitSystem = "LAB" Then
                cVal = cVal * 0.00986923
            End If
        ElseIf zUnitIn = "GOR" Or zUnitIn = "GLR" Then
            cVal = xVal
            If zUnitSystem = "FIELD" Then
                cVal = cVal * 1000.0
            End If
        ElseIf zUnitIn = "WGR" Or zUnitIn = "OGR" Or zUnitIn = "WWR" Then
            cVal = xVal
            If zUnitSystem = "FIELD" Then
                cVal = cVal * 0.001
            End If
        ElseIf zUnitIn = "STO" Then
            cVal = xVal
            If zUnitSystem = "LAB" Then
                cVal = cVal / 60.0
            End If
        ElseIf zUnitIn = "WELPI" Then
            cVal = xVal
            If zUnitSystem = "METRIC" Then
                cVal = cVal / 100.0
            ElseIf zUnitSystem = "LAB" Then
                cVal = cVal / 600.0
            End If
        ElseIf zUnitIn = "AQPI" Then
            cVal = xVal
            If zUnitSystem = "METRIC" Then
                cVal = cVal / 100.0
            ElseIf zUnitSystem = "FIELD" Then
                ' AQPI is the only branch here with a FIELD multiplier. WELPI leaves FIELD values
                ' unchanged.
                cVal = cVal * 5.614583
            ElseIf zUnitSystem = "LAB" Then
                cVal = cVal / 600.0
            End If
        ElseIf zUnitIn = "DFAC" Then
            cVal = xVal
            If zUnitSystem = "FIELD" Then
                cVal = cVal / 1000.0
            End If
        ElseIf zUnitIn = "WCUT" Then
            cVal = xVal
        ElseIf zUnitIn = "TRANSMISSBILITY" Then
            cVal = xVal
            If zUnitSystem = "METRIC" Then
                cVal = cVal / 0.008527
            ElseIf zUnitSystem = "FIELD" Then
                cVal = cVal / 0.001127
            End If
        ElseIf zUnitIn = "TEMP" Then
            cVal = xVal
            If zUnitSystem = "FIELD" Then
                cVal = cVal * 1.8
            End If
        ElseIf zUnitIn = "VOLUME" Then
            cVal = xVal
            If zUnitSystem = "FIELD" Then
                cVal = cVal * 0.06242797
            End If
        ElseIf zUnitIn = "TML" Then
            cVal = xVal
            If zUnitSystem = "METRIC" Then
                cVal = cVal * 1000
            ElseIf zUnitSystem = "FIELD" Then
                cVal = cVal * 453.59237
            End If
        ElseIf zUnitIn = "AMW" Or zUnitIn = "WMF" Then
            cVal = xVal
        End If

        convertValue = cVal
Finish:
        Exit Function
' On error the function returns its default value of 0 and logs the failure.
ErrorHandler:
        Dim qOK As Boolean
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - convertValue", qOK)
        Resume Finish
    End Function


    ''' <summary>
    ''' zKey and iPos are ByRef and can be moved to a nested action's keyword by the search below,
    ''' so the caller sees those changes. calc is a scratch status flag shared by the helper calls.
    ''' </summary>
    Public Sub TranslateEclipsekeyACTIONX(ByRef qComments As Boolean, ByRef zKey As String,
                                          ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qTrans As Boolean, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler

        Dim n As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim nItem As Integer
        Dim nLen As Integer
        Dim nCommentLines As Integer
        Dim zLineIn As String = ""
        Dim zLineOut As String = ""
        Dim zLineOutComment As String = ""
        Dim zComment As String = ""
        Dim zError As String = ""
        Dim qError As Boolean
        Dim iELine As Integer
        Dim iOut1 As Integer
        Dim iOut2 As Integer
        Dim qFirst As Boolean
        Dim calc As Boolean

        Dim debugstr As String = ""

        getEclipseKeywordLimits(iPos, i1, nItem, nCommentLines, nLen, calc)
        FlagKeywordAsTransLated(iPos, i1, nTrans, nTransKey, calc)
        ' Two comment lines are written to the run output through TransLateTokenToImex: a
        ' manual-work notice and the keyword name.
        If (zKey = "ACTIONX") Or zKey = "ACTIONR" Then
            zLineOutComment = "** DataImporter would not translate ACTIONX keyword. Manual work is needed."
            TransLateTokenToImex(0, 0, 0, zLineOutComment, zLineOut, i2, zComment, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iOut1, iOut2, calc)
            zLineOutComment = ""
            zLineOutComment = "** " & zKey
            TransLateTokenToImex(0, 0, 0, zLineOutComment, zLineOut, i2, zComment, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iOut1, iOut2, calc)
            zLineOutComment = ""
            ' qACTIONX_G is set right after, so the message box and debug note appear only for the
            ' first action met. qSilent_G suppresses the box but not the debug entry.
            If qACTIONX_G = False Then
                debugstr = "DataImporter would not translate ACTIONX keyword. Manual work is needed."
                If qSilent_G = False Then
                    MsgBox(debugstr)
                End If
                DataImporterDebug("DEBUG", debugstr, calc)
                qACTIONX_G = True
            End If
        End If

        ' now read the lines defining the keyword
        nCommentLines = UBound(zEclipse_AG) + 1

        If nLen > 0 Then
            ' iELine is 1-based, hence the -1 when indexing zEclipse_AG. Empty lines are skipped
            ' and are not flagged as translated.
            For iELine = nItem To nCommentLines

                zLineIn = zEclipse_AG(iELine - 1)
                If Not String.IsNullOrEmpty(zLineIn) Then
                    If checkIfCommentLine(zLineIn) Then
                        TransLateCommentsToImex(qComments, iELine + 1, iELine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, calc)
                    Else
                        ' For a nested action, this searches the keyword list after iPos, up to
                        ' the limit in iSections_AG(3,7), for the next ACTIONX or ACTIONR. It then
                        ' recurses on that keyword with iPos moved to it.
                        If zLineIn = "ACTIONX" Or zLineIn = "ACTIONR" Then
                            n = iSections_AG(3, 7)
                            For i = iPos + 1 To n
                                zKey = zKeyWords_AG(i - 1)
                                If (zKey = "ACTIONX") Or (zKey = "ACTIONR") Then
                                    iPos = i
                                    Exit For
                                End If
                            Next i
                            TranslateEclipsekeyACTIONX(qComments, zKey, iPos, nTrans, nTransKey, qTrans, calc)
                        ElseIf zLineIn <> "ENDACTIO" Then
                            zLineOutComment = "** " & zLineIn
                            TransLateTokenToImex(0, 0, 0, zLineOutComment, zLineOut, i2, zComment, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iOut1, iOut2, calc)
                            zLineOutComment = ""
                        End If
                        ' ENDACTIO is written and flagged, then the routine returns at once with
                        ' qOK True. This ends the block without reading further lines.
                        If (zLineIn = "ENDACTIO") Then
                            zLineOutComment = "** " & zLineIn
                            TransLateTokenToImex(0, 0, 0, zLineOutComment, zLineOut, i2, zComment, zImexRunKeys_AG, nImexRunKeys_G, mImexRunKeys_G, zImexRun_AG, nImexRun_G, mImexRun_G, iOut1, iOut2, calc)
                            zLineOutComment = ""
                            FlagLineAsTransLated(iELine, nTrans, calc)
                            qOK = True
                            Return
                        End If
                        ' Flags each non-blank, non-comment line reached, including the ACTIONX
                        ' line that triggered a nested call.
                        FlagLineAsTransLated(iELine, nTrans, calc)
                    End If
                End If
            Next iELine
        End If
        ' If no ENDACTIO is found, the scan simply reaches the last line and still reports
        ' success.
        qOK = True
Finish:
        Exit Sub
ErrorHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex -  TranslateEclipsekeyACTIONX", calc)
        Resume Finish
    End Sub

End Module
