' Shows the keywords a conversion left untranslated and writes them, with any model information
' and processed keywords, to a text report. It can then pack that report with two other files into
' a zip and post it to a server. On load, MakeList builds the shared zList array from global
' tables. In silent mode it writes the file at once; otherwise it fills the list box, and the file
' is written when the form closes. WriteFile also stores the report path and a derived folder in
' globals, which SendbackSYVOLIA reads to gather, zip, hash and upload the files through
' HttpUploadFile.
Imports System.IO
Friend Class frmUnTrans
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Report lines in output order: column heading, rule, one row per untranslated keyword, then
    ''' optional model-info and processed-keyword blocks. MakeList fills it and WriteFile reads it.
    ''' </summary>
    Private zList() As String

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click

        Dim zFile As String

        zFile = ""
        zFile = txtFile.Text
        ' zFile is passed in holding the current path, and the text box changes only when zFile
        ' comes back non-empty.
        GetSaveFileName("Choose File to Save", "(*.txt)|*.txt", "*.txt", zFile)
        If Not String.IsNullOrEmpty(zFile) Then
            txtFile.Text = zFile
        End If

    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click

        ' The closed handler writes the list.
        Me.Close()

    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' The extra parentheses pass a copy, so WriteFile cannot write back into the text box.
        WriteFile((txtFile.Text))

    End Sub

    Public Sub WriteFile(ByRef zFile As String)

        Dim iFile As Short, i As Integer
        Dim qOpen As Boolean

        OpenOutputFile(zFile, iFile, qOpen)

        Sendbacktxt = zFile
        ' Every ".txt" in the path becomes "_SYVOLIA", so C:\out\deck.txt names the folder
        ' C:\out\deck_SYVOLIA that SendbackSYVOLIA fills and zips.
        Sendbackfolder = zFile.Replace(".txt", "_SYVOLIA")

        ' The count is the number of entries MakeList gave zList, its upper bound plus one.
        If nModelInfo_G > 0 Then
            For i = 1 To UBound(zList) + 1
                PrintLine(iFile, zList(i - 1))
            Next i
        Else
            ' Without model info, only the heading, rule and keyword rows are written, so n
            ' keywords give n + 2 lines and any processed-keyword block MakeList added is left
            ' out.
            For i = 1 To nUnTransKeyWords_G + 2
                PrintLine(iFile, zList(i - 1))
            Next i
        End If

        CloseOutputFile(iFile, qOpen)
        ' The modal form is shown only after the output file has been closed, so the report on
        ' disk is complete by then.
        If qSendback_G Then
            ShowModalForm(sendback)
        End If

    End Sub

    ''' <summary>
    ''' Copies the three files named by Sendbackdbg, Sendbackkey and Sendbacktxt into
    ''' Sendbackfolder, zips that folder, and posts the zip with its MD5 and identifying fields.
    ''' WriteFile must have set Sendbacktxt and Sendbackfolder first.
    ''' </summary>
    Public Sub SendbackSYVOLIA(ByRef qok As Boolean)
        Dim sFile1 As IO.FileInfo
        Dim sFile2 As IO.FileInfo
        Dim sFile3 As IO.FileInfo

        Dim neID As System.Guid = System.Guid.NewGuid()
        Dim nvc As System.Collections.Specialized.NameValueCollection = New System.Collections.Specialized.NameValueCollection()
        Dim qUploaded As Boolean

        Dim zURL As String = sendback.ServerUrl("https://www.uploads.example/dataimporter.php")

        If Not ISDirExist(Sendbackfolder) Then
            My.Computer.FileSystem.CreateDirectory(Sendbackfolder)
        End If
        sFile1 = New IO.FileInfo(Sendbackdbg)
        sFile2 = New IO.FileInfo(Sendbackkey)
        sFile3 = New IO.FileInfo(Sendbacktxt)

        ' Passing True overwrites copies left in the folder by an earlier run.
        sFile1.CopyTo(Path.Combine(Sendbackfolder, sFile1.Name), True)
        sFile2.CopyTo(Path.Combine(Sendbackfolder, sFile2.Name), True)
        sFile3.CopyTo(Path.Combine(Sendbackfolder, sFile3.Name), True)

        ' C:\out\deck_SYVOLIA gives C:\out\deck_SYVOLIA.zip, with the copied files at the
        ' archive root.
        Dim zipsendFile As String = Sendbackfolder & ".zip"
        ' CreateFromDirectory throws if the zip already exists, so one left by a failed upload is
        ' deleted first.
        If IO.File.Exists(zipsendFile) Then IO.File.Delete(zipsendFile)
        IO.Compression.ZipFile.CreateFromDirectory(Sendbackfolder, zipsendFile, IO.Compression.CompressionLevel.Optimal, False)
        ' The hash covers the finished zip, so it must come after CreateFromDirectory; each call
        ' also tags its upload with a fresh GUID.
        nvc.Add("md5", GetFileHash(zipsendFile))
        nvc.Add("appname", "DataImporter")
        nvc.Add("appversion", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
        nvc.Add("diguid", neID.ToString)
        nvc.Add("emailfrom", "sender@mail.example")

        ' Only a successful upload removes the folder and zip; on failure both stay on disk.
        qUploaded = HttpUploadFile(zURL, zipsendFile, "dirpt", "application/zip", nvc)
        'upload to server
        If qUploaded Then
            DeleteDir(Sendbackfolder)
            IO.File.Delete(zipsendFile)
        End If
    End Sub

    ''' <summary>
    ''' Each byte becomes two hex digits and the result is lowercased, so bytes 171 and 5 give
    ''' "ab05" and a 16-byte MD5 digest gives 32 characters.
    ''' </summary>
    Public Function PrintByteArray(array As Byte()) As Object
        Dim tmp As String = ""
        For i As Integer = 0 To array.Length - 1
            tmp += array(i).ToString("X2")
        Next

        Return tmp.ToLower()
    End Function

    ''' <summary>
    ''' Reads the file from position 0 and returns its MD5 digest as lowercase hex through
    ''' PrintByteArray.
    ''' </summary>
    Function GetFileHash(path As String) As String

        Dim md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim stream As System.IO.FileStream = System.IO.File.OpenRead(path)
        stream.Position = 0

        Dim bytes As Byte() = md5.ComputeHash(stream)

        Dim st = PrintByteArray(bytes)

        stream.Close()
        Return st

    End Function
    ''' <summary>
    ''' Sends one multipart/form-data POST: each nvc pair as a text part, then the file as a binary
    ''' part under paramName. It returns True only when GetResponse returns without an exception,
    ''' and HttpWebRequest raises on error status codes, so those count as failure.
    ''' </summary>
    Function HttpUploadFile(ByVal url As String, ByVal file As String, ByVal paramName As String, ByVal contentType As String, ByVal nvc As System.Collections.Specialized.NameValueCollection) As Boolean
        Dim qok As Boolean = False
        Dim lineBreak As String = System.Environment.NewLine
        ' The boundary is the current tick count in hex, so it changes from call to call.
        Dim boundary As String = System.DateTime.Now.Ticks.ToString("x")
        ' Each part opens with newline, two dashes, boundary and newline; the leading newline ends
        ' the previous part's content.
        Dim boundaryBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(lineBreak & "--" & boundary & lineBreak)
        Dim wr As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)

        wr.ContentType = "multipart/form-data; boundary=" & boundary
        wr.Method = "POST"
        wr.KeepAlive = True
        wr.Credentials = System.Net.CredentialCache.DefaultCredentials
        Dim ms As New System.IO.MemoryStream()

        Dim formDataTemplate As String = "Content-Disposition: form-data; name=""{0}""{1}{1}{2}"
        For Each key As String In nvc.Keys
            ms.Write(boundaryBytes, 0, boundaryBytes.Length)
            Dim formitem As String = String.Format(formDataTemplate, key, lineBreak, nvc(key))
            Dim formitembytes As Byte() = System.Text.Encoding.UTF8.GetBytes(formitem)
            ms.Write(formitembytes, 0, formitembytes.Length)
        Next key

        ms.Write(boundaryBytes, 0, boundaryBytes.Length)

        Dim finfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(file)
        Dim filename As String = finfo.Name
        Dim headerTemplate As String = "Content-Disposition: form-data; name=""{1}""; filename=""{2}""{0}Content-Type: {3}{0}Content-Transfer-Encoding: binary{0}{0}"

        Dim header As String = String.Format(headerTemplate, lineBreak, paramName, filename, contentType)
        Dim headerbytes As Byte() = System.Text.Encoding.UTF8.GetBytes(header)
        ms.Write(headerbytes, 0, headerbytes.Length)

        ' The closing delimiter is the boundary followed by two dashes.
        Dim trailer As Byte() = System.Text.Encoding.ASCII.GetBytes(lineBreak & "--" & boundary & "--" & lineBreak)
        ' Content-Length must be set before the request stream opens, so it is summed from the
        ' buffered prefix, the file size on disk and the trailer instead of loading the file into
        ' memory.
        Dim contentLen As Long = ms.Length

        contentLen += (finfo.Length + trailer.Length)
        wr.ContentLength = contentLen
        Using rs As System.IO.Stream = wr.GetRequestStream()
            Dim bytes As Byte() = ms.ToArray()
            rs.Write(bytes, 0, bytes.Length)
            Using fStream As System.IO.FileStream = New System.IO.FileStream(file, System.IO.FileMode.Open, IO.FileAccess.Read)

                ' Write the file data directly to the Stream, rather than serializing it to a string.
                Dim buffer(4096) As Byte
                ' A VB array bound is the last index, so the buffer holds 4097 bytes; the loop
                ' copies until Read returns 0.
                Dim bytesRead As Integer = fStream.Read(buffer, 0, buffer.Length)
                Do While (bytesRead > 0)
                    rs.Write(buffer, 0, bytesRead)
                    bytesRead = fStream.Read(buffer, 0, buffer.Length)
                Loop


            End Using

            rs.Write(trailer, 0, trailer.Length)
            rs.Close()
        End Using
        Dim wresp As System.Net.WebResponse = Nothing
        Try
            wresp = wr.GetResponse()
            Dim stream2 As System.IO.Stream = wresp.GetResponseStream()
            Dim reader2 As System.IO.StreamReader = New System.IO.StreamReader(stream2)
            ' Success is set as soon as GetResponse returns.
            qok = True

        Catch ex As Exception

            If wresp IsNot Nothing Then
                wresp.Close()
                wresp = Nothing
            End If
            qok = False
        Finally
            wr = Nothing
        End Try
        Return qok
    End Function
    Function ISDirExist(strpath As String) As Boolean

        Dim truepath() As String = strpath.Split("\")
        strpath = String.Empty
        For num As Integer = 0 To truepath.Length - 1
            If truepath(num) <> "" Then
                strpath += truepath(num)
            End If
        Next
        Return System.IO.Directory.Exists(strpath)
    End Function
    ''' <summary>
    ''' Deletes the folder and everything in it, and does nothing when it does not exist. Any error,
    ''' including an empty path failing the last-character check, is shown in a message box instead
    ''' of being thrown.
    ''' </summary>
    Public Shared Sub DeleteDir(ByVal aimpath As String)
        Try
            If (aimpath(aimpath.Length - 1) <> System.IO.Path.DirectorySeparatorChar) Then
                aimpath += System.IO.Path.DirectorySeparatorChar
            End If
            If (System.IO.Directory.Exists(aimpath) = False) Then
                Return
            End If
            System.IO.Directory.Delete(aimpath, True)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub frmUnTrans_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' The report path comes from the output file name on frmECL, so that text must be set
        ' before this form loads.
        MakeList(frmECL.txtFileOut.Text)

    End Sub
    Public Sub MakeList(ByRef zFileOut As String)

        Dim d, lenMaxKey As Integer
        Dim zKey, zSectionECL, zSectionIMEX As String
        zKey = ""
        zSectionECL = ""
        zSectionIMEX = ""
        Dim zLine As String

        ' The extension after the last dot, in any case, becomes "txt", as the .dbg name is made.
        If qSilent_G Then
            ' Substring keeps everything up to and including the last dot, so "C:\out\deck.DATA"
            ' gives "C:\out\deck.txt"; with no dot, InStrRev returns 0 and the name is just "txt".
            zFileOut = zFileOut.Substring(0, InStrRev(zFileOut, ".")) & "txt"
        Else
            txtFile.Text = zFileOut.Substring(0, InStrRev(zFileOut, ".")) & "txt"
        End If
        lenMaxKey = 0

        For i As Integer = 1 To nUnTransKeyWords_G
            If String.IsNullOrEmpty(zUnTransKeyWords_AG(0, i - 1)) Then
                d = 0
            Else
                d = zUnTransKeyWords_AG(0, i - 1).Length
            End If
            ' The width becomes the longest key plus one: lengths 5 then 7 give 6 then 8, and a
            ' later key exactly as long as the current width leaves it unchanged.
            If d > lenMaxKey Then lenMaxKey = d + 1
        Next i
        ' The minimum of 8 matches the length of the " Keyword" heading, so the heading's padding
        ' count is at least 3.
        If lenMaxKey < 8 Then lenMaxKey = 8

        zKey = " Keyword"
        zSectionECL = " Eclipse Section"
        zSectionIMEX = " Null/Unknown"
        Dim lenzSectionECL As Integer = zSectionECL.Length
        Dim lenzSectionIMEX As Integer = zSectionIMEX.Length
        ' The key column pads to lenMaxKey + 3 characters, which is 11 at the minimum width.
        zLine = zKey & New String(" ", lenMaxKey + 3 - zKey.Length)
        ' The section column pads to 19, the heading length plus three; a row section longer than
        ' 19 would give New String a negative count, which throws.
        zLine = zLine & zSectionECL & New String(" ", lenzSectionECL + 3 - zSectionECL.Length)
        zLine = zLine & zSectionIMEX

        ' A bound of n + 1 gives n + 2 slots: heading at 0, rule at 1 and keyword i at i + 1.
        ReDim zList(nUnTransKeyWords_G + 1)
        zList(0) = zLine

        ' The heading is 16 long, so the rule is lenMaxKey + 39 dashes.
        zList(1) = New String("-", lenMaxKey + lenzSectionECL + 23)

        For i As Integer = 1 To nUnTransKeyWords_G
            zKey = zUnTransKeyWords_AG(0, i - 1)
            zSectionECL = zUnTransKeyWords_AG(1, i - 1)
            zSectionIMEX = zUnTransKeyWords_AG(2, i - 1)
            zLine = " " & zKey & New String(" ", lenMaxKey + 3 - zKey.Length)
            zLine = zLine & zSectionECL & New String(" ", lenzSectionECL + 3 - zSectionECL.Length)
            zLine = zLine & zSectionIMEX
            zList(i + 1) = zLine
        Next i

        If nModelInfo_G > 0 Then

            ' Preserve keeps the rows already built: with n = 3 and m = 2, the separators go at 5
            ' and 6 and the model lines at 7 and 8.
            ReDim Preserve zList(nUnTransKeyWords_G + nModelInfo_G + 3)
            zList(nUnTransKeyWords_G + 2) = "-----------------------------------------------"
            zList(nUnTransKeyWords_G + 3) = "-----------------------------------------------"
            For i As Integer = 1 To nModelInfo_G
                zList(i + nUnTransKeyWords_G + 3) = zModelInfo(i - 1)
            Next i
        End If

        If Number_KeyWords_G > 0 Then
            ' The three marker lines sit at n + m + 4 to n + m + 6 and the keywords start at n + m
            ' + 7; with n = 3, m = 2 and K = 4, the last index is 15.
            ReDim Preserve zList(nUnTransKeyWords_G + nModelInfo_G + Number_KeyWords_G + 6)
            zList(nUnTransKeyWords_G + nModelInfo_G + 4) = "-----------------------------------------------"
            zList(nUnTransKeyWords_G + nModelInfo_G + 5) = "-----------------------------------------------"
            zList(nUnTransKeyWords_G + nModelInfo_G + 6) = "-------------PROCESSED KEYWORDS----------------"
            For i As Integer = 1 To Number_KeyWords_G
                zList(i + nUnTransKeyWords_G + nModelInfo_G + 6) = zKeyWords_AG(i - 1)
            Next i
        End If

        If qSilent_G Then
            ' Silent mode writes straight to the derived .txt name and never fills the list box.
            WriteFile(zFileOut)
        Else
            Dim n As Integer
            ' The list box shows at most 32768 lines; without model info, it shows the same n + 2
            ' lines WriteFile writes.
            If UBound(zList) > 32768 Then
                n = 32768
            Else
                If nModelInfo_G > 0 Then
                    n = UBound(zList) + 1
                Else
                    n = nUnTransKeyWords_G + 2
                End If
            End If
            For i As Integer = 1 To n
                lstUnTrans.Items.Add(zList(i - 1))
            Next i
        End If
    End Sub

    Private Sub lstUnTrans_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstUnTrans.SelectedIndexChanged

    End Sub

    Private Sub frmUnTrans_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closing the form by any route, cmdExit included, writes the list to the path in the text
        ' box.
        WriteFile((txtFile.Text))
    End Sub
End Class
