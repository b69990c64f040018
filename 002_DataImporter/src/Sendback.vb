' Copies the two files whose paths the link labels show into a staging folder, zips it, and posts
' the zip with identifying form fields to a server when the user confirms the dialog. The OK
' handler drives SendbackSYVOLIA, which stages and compresses the files, picks a reply address,
' and passes everything to HttpUploadFile for a hand-built multipart POST before removing the
' staging folder and the zip. The text box keeps the shared emailfrom value current for the upload
' to read, and qSendButton tells the closing handler whether the help message was already shown.
Imports System.Math
Imports System.Net
Imports System.IO.Stream
Imports System.IO
Imports System.Text
Imports System.DirectoryServices.AccountManagement
Imports System.IO.Compression


Public Class sendback
    ''' <summary>
    ''' False by default, so closing the form any other way than through the OK handler shows the
    ''' help message in FormClosing.
    ''' </summary>
    Dim qSendButton As Boolean = False
    Private _params As Dictionary(Of String, String)
    Private Sub sendback_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both links open these same paths with their associated programs when clicked.
        LinkLabel2.Text = Sendbackdbg
        LinkLabel3.Text = Sendbacktxt
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click



    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("www.vendor.example/policies-governance")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ok.Click

        Dim qok As Boolean
        ' The upload runs synchronously on the UI thread, so the dialog stays blocked until it
        ' finishes, and the message below appears whether or not it succeeded.
        SendbackSYVOLIA(qok)
        MsgBox("For further help about conversion, please contact conversion-support@vendor.example")
        ' Set before Me.Close() so the FormClosing handler sees it and does not show the help
        ' address a second time.
        qSendButton = True
        Me.Close()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Me.Close()

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Copied on every keystroke, so SendbackSYVOLIA reads whatever text is present when OK is
        ' pressed.
        emailfrom = TextBox1.Text
    End Sub

    Public Async Function PingHomeAsync() As Task(Of Boolean)
        Return Await PerformSendback()
    End Function

    Public Sub SendbackSYVOLIA(ByRef qok As Boolean)
        Dim params As New Collections.Specialized.NameValueCollection
        Dim url = ServerUrl("https://www.vendor.example/dataimporter.php")

        If ISDirExist(Sendbackfolder) = False Then
            My.Computer.FileSystem.CreateDirectory(Sendbackfolder)
        End If


        Dim dbgFileInfo = New IO.FileInfo(Sendbackdbg)
        Dim txtFileInfo = New IO.FileInfo(Sendbacktxt)
        ' Overwrite is True so a folder left over from an earlier run does not make the copy
        ' throw.
        dbgFileInfo.CopyTo(System.IO.Path.Combine(Sendbackfolder, dbgFileInfo.Name), True)
        txtFileInfo.CopyTo(System.IO.Path.Combine(Sendbackfolder, txtFileInfo.Name), True)
        ' The zip sits beside the staging folder rather than inside it, so it is never packed into
        ' itself.
        Dim zipFilename = Sendbackfolder + ".zip"
        ' ZipFile.CreateFromDirectory throws if the destination already exists, so any earlier zip
        ' is removed first.
        If System.IO.File.Exists(zipFilename) Then System.IO.File.Delete(zipFilename)
        System.IO.Compression.ZipFile.CreateFromDirectory(Sendbackfolder, zipFilename, CompressionLevel.Optimal, False)
        ' Hashed after compression, so the md5 field describes exactly the bytes uploaded.
        params.Add("md5", GetFileHash(zipFilename))
        params.Add("diguid", SendbackPing(0))
        params.Add("user", SendbackPing(1))
        params.Add("domain", SendbackPing(2))
        params.Add("AD_Email", SendbackPing(3))
        params.Add("appname", SendbackPing(4))
        params.Add("appversion", SendbackPing(5))

        ' A typed address is used only if it parses; an empty box or text such as "abc" falls back
        ' to the directory address, which may itself be empty.
        If emailfrom = "" Then
            params.Add("emailfrom", GetEmailAddress())
        Else
            If Not ValidateEmail(emailfrom) Then
                params.Add("emailfrom", GetEmailAddress())
            Else
                params.Add("emailfrom", emailfrom)
            End If
        End If


        If qSuccessful = True Then
            params.Add("success", "1")
        Else
            params.Add("success", "2")
        End If

        params.Add("state", "2")
        ' The result is not checked; the folder and zip are deleted whether the upload succeeded
        ' or failed, provided nothing above threw.
        Dim mystopvar = HttpUploadFile(url, zipFilename, "dirpt", "application/zip", params)
        DeleteDir(Sendbackfolder)
        System.IO.File.Delete(zipFilename)
    End Sub
    ''' <summary>
    ''' Each byte becomes two uppercase hex digits that are lowercased at the end: bytes 0x0A and
    ''' 0xFF give "0aff", and a 16-byte MD5 gives 32 characters.
    ''' </summary>
    Public Function PrintByteArray(array() As Byte)

        Dim hex_value As String = ""
        For i = 0 To array.Length - 1
            hex_value += array(i).ToString("X2")
        Next
        Return hex_value.ToLower
    End Function

    Public Function GetFileHash(ByVal path As String) As String

        Dim md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim stream As System.IO.FileStream = System.IO.File.OpenRead(path)
        stream.Position = 0
        Dim hash As Byte() = md5.ComputeHash(stream)
        Dim strhash = PrintByteArray(hash)
        stream.Close()
        Return strhash

    End Function
    Public Function HttpUploadFile(ByVal url As String, ByVal file As String, ByVal _
                                paramName As String, ByVal contentType As String, ByVal _
                                nvc As System.Collections.Specialized.NameValueCollection) As Boolean

        Dim retval As Boolean = False
        Dim NewLine As String = Environment.NewLine
        ' The boundary is the current tick count in hex, so it changes on each call.
        Dim boundary = DateTime.Now.Ticks.ToString("x")
        Dim boundaryBytes = System.Text.Encoding.ASCII.GetBytes(NewLine & "--" & boundary & NewLine)
        Dim request As System.Net.HttpWebRequest = WebRequest.Create(url)

        request.ContentType = "multipart/form-data; boundary=" & boundary
        request.Method = "POST"
        request.KeepAlive = True
        ' Authenticates as the current Windows user if the server asks for credentials.
        request.Credentials = System.Net.CredentialCache.DefaultCredentials

        ' Form fields and the file header are buffered first so their byte count is known before
        ' Content-Length must be set.
        Dim requestStream As New MemoryStream

        Dim formDataTemplate = "Content-Disposition: form-data; name=""{0}""{1}{1}{2}"
        For Each key As String In nvc.Keys
            requestStream.Write(boundaryBytes, 0, boundaryBytes.Length)
            Dim formItem = String.Format(formDataTemplate, key, NewLine, nvc(key))
            Dim formItemBytes = System.Text.Encoding.UTF8.GetBytes(formItem)
            requestStream.Write(formItemBytes, 0, formItemBytes.Length)
        Next key

        requestStream.Write(boundaryBytes, 0, boundaryBytes.Length)
        Dim fileInfo = My.Computer.FileSystem.GetFileInfo(file)

        Dim header As String = "Content-Disposition: form-data; name=""{1}""; filename=""{2}""{0}Content-Type: {3}{0}Content-Transfer-Encoding: binary{0}{0}"
        Dim fileName = fileInfo.Name
        Dim headerTemplate =
            String.Format(header, NewLine, paramName, fileName, contentType)
        Dim headerBytes = System.Text.Encoding.UTF8.GetBytes(headerTemplate)
        requestStream.Write(headerBytes, 0, headerBytes.Length)

        Dim trailer As Byte() = System.Text.Encoding.ASCII.GetBytes(NewLine & "--" & _
                             boundary & "--" & NewLine)
        ' Content-Length has to match the bytes written exactly: buffered prefix plus file size
        ' plus trailer. With a 15-character boundary and a two-character newline the trailer is 23
        ' bytes, so a 600-byte prefix and a 10,000-byte file give 10,623.
        Dim length As Long = requestStream.Length + (fileInfo.Length + trailer.Length)
        request.ContentLength = length
        Dim dataStream As Stream = Nothing
        Try
            dataStream = request.GetRequestStream()

            Dim tempBuffer() As Byte = requestStream.ToArray

            dataStream.Write(tempBuffer, 0, tempBuffer.Length)


            ' The file is streamed in chunks instead of being loaded whole.
            Using fileStream As New FileStream(file, FileMode.Open, FileAccess.Read)

                Dim buffer(4096) As Byte
                Dim bytesRead As Int32 = fileStream.Read(buffer, 0, buffer.Length)
                Do While (bytesRead > 0)
                    dataStream.Write(buffer, 0, bytesRead)
                    bytesRead = fileStream.Read(buffer, 0, buffer.Length)
                Loop

            End Using

            dataStream.Write(trailer, 0, trailer.Length)
            dataStream.Close()

        Catch ex As Exception
            ' Any failure while writing the body reports False instead of propagating.
            Return False
        Finally

            If Not dataStream Is Nothing Then DirectCast(dataStream, IDisposable).Dispose()

        End Try

        Dim response As WebResponse = Nothing

        Try
            ' HttpWebRequest throws for error status codes, so reaching the line after this means
            ' the server returned a success status; the body is never read.
            response = request.GetResponse()
            Dim responseStream As Stream =
                            response.GetResponseStream
            Dim responseReader As StreamReader =
                            New StreamReader(responseStream)

            responseReader.Close()
            response.Close()
            retval = True

        Catch exception As Exception
            If Not response Is Nothing Then
                response.Close()
                response = Nothing
            End If
            retval = False
        Finally
            request = Nothing
        End Try

        Return (retval)

    End Function

    ''' <summary>
    ''' Looks up the current user in the directory; any failure, such as a machine with no domain,
    ''' yields an empty string.
    ''' </summary>
    Private Function GetEmailAddress() As String
        Try
            Dim target = UserPrincipal.Current
            Return target.EmailAddress
        Catch exception As Exception
            Return ("")
        End Try
    End Function
    Public Function ISDirExist(strpath As String) As Boolean
        ' Splits on backslashes and rebuilds the path without empty segments and with a trailing
        ' backslash, so "C:\temp\\out" is checked as "C:\temp\out\".
        Dim pathArray = strpath.Split(New [Char]() {"\"c})
        strpath = String.Empty
        For i As Integer = 0 To pathArray.Length - 1
            If pathArray(i) <> "" Then
                strpath = strpath & pathArray(i) & "\"
            End If
        Next
        Return IO.Directory.Exists(strpath)
    End Function

    Public Shared Sub DeleteDir(ByVal aimpath As String)


        Try
            ' An empty path makes this index throw, which lands in the catch and is shown to the
            ' user.
            If aimpath(aimpath.Length - 1) <> System.IO.Path.DirectorySeparatorChar Then
                aimpath = aimpath & System.IO.Path.DirectorySeparatorChar
            End If
            If Not IO.Directory.Exists(aimpath) Then
                Exit Sub
            End If
            ' Recursive delete; any error is reported in a message box rather than passed to the
            ' caller.
            IO.Directory.Delete(aimpath, True)

        Catch ex As Exception
            MessageBox.Show(ex.ToString)

        End Try
    End Sub

    Public Function ValidateEmail(strCheck As String) As Boolean
        ' Validity rests only on whether the MailAddress constructor accepts the text; null, empty
        ' or malformed input throws and yields False.
        Try
            Dim myAddress As System.Net.Mail.MailAddress = New System.Net.Mail.MailAddress(strCheck)
        Catch ex As Exception
            Return False
        End Try
        Return True


    End Function

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        LinkLabel2.LinkVisited = True
        System.Diagnostics.Process.Start(Sendbackdbg)
    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        LinkLabel3.LinkVisited = True
        System.Diagnostics.Process.Start(Sendbacktxt)
    End Sub

    Private Sub sendback_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only the Send button uploads the report; dismissing the dialog sends nothing.
        If qSendButton = True Then Exit Sub
        MsgBox("For further help about conversion, please contact conversion-support@vendor.example")

    End Sub


End Class
