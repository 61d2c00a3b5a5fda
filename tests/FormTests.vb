Imports System.Windows.Forms
Imports ECUS4NETUpdater
Imports Xunit

Public Class FormTests

    <Fact>
    Public Sub SecondCopyEndsAtOnce()
        ' RepoPath resolves from the test output folder, so the updater must already be built in
        ' Debug for net48.
        Dim folder As String = UpdateServerFixture.RepoPath("src", "bin", "Debug", "net48")
        Dim start As New ProcessStartInfo(IO.Path.Combine(folder, "ECUS4NETUpdater"), "ECUS4NETUpdater.exe") With {.WorkingDirectory = folder}
        Dim first As Process = Process.Start(start)
        ' The pause lets the first copy get running before the second one starts.
        Threading.Thread.Sleep(3000)
        Dim second As Process = Process.Start(start)
        Try
            ' The second copy must exit within ten seconds while the first keeps running.
            Assert.True(second.WaitForExit(10000))
            Assert.False(first.HasExited)
        Finally
            ' Any copy still alive is killed so no updater outlives the test, whether it passed or
            ' failed.
            For Each copy As Process In {first, second}
                If Not copy.HasExited Then copy.Kill()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ErrorDialogShowsMessageAndStackTrace()
        Dim failure As Exception = Nothing
        Try
            ' ParseExact rejects this text with FormatException, which gives a real exception with
            ' a stack trace for the dialog.
            StringToDate("not a date", "dd/mm/yyyy")
        Catch ex As Exception
            failure = ex
        End Try
        Using frm As New frmErrHandle With {.ex = failure}
            frm.Show()
            Assert.Contains(failure.Message, frm.txtErrorDescription.Text)
            Assert.Contains(failure.StackTrace, frm.txtErrorDescription.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ProductDialogShowsVersion()
        Using frm As New frmThongTinSP
            frm.Show()
            Assert.Contains(Application.ProductVersion, frm.lblPhienBan.Text)
        End Using
    End Sub

End Class
