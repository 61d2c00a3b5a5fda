Imports System.IO
Imports System.Windows.Forms
Imports ECUS4NETUpdater
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'Serves a temporary folder through the update server's stand-in (stubs/update-server.sh)
Public Class UpdateServerFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets its own random temp folder, which the stub serves as the update server's
    ''' root.
    ''' </summary>
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' Field initializers run before the constructor body, so the stub is already starting on port
    ''' 8765 when polling begins.
    ''' </summary>
    Private ReadOnly server As Process = Process.Start("bash", String.Format("""{0}"" ""{1}"" 8765", RepoPath("stubs", "update-server.sh"), Folder))

    Public Sub New()
        ' Polls up to 100 times, 100 ms apart (about ten seconds), until the port accepts a
        ' connection; if it never does, the loop just ends and the failure shows up in the tests.
        For i As Integer = 1 To 100
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", 8765)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Shared Function RepoPath(ParamArray parts As String()) As String
        ' Goes four levels above the output folder, so from ".../tests/bin/Debug/net48/" the call
        ' RepoPath("stubs", "update-server.sh") gives ".../stubs/update-server.sh".
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../..", Path.Combine(parts)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The stub is stopped before the folder it serves is deleted.
        server.Kill()
        Directory.Delete(Folder, True)
    End Sub
End Class

Public Class UpdateTests
    Implements IClassFixture(Of UpdateServerFixture), IDisposable

    Private ReadOnly server As UpdateServerFixture
    Private ReadOnly main As New frmMain
    Private ReadOnly downloaded As String = Path.Combine(Application.StartupPath, "ECUS4NETUpdateAuto.exe")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with a new frmMain, the
    ''' global UpdateServer pointed at the stub, and no downloaded file.
    ''' </summary>
    Public Sub New(ByVal server As UpdateServerFixture)
        Me.server = server
        UpdateServer = "http://127.0.0.1:8765/"
        File.Delete(downloaded)
    End Sub

    'Main program's LastUpdate, no DateDownload yet; the server's date and its update file's version
    Private Function Check(ByVal lastUpdate As String, ByVal serverDate As String, ByVal serverVersion As String) As Boolean
        RegWriteRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "LastUpdate", lastUpdate)
        ' Cleared so that a date left by an earlier test cannot hold back this check.
        RegWriteRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload", "")
        File.WriteAllText(Path.Combine(server.Folder, "LastUpdate.txt"), serverDate)
        ' The update file's text begins with its version before "|", and
        ' NewerUpdateIsDownloadedOnce reads it back that way.
        File.WriteAllText(Path.Combine(server.Folder, "ECUS4NETUpdateAuto.EXE"), serverVersion & "|update")
        Return main.checkUpdateProduct()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        'Mono finalizes a tray icon that is disposed while shown, and stalls at exit
        main.NotifyIcon1.Visible = False
        main.Dispose()
    End Sub

    <Fact>
    Public Sub NewerUpdateIsDownloadedOnce()
        'the version is compared as text with Application.ProductVersion, the test runner's here
        Assert.True(Check("01/12/2026", "10/12/2026", "9.9.9.9"))
        Assert.StartsWith("9.9.9.9|", File.ReadAllText(downloaded))
        ' A download records the server's date as DateDownload.
        Assert.Equal("10/12/2026", RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload"))

        File.Delete(downloaded)
        ' With DateDownload now equal to the server's date, a second check returns False and
        ' fetches nothing.
        Assert.False(main.checkUpdateProduct())
        Assert.False(File.Exists(downloaded))

        'the shipped setting fetches the update over HTTPS
        Dim shipped As Configuration.Configuration = Configuration.ConfigurationManager.OpenExeConfiguration(Path.Combine(Application.StartupPath, "ECUS4NETUpdater.exe"))
        Assert.StartsWith("https://", shipped.AppSettings.Settings("UpdateServer").Value)
    End Sub

    <Fact>
    Public Sub NothingIsDownloadedWhenNotNewer()
        ' Equal dates are not newer, so nothing is fetched whatever the version.
        Assert.False(Check("10/12/2026", "10/12/2026", "9.9.9.9"))
        Assert.False(File.Exists(downloaded))

        'a newer date whose update file is not of a greater version
        Check("01/12/2026", "10/12/2026", "0.0.0.1")
        Assert.False(File.Exists(downloaded))
        ' A refused download leaves DateDownload empty.
        Assert.Equal("", RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload"))
    End Sub

    <Fact>
    Public Sub UnreachableServerIsAnInternetError()
        ' Port 1 on the loopback address is expected to refuse the connection.
        UpdateServer = "http://127.0.0.1:1/"
        Assert.False(Check("01/12/2026", "10/12/2026", "9.9.9.9"))
        Assert.True(isInternetError)
        Assert.False(File.Exists(downloaded))
    End Sub

    <Fact>
    Public Sub DatesAreReadDayMonthYear()
        Assert.Equal(New Date(2026, 12, 10), StringToDate("10/12/2026", "dd/mm/yyyy"))
        ' A date written with the .NET month code "MM" round-trips through the VB6-style "mm"
        ' format.
        Assert.Equal(New Date(2026, 12, 10), StringToDate(Format(New Date(2026, 12, 10), "dd/MM/yyyy"), "dd/mm/yyyy"))
        ' Text that does not match surfaces as FormatException from ParseExact.
        Assert.Throws(Of FormatException)(Function() StringToDate("not a date", "dd/mm/yyyy"))
    End Sub

End Class
