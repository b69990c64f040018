' Drives an interactive or command-line conversion of a simulation input deck into a translated
' output file. The two path fields and the null/comment flags are shared state: the browse
' buttons, the text-changed handlers and the command-line parser all write them, and DoTranslation
' reads them. Form load initialises the dictionaries and defaults, checks the license, then parses
' the command line, which either arms the Process button or, once an input path is given, hides
' the form and translates immediately. After each translation the untranslated-keyword list is
' shown or written, and the debug log is opened, appended, printed and closed around that run.
Option Explicit On

Imports MemoryCopy
Imports System.Security.Principal
Imports System.DirectoryServices.AccountManagement
Imports DataImporter.SYVOLIA.Secure
Imports DataImporter.PELVETRO_Security
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.Ecl2ImexGlobals
Imports DataImporter.ECLipse2Imex
Imports DataImporter.EclipseDictionary
Imports DataImporter.Ecl2ImexDictionary
Imports DataImporter.Pingback

Friend Class frmECL

    ''' <summary>
    ''' Trimmed input path, kept in step with txtFileIn by its TextChanged handler and set directly
    ''' by the load button and the -IN switch.
    ''' </summary>
    Dim zInFile As String = ""
    ''' <summary>
    ''' Trimmed output path, mirrored from txtFileOut in the same way; a non-empty value lets a
    ''' newly chosen input path re-evaluate the Process button.
    ''' </summary>
    Dim zOutFile As String = ""
    ''' <summary>
    ''' Flags handed to TransLate; both default to True in CheckCommandLine and come from the check
    ''' boxes only in interactive runs.
    ''' </summary>
    Dim qNulls As Boolean, qComments As Boolean

    Private Sub cmdLoadFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadFile.Click
        Const sRoutine As String = "cmdLoadFile_Click"
        On Error GoTo Error_Handler

        Dim sProgFilesBin As String = ""
        Dim ans As Integer

        ' Pins this thread to en-US so number formatting and parsing during translation do not
        ' depend on the machine's regional settings.
        Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US", False)

        ' Seeds the dialog with the current input path; the variable is passed by reference and
        ' comes back empty when nothing was chosen.
        sProgFilesBin = zInFile

        LoadSavedFileName("Choose Eclipse File to Load", "Eclipse Files (*.dat,*.data)|*.dat,*.data|All Files (*.*)|*.*", "*.dat;*.data", sProgFilesBin)

        ' On an empty result the text box and zInFile keep their old values, but the output-name
        ' derivation below still runs from the existing zInFile.
        If Not String.IsNullOrEmpty(sProgFilesBin) Then
            txtFileIn.Text = sProgFilesBin
            zInFile = txtFileIn.Text.Trim

            ' With both paths known the Process button can be re-evaluated; otherwise focus moves
            ' to the output picker as the next step.
            If Not String.IsNullOrEmpty(zOutFile) Then
                UpdateButtons()
            Else
                cmdSaveFile.Focus()
            End If
        End If

        ' ".DATA" and then ".data" become "_imex.dat", and failing those a final .dat or .data in
        ' any case does, e.g. C:\x\CASE.DATA becomes C:\x\CASE_imex.dat; setting the text also
        ' raises txtFileOut_TextChanged, which updates zOutFile.
        txtFileOut.Text = zInFile.Replace(".DATA", "_imex.dat")

        If txtFileOut.Text = zInFile Then
            txtFileOut.Text = zInFile.Replace(".data", "_imex.dat")
        End If

        If txtFileOut.Text = zInFile Then
            txtFileOut.Text = System.Text.RegularExpressions.Regex.Replace(zInFile, "\.data?$", "_imex.dat", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        ' The notice appears after every interactive load; answering No closes the form, and
        ' answering Yes re-checks the input file before enabling Process.
        If Not qSilent_G Then
            Dim Message As String = ""
            Message = "DataImporter converts E100 datasets into IMEX format while trying to remain faithful to the original datasets. However, due to differences" & ControlChars.CrLf &
                "in model formulations between these two simulators, direct keyword translation might not be possible in some cases. This manifests itself" & ControlChars.CrLf &
                "as differences in results and /or runtimes. Please contact SYVOLIA Customer Support for issues or concerns related to the data conversion." & ControlChars.CrLf &
                ControlChars.CrLf &
                ControlChars.CrLf &
                "This version of DataImporter may not be fully compatible with IMEX of version numbers lower than 2019.10." & ControlChars.CrLf &
                ControlChars.CrLf &
                "SYVOLIA would collect the debug information and unknown keywords for the enhancement of DataImporter."

            ans = MessageBox.Show(Message, "WARNING", MessageBoxButtons.YesNo)
            If ans = DialogResult.No Then
                Me.Close()
            ElseIf ans = DialogResult.Yes Then
                Call UpdateButtons()
            End If
        End If

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        ' Every error in this routine is logged through the shared debug routine with the error
        ' text and routine name, then control resumes at the exit label, so a failed load leaves
        ' the form open.
        Dim ErrorMsg As String = "DEBUG"
        Dim ErrorSource As String = String.Concat(ErrorToString(), " in frmECL - ", sRoutine)
        Dim qResetCursor As Boolean
        DataImporterDebug(ErrorMsg, ErrorSource, qResetCursor)
        Resume Error_Handler_Exit
    End Sub

    ''' <summary>
    ''' Clears the shared arrays before closing; End then terminates the whole application rather
    ''' than just this form.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        eraseArrays()
        Me.Close()
        End
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim sAppPath As String = System.Windows.Forms.Application.StartupPath

        Dim strOpen As String = sAppPath & "\DataImporter User's Guide.pdf"
        Dim sProg As String = Space(260)

        About_DataImporter.Show()
    End Sub

    ''' <summary>
    ''' Mirrors the load button for the output path; picking a file is enough to call UpdateButtons,
    ''' which still depends only on the input file existing.
    ''' </summary>
    Private Sub cmdSaveFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveFile.Click
        Dim sProgFilesBin As String = ""
        sProgFilesBin = zOutFile
        GetSaveFileName("Choose IMEX File to Save", "(*.dat)|*.dat", "*.dat", sProgFilesBin)

        If Not String.IsNullOrEmpty(sProgFilesBin) Then
            txtFileOut.Text = sProgFilesBin
            zOutFile = txtFileOut.Text.Trim

            ' If the input is still missing, focus is steered to the load button instead.
            If String.IsNullOrEmpty(zInFile) Then
                cmdLoadFile.Focus()
            End If

            UpdateButtons()
        End If
    End Sub

    ''' <summary>
    ''' Enables Process only when the input file exists on disk; the output path is never checked
    ''' here, so it must be validated elsewhere.
    ''' </summary>
    Private Sub UpdateButtons()
        If FileExists(zInFile) Then
            cmdProcess.Enabled = True
            cmdProcess.Focus()
        Else
            cmdProcess.Enabled = False
        End If
    End Sub

    Private Sub cmdProcess_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProcess.Click
        DoTranslation()
    End Sub

    ''' <summary>
    ''' The initialisation calls must finish before CheckCommandLine, because a command-line run can
    ''' start DoTranslation from inside that call.
    ''' </summary>
    Private Sub frmECL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim qResetCursor As Boolean, qOK As Boolean

        On Error GoTo Error_Handler
        Me.Text = "DataImporter"
        cmdProcess.Enabled = False

        InitClasses(qResetCursor)
        InitGlobals(qResetCursor)
        InitialiseDictionary(qResetCursor)
        InitialiseImexDictionary(qResetCursor)
        setDataImporterDefaults(qResetCursor)
        setEclipseDefaults(qResetCursor)

        ' The license is checked before the command line is parsed, so an unlicensed launch closes
        ' without translating anything.
        CheckLicense(qOK)

        If Not qOK Then
            MsgBox("DataImporter could not be run because the following license is not installed." & System.Environment.NewLine & "BUILDER")
            Me.Close()
            Exit Sub
        End If

        CheckCommandLine()   'Checks for file paths passed at command line

        ' qSendback_G is set by CheckCommandLine, so the -SILENT switch suppresses this call.
        If qSendback_G Then CollectPingInfo()

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        Dim ErrorMsg As String = "DEBUG"
        Dim ErrorSource As String = String.Concat(ErrorToString(), " in frmECL - Load")
        DataImporterDebug(ErrorMsg, ErrorSource, qResetCursor)
        Resume Error_Handler_Exit
    End Sub

    ''' <summary>
    ''' Runs one translation with the current paths and flags, reports the result, records the well
    ''' count, and decides whether to show the untranslated-keyword list.
    ''' </summary>
    Private Sub DoTranslation()
        Const sRoutine As String = "DoTranslation"
        On Error GoTo Error_Handler

        Dim ans As Long, msg As String = "", qResetCursor As Boolean

        ' In silent runs the flags keep the values set from the command line; the check boxes are
        ' read only when the form is interactive.
        If Not qSilent_G Then
            If ChkNullKeys.CheckState = CheckState.Unchecked Then
                qNulls = False
            ElseIf ChkNullKeys.CheckState = CheckState.Checked Then
                qNulls = True
            End If

            If chkComments.CheckState = CheckState.Unchecked Then
                qComments = False
            ElseIf chkComments.CheckState = CheckState.Checked Then
                qComments = True
            End If

            txtReport.Text = ""
        End If

        ' The debug log is opened against the output path before translating, and the CLOSE in the
        ' exit block runs even when an error jumps out early.
        DataImporterDebug("OPEN", zOutFile, qResetCursor)
        TransLate(zInFile, zOutFile, qNulls, qComments, qResetCursor)
        ' ans drives the untranslated-list decision below. Silent runs leave it at vbOK.
        ' Interactively, success with untranslated keywords and failure both return vbOK from an
        ' OK-only box, while a clean success sets vbNo. For example, two untranslated keywords
        ' show the list and zero keywords do not.
        ans = vbOK

        If Not qSilent_G Then
            msg = "Input File:" & txtFileIn.Text & ControlChars.CrLf
            msg = msg & "Output File:" & txtFileOut.Text & ControlChars.CrLf
            msg = msg & "Number of Lines:" & Number_Lines_G.ToString() & ControlChars.CrLf
            msg = msg & "Number of Keywords:" & Number_KeyWords_G.ToString() & ControlChars.CrLf

            txtReport.Text = msg & ControlChars.CrLf & txtReport.Text
            Cursor.Current = Cursors.WaitCursor

            Cursor.Current = System.Windows.Forms.Cursors.Default
            If qSuccessful Then
                If nUnTransKeyWords_G > 0 Then
                    ans = MsgBox("Conversion Done Successfully!" & System.Environment.NewLine & System.Environment.NewLine & "Some keywords were not translated. Please check the Summary of keywords not translated.", MsgBoxStyle.OkOnly, My.Application.Info.AssemblyName)
                Else
                    MsgBox("Conversion Done Successfully!")
                    ans = vbNo
                End If
            Else
                ans = MsgBox("Conversion Failed!", MsgBoxStyle.OkOnly, My.Application.Info.AssemblyName)
            End If

            UpdatePercentBar(0, 1, False, Me, "")
        End If

        If qSuccessful Then
            DataImporterDebug("ADD", "is successfull.", qResetCursor)
        Else
            DataImporterDebug("ADD", "failed!", qResetCursor)
        End If

        DataImporterDebug("PRINT", "", qResetCursor)

        ' Grows zModelInfo by one slot per translation; if nModelInfo_G was 3, the array is
        ' resized to four entries and index 3 receives the well total.
        nModelInfo_G = nModelInfo_G + 1
        ReDim Preserve zModelInfo(nModelInfo_G - 1)
        zModelInfo(nModelInfo_G - 1) = "TOTAL WELLS: " & nWellNames_G.ToString()

        If ans = vbOK Then
            If qSilent_G Then
                ' In silent mode the list is written against the output path instead of being
                ' shown in a dialog.
                frmUnTrans.MakeList(zOutFile)
            Else
                ShowModalForm(My.Forms.frmUnTrans)
            End If
        End If

Error_Handler_Exit:
        On Error Resume Next
        DataImporterDebug("CLOSE", "", qResetCursor)
        Exit Sub

Error_Handler:
        DataImporterDebug("DEBUG", String.Concat(ErrorToString(), " in frmECL - ", sRoutine), qResetCursor)
        Resume Error_Handler_Exit
    End Sub

    ''' <summary>
    ''' Parses the arguments, sets the paths and flags, and then either enables Process, runs a
    ''' silent translation, or exits when a silent input is missing.
    ''' </summary>
    Public Sub CheckCommandLine()

        On Error GoTo Error_Handler

        Dim sInputs As String = ""
        Dim qResetCursor As Boolean
        Dim count As Integer, j As Integer, Count2 As Integer
        Dim bCloseWindowsDefault As Boolean = True
        Dim commands() As String

        ' These defaults apply before any switch is read, so comments and nulls are on unless
        ' switched off, and sendback is on unless -SILENT is given.
        qNulls = True : qComments = True : bCloseWindowsDefault = True
        qSilent_G = False : qSendback_G = True

        '-Automatic load of files
        '- NoComments              -> Comments are output by default. With this switch, they aren't
        commands = System.Environment.GetCommandLineArgs()


        ' Element 0 is the executable path, so the loop below visits elements 1 through count. A
        ' switch's value is the element after it, and the j <= count test keeps that value within
        ' the array.
        count = UBound(commands)
        If count > 0 Then
            qCheckBox_G = False
            For j = 2 To count + 1
                sInputs = commands(j - 1)
                If Not String.IsNullOrEmpty(sInputs) Then

                    ' Arguments that do not start with "-", including the values after -IN and
                    ' -OUT, are skipped on their own turn.
                    If sInputs.Substring(0, 1) = "-" Then
                        If UCase(sInputs) = "-IN" Then
                            If j > 0 And j <= count Then
                                zInFile = commands(j)

                                If String.IsNullOrEmpty(zInFile) Then
                                    Count2 = 0
                                Else
                                    Count2 = zInFile.Length
                                End If

                                ' A path without .dat or .data gets .data appended, and .dat is
                                ' tried if that fails. Each candidate is kept only if the file
                                ' exists. For example, C:\m\CASE becomes C:\m\CASE.data when that
                                ' file exists.
                                If Count2 > 4 Then
                                    If zInFile.Substring(Count2 - 4, 4).ToUpper <> ".DAT" And zInFile.Substring(Count2 - 5, 5).ToUpper <> ".DATA" Then
                                        Dim sInFileDefault As String = ""
                                        sInFileDefault = zInFile & ".data"
                                        If FileExists(sInFileDefault) Then
                                            zInFile = sInFileDefault
                                        Else
                                            sInFileDefault = zInFile & ".dat"
                                            If FileExists(sInFileDefault) Then zInFile = sInFileDefault
                                        End If
                                    End If
                                End If

                                ' Supplying -IN is what switches to silent mode; -SILENT only
                                ' turns sendback off.
                                qSilent_G = True
                            End If
                        ElseIf UCase(sInputs) = "-OUT" Then
                            If j > 0 And j <= count Then
                                zOutFile = commands(j)

                                If String.IsNullOrEmpty(zOutFile) Then
                                    Count2 = 0
                                Else
                                    Count2 = zOutFile.Length
                                End If

                                ' Output paths not ending in .dat get ".dat" appended, and so do
                                ' paths of four characters or fewer. For example, "out" becomes
                                ' "out.dat".
                                If Count2 > 4 Then
                                    'doesn't test for 4 letter suffixes, but sufficient here
                                    If zOutFile.Substring(Count2 - 4, 4).ToUpper <> ".DAT" Then
                                        zOutFile = zOutFile & ".dat"
                                    End If
                                Else
                                    zOutFile = zOutFile & ".dat"
                                End If

                            End If
                        ElseIf UCase(sInputs) = "-NONULLS" Then
                            qNulls = False
                        ElseIf UCase(sInputs) = "-NOCOMMENTS" Then
                            qComments = False
                        ElseIf UCase(sInputs) = "-SILENT" Then
                            qSendback_G = False
                        End If

                        ' -NOEND copies the paths and flags into the controls at the moment it is
                        ' read, so switches placed after it change the flags used for translation
                        ' but not the check boxes. It also keeps the form open after a silent run.
                        If UCase(sInputs) = "-NOEND" Then
                            bCloseWindowsDefault = False
                            txtFileIn.Text = zInFile
                            txtFileOut.Text = zOutFile

                            If qNulls = True Then
                                ChkNullKeys.CheckState = CheckState.Checked
                            Else
                                ChkNullKeys.CheckState = CheckState.Unchecked
                            End If

                            If qComments = True Then
                                chkComments.CheckState = CheckState.Checked
                            Else
                                chkComments.CheckState = CheckState.Unchecked
                            End If
                        End If
                    End If
                End If
            Next j
        End If

        ' An existing input arms the Process button in interactive mode; in silent mode the form
        ' is hidden, the translation runs, and the form closes unless -NOEND was given.
        If FileExists(zInFile) Then

            If Not qSilent_G Then
                Call UpdateButtons()
                Cursor.Current = Cursors.WaitCursor
            Else
                Me.Hide()
                DoTranslation()
                Cursor.Current = Cursors.Default
                If bCloseWindowsDefault = True Then
                    Me.Close()
                    Exit Sub
                End If
            End If
        Else
            ' A silent run whose input file cannot be found is reported once and then closes the
            ' form.
            If qSilent_G Then
                MsgBox("Input file not found")
                Me.Close()
                Exit Sub
            End If
        End If

        ' Reached when the form should stay visible: an interactive launch, a -NOEND silent run,
        ' or a missing input without -IN.
        Me.Show()

Error_Handler_Exit:
        On Error Resume Next
        Exit Sub

Error_Handler:
        Dim ErrorMsg As String = "DEBUG"
        Dim ErrorSource As String = String.Concat(ErrorToString(), " in frmECL - CheckCommandLine")
        DataImporterDebug(ErrorMsg, ErrorSource, qResetCursor)
        Resume Error_Handler_Exit
    End Sub

    ''' <summary>
    ''' Releases the shared arrays and object references, and End then stops the process, so closing
    ''' this form ends the application.
    ''' </summary>
    Private Sub frmECL_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        eraseArrays()
        freeObjRefs()
        End
    End Sub

    ''' <summary>
    ''' Keeps zInFile in step with the box, but only the first dot is located. Process is disabled
    ''' when there is no dot or that dot is the last character, as in "C:\x\case.". A name like
    ''' "a.b." passes this test.
    ''' </summary>
    Private Sub txtFileIn_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFileIn.TextChanged

        Dim Posn As Integer

        zInFile = txtFileIn.Text.Trim
        Posn = InStr(1, zInFile, ".")
        If Posn = 0 Then
            cmdProcess.Enabled = False

            Exit Sub
        End If

        If Not String.IsNullOrEmpty(zInFile) Then
            If Posn = zInFile.Length Then
                cmdProcess.Enabled = False
                Exit Sub
            End If

            ' Process is re-evaluated only once an output path exists as well.
            If Not String.IsNullOrEmpty(zOutFile) Then
                UpdateButtons()
                txtFileIn.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as the input box, applied to the output path; the TextChanged raised by the load
    ''' button's derived name passes through here and sets zOutFile.
    ''' </summary>
    Private Sub txtFileOut_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFileOut.TextChanged

        Dim Posn As Integer

        zOutFile = txtFileOut.Text.Trim
        Posn = InStr(1, zOutFile, ".")
        If Posn = 0 Then
            cmdProcess.Enabled = False
            Exit Sub
        End If

        If Not String.IsNullOrEmpty(zOutFile) Then
            If Posn = zOutFile.Length Then
                cmdProcess.Enabled = False
                Exit Sub
            End If

            If Not String.IsNullOrEmpty(zInFile) Then
                UpdateButtons()
                txtFileOut.Focus()
            End If
        End If

    End Sub

    Private Sub chkComments_AutoSizeChanged(sender As Object, e As EventArgs) Handles chkComments.AutoSizeChanged

    End Sub

    Private Sub chkComments_CheckedChanged(sender As Object, e As EventArgs) Handles chkComments.CheckedChanged

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub ChkNullKeys_CheckedChanged(sender As Object, e As EventArgs) Handles ChkNullKeys.CheckedChanged

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached elsewhere; it just re-evaluates the
    ''' Process button.
    ''' </summary>
    Private Sub ButtonAccept_Click(sender As Object, e As EventArgs)
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Reports the license outcome through the ByRef flag: any non-success return code, whatever
    ''' its value, gives False, and a success releases the license at once before returning True.
    ''' </summary>
    Private Sub CheckLicense(ByRef qOKL As Boolean)
        Dim thisExe As System.Reflection.Assembly
        thisExe = System.Reflection.Assembly.GetExecutingAssembly()

        Dim checkName As System.Reflection.AssemblyName = New System.Reflection.AssemblyName(thisExe.FullName)

        Dim cs As SYVOLIASecure = Nothing
        Dim rc As SYVOLIASecure.ReturnCode = SYVOLIASecure.ReturnCode.SYSTEMFAILURE

        ' Builds a "major.minor" version string with a two-digit minor part; for example, version
        ' 3.5 gives "3.05".
        Dim swVersion As String = String.Format("{0}.{1:00}",
                                                checkName.Version.Major,
                                                checkName.Version.Minor)

        cs = New SYVOLIASecure(SYVOLIASecure.PRODUCT_BUILDER, swVersion)

        'Use the GetMainLicense() method to get a license for using DataImporter
        rc = cs.GetMainLicense()
        If rc <> SYVOLIASecure.ReturnCode.SUCCESS Then
            'The product is not licensed
            If rc = SYVOLIASecure.ReturnCode.NOLICENSEDPRODUCTSATALL Then
                'The user does not have IMEX, GEM or STARS (so no point to even see the window)
            Else
            End If

            qOKL = False
        Else
            cs.ReleaseLicenses()  'release your reference
            qOKL = True
        End If
    End Sub

    Private Sub txtReport_TextChanged(sender As Object, e As EventArgs) Handles txtReport.TextChanged

    End Sub

    Private Sub picBoxPercent_Click(sender As Object, e As EventArgs) Handles picBoxPercent.Click

    End Sub

    ''' <summary>
    ''' Runs the sendback call on its own thread so form load does not wait on it.
    ''' </summary>
    Private Sub CollectPingInfo()
        Dim ThisThread As Threading.Thread = New Threading.Thread(Sub() CallPingback)
        ThisThread.Start()
    End Sub

    Private Sub CallPingback()
        sendback.PingHomeAsync()
    End Sub

End Class
