Imports System.Diagnostics
Imports System.IO
Imports System.IO.Compression
Imports Xunit

''' <summary>
''' Starts the stand-in send-back server (stubs/sendback-server) on 127.0.0.1 and points the
''' program's URLs at it through DATAIMPORTER_SERVER.
''' </summary>
Public Class SendbackServer
    Implements IDisposable
    Public ReadOnly Store As String = Path.Combine(Path.GetTempPath(), "di-store-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process

    Public Sub New()
        ' The upload leaves its response open, as one upload per run may; several here would
        ' wait on the two connections a host gets by default.
        Net.ServicePointManager.DefaultConnectionLimit = 64
        Dim script As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/sendback-server/server.py"))
        Server = Process.Start(New ProcessStartInfo("python3", """" & script & """ """ & Store & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Environment.SetEnvironmentVariable("DATAIMPORTER_SERVER", "http://127.0.0.1:" & Server.StandardOutput.ReadLine())
    End Sub

    ''' <summary>The fields of the last request of that kind ("upload" or "form") the server kept.</summary>
    Public Function Last(kind As String) As Dictionary(Of String, Object)
        Dim serializer As New Web.Script.Serialization.JavaScriptSerializer()
        For Each f As String In Directory.GetFiles(Store, "*.json").OrderByDescending(Function(x) x)
            Dim record = serializer.Deserialize(Of Dictionary(Of String, Object))(File.ReadAllText(f))
            If CStr(record("kind")) = kind Then Return record
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Environment.SetEnvironmentVariable("DATAIMPORTER_SERVER", Nothing)
    End Sub
End Class

Public Class SendbackTests
    Implements IClassFixture(Of SendbackServer)
    Private ReadOnly Server As SendbackServer

    Public Sub New(server As SendbackServer)
        Me.Server = server
    End Sub

    ''' <summary>
    ''' The start-up ping posts its fields as a form. Forms install a synchronization context, so
    ''' the awaited calls run on a pool thread, as the program runs them on a thread of their own.
    ''' </summary>
    <Fact>
    Public Sub PingPostsItsFields()
        Using form As New sendback()
            Assert.True(Task.Run(Function() form.PingHomeAsync()).Result)
        End Using
        Dim fields = CType(Server.Last("form")("fields"), Dictionary(Of String, Object))
        Assert.Equal(Environment.UserName, fields("user"))
        Assert.Equal("DataImporter", fields("appname"))
        Assert.Equal("1.0", fields("appversion"))
        Assert.Equal("", fields("AD_Email"))
        Assert.Equal(SendbackPing(0), fields("guid"))
    End Sub

    ''' <summary>
    ''' After a translation and its list, the upload reaches the server with the zip of the .dbg
    ''' and .txt (MD5 matching) and the fields the ping filled; an empty address falls back to the
    ''' directory's, which is none here.
    ''' </summary>
    <Fact>
    Public Sub UploadSendsZipAndPingFields()
        Dim fields = Upload("")
        Dim record = Server.Last("upload")
        Assert.True(CBool(record("md5_ok")))
        Using zip As ZipArchive = ZipFile.OpenRead(CStr(record("file")))
            Assert.Equal({"CASE_imex.dbg", "CASE_imex.txt"}, zip.Entries.Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray())
        End Using
        Assert.Equal(Environment.UserName, fields("user"))
        Assert.Equal(Environment.UserDomainName, fields("domain"))
        Assert.Equal("DataImporter", fields("appname"))
        Assert.Equal("1.0", fields("appversion"))
        Assert.Equal(SendbackPing(0), fields("diguid"))
        Assert.Equal("", fields("emailfrom"))
    End Sub

    ''' <summary>An invalid address falls back to the directory's (none here); a valid one is sent.</summary>
    <Fact>
    Public Sub InvalidEmailFallsBack()
        Assert.Equal("", Upload("not an address")("emailfrom"))
        Assert.Equal("someone@mail.example", Upload("someone@mail.example")("emailfrom"))
    End Sub

    Private Function Upload(address As String) As Dictionary(Of String, Object)
        Dim dir As String = Path.Combine(Path.GetTempPath(), "di-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.Copy(DeckPath("BASIC.DATA"), Path.Combine(dir, "CASE.DATA"))
        Dim zOut As String = TranslateFile(Path.Combine(dir, "CASE.DATA"), Path.Combine(dir, "CASE_imex.dat"))
        qSendback_G = False
        Using list As New frmUnTrans()
            list.MakeList(zOut)
        End Using
        Using form As New sendback()
            Task.Run(Function() form.PingHomeAsync()).Wait()
            emailfrom = address
            form.SendbackSYVOLIA(False)
        End Using
        Return CType(Server.Last("upload")("fields"), Dictionary(Of String, Object))
    End Function
End Class
