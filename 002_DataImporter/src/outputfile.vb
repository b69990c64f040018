Module OutputFile
    'Create GEM Include file name including grid name and property name
    '
    Function createIncludeFileName(zOutFile As String, zGrid As String, zProperty As String, zInclude As String, qUnix As Boolean, Optional ByRef qFullPath As Boolean = False) As String
        On Error GoTo ErrorHandler
        Dim zPath As String = ""
        Dim zDrive As String = ""
        Dim zName As String = ""
        Dim zExt As String = ""
        Dim zIncludeFIle As String = ""
        fromLibs.SplitFileName(zOutFile, zDrive, zPath, zName, zExt)
        ' Unix names always keep the path, with backslashes turned to forward slashes.
        If qUnix Then
            Dim zPath1 As String = zPath.Replace("\", "/")
            zIncludeFIle = zPath1 + "/" + zName
        Else
            zIncludeFIle = ""
            If qFullPath Then
                If Not String.IsNullOrEmpty(zDrive) Then
                    zIncludeFIle += zDrive + ":"
                End If
                If Not String.IsNullOrEmpty(zPath) Then
                    zIncludeFIle += zPath + "\"
                End If
            End If
            zIncludeFIle += zName
        End If
        ' The GLOBAL grid adds no suffix. For name CASE, grid LGR1, property PORO and
        ' extension inc the result is CASE_LGR1_PORO.inc.
        If zGrid <> "GLOBAL" Then
            zIncludeFIle += "_" + zGrid
        End If
        If Not String.IsNullOrEmpty(zProperty) Then
            zIncludeFIle += "_" + zProperty
        End If
        zIncludeFIle += "." + zInclude
        ' The result is assigned only here, so any earlier error makes the function return
        ' Nothing.
        createIncludeFileName = zIncludeFIle
ExitHere:
        Exit Function
ErrorHandler:   ' Error-handling routine.
        Resume ExitHere
    End Function
    'Write out the Eclipse keywords to an ascii file for reference
    '
    Sub writeEclipseKeyWords(zFile As String, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo ErrorHandler
        Dim i As Integer, iUnit As Short, ip As Integer
        Dim n As Integer
        If String.IsNullOrEmpty(zFile) Then
            n = 0
        Else
            n = zFile.Length
        End If
        ip = InStrRev(zFile, ".")
        ' The dot is kept, so deck.out gives ip 5 and the new name deck.key.
        zFile = zFile.Substring(0, ip) + "key"
        iUnit = FreeFile()
        FileOpen(iUnit, zFile, OpenMode.Output)
        Sendbackkey = zFile
        ' zKeyWords_AG is zero-based while the count runs from 1.
        For i = 1 To Number_KeyWords_G
            PrintLine(iUnit, zKeyWords_AG(i - 1))
        Next
        FileClose(iUnit)
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:   ' Error-handling routine.
        If iUnit <> 0 Then FileClose(iUnit)
        Dim zT As String = "DEBUG"
        Dim zText1 As String = ErrorToString() + " in writeEclipseKeyWords"
        Dim qOK1 As Boolean
        DataImporterDebug(zT, zText1, qOK1)
        Resume ExitHere
    End Sub
    '
    ' Write Imex section delimiters and text
    '
    Sub WriteImexSection(ByRef iUnit As Short, ByRef iSection As Integer, ByRef nSection As Integer, ByRef zSection() As String, ByRef qOK As Boolean)
        Dim qBuff As Boolean = False
        qOK = False
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim ic As Integer = 0
        ' A section with no more than one line is skipped without a header, and qOK is still True.
        If nSection <= 1 Then
            qOK = True
            Exit Sub
        End If
        'write section delimiters
        '
        Call WriteImexSectionHeader(iUnit, zImexSections_AG(iSection - 1), qBuff)
        'write out text for program section
        '    does not output to the program file more than two blank lines together
        '
L100:
        ' ic counts consecutive blank lines, and the third and later ones are dropped, so four
        ' blanks in a row print as two.
        For i = 1 To nSection
            If zSection(i - 1) = "" Then
                ic += 1
            Else
                ic = 0
            End If
            If ic > 2 Then
                GoTo L200
            End If
            PrintLine(iUnit, zSection(i - 1))
L200:
        Next
        qOK = True
ExitHere:
        Exit Sub
ErrorHandler:   ' Error-handling routine.
        Dim zT As String = "DEBUG"
        Dim zText As String = ErrorToString() + " in OutputFile - writeImexSection"
        DataImporterDebug(zT, zText, qBuff)
        Resume ExitHere
    End Sub
    '
    ' write the individual sections of the imex data to separate files
    '
    Sub WriteTransLatedFile(zOutFile As String, ByRef qOK As Boolean)
        Dim iUnit As Short
        Dim iSection As Integer
        Dim qBuff As Boolean
        Dim qAll As Boolean = True
        qOK = False
        On Error GoTo ErrorHandler
        Call OpenOutputFile(zOutFile, iUnit, qBuff)
        qAll = qAll And qBuff
        ' write out io datum
        iSection = 1
        ' Sections are written in this fixed order, and each number selects its header in
        ' zImexSections_AG.
        WriteImexSection(iUnit, iSection, nImexIO_G, zImexIO_AG, qBuff)
        qAll = qAll And qBuff
        ' write out grid datum
        iSection = 2
        WriteImexSection(iUnit, iSection, nImexGrid_G, zImexGrid_AG, qBuff)
        qAll = qAll And qBuff
        ' write out model datum
        iSection = 3
        WriteImexSection(iUnit, iSection, nImexModel_G, zImexModel_AG, qBuff)
        qAll = qAll And qBuff
        ' write out rock-fluid datum 
        iSection = 4
        WriteImexSection(iUnit, iSection, nImexRockFluid_G, zImexRockFluid_AG, qBuff)
        qAll = qAll And qBuff
        ' write out initial datum 
        iSection = 5
        WriteImexSection(iUnit, iSection, nImexInitial_G, zImexInitial_AG, qBuff)
        qAll = qAll And qBuff
        ' write out numerical datum 
        iSection = 6
        WriteImexSection(iUnit, iSection, nImexNumerical_G, zImexNumerical_AG, qBuff)
        qAll = qAll And qBuff
        ' write out run data
        iSection = 7
        WriteImexSection(iUnit, iSection, nImexRun_G, zImexRun_AG, qBuff)
        qAll = qAll And qBuff
        qOK = qAll
        GoTo Cleanup
ErrorHandler:   ' Error-handling routine.
        Dim zT As String = "DEBUG"
        Dim zText As String = ErrorToString() + " in outputFile - WriteTransLatedFile"
        DataImporterDebug(zT, zText, qBuff)
        Resume Cleanup
' Reached on success and after an error, so the output file is always closed.
Cleanup:  '  Ensure file is closed
        CloseOutputFile(iUnit, qBuff)
    End Sub
End Module
