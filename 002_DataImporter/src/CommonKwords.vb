' Maps a keyword to its IMEX keyword and section through ByRef outputs, setting qOK only when no
' runtime error occurs.
Partial Module CommonKwords
    Public Sub getImexEquivalent(ByRef zKey As String, ByRef iSect As Integer, ByRef zImex As String, ByRef IMEXSect As Integer, ByRef qOK As Boolean)
        qOK = False
        On Error GoTo L1

        zImex = getImexKwordEquiv(zKey)
        ' IMEXSect is left unchanged when no equivalent keyword is found.
        If Not String.IsNullOrEmpty(zImex) Then
            IMEXSect = getImexSectionEquiv(zKey, iSect)
        End If
        qOK = True
L0:
        Exit Sub
L1:
        Call ECLipse2Imex.DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - getImexEquivalent", False)
        ' Resumes at L0 so the sub exits with qOK still False after logging.
        Resume L0

    End Sub

End Module
