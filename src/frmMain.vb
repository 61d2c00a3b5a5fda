Imports ECUS4NETUpdater.frmErrHandle
Imports System.Net

Partial Public Class frmMain

    ''' <summary>
    ''' Tick counter that spaces out update checks; it starts at 0, so the first tick runs a check.
    ''' </summary>
    Private CountToCheck As Long
    Private isDownloading As Boolean
    Private CurrentProduct As String
    Private currentDate As Date = Nothing
    ''' <summary>
    ''' Remote update date from the last GetLastUpdate result; CopyURLToFile writes it into
    ''' DateDownload, so checkUpdateProduct must set it before that call.
    ''' </summary>
    Private newDate As Date = Nothing
    ''' <summary>
    ''' Date of the last downloaded update, read from the registry on every check.
    ''' </summary>
    Private DateDownload As Date = Nothing

    Private Sub TimeShow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeShow.Tick

        ' Count 0 on the first tick passes and resets to 1; later ticks raise it to 10, and the
        ' eleventh tick passes again, so checks run at ticks 1, 11, 21 and so on.
        If CountToCheck Mod 10 = 0 Then
            CountToCheck = 1
        Else
            CountToCheck += 1
            Exit Sub
        End If

        ' No new check starts while a download is marked as running.
        If isDownloading = True Then Exit Sub
        If isShow = True Then
            Me.checkUpdateProduct()
        End If
    End Sub

    Public Function checkUpdateProduct() As Boolean

        Try

            CurrentProduct = RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "LastUpdate")

            currentDate = StringToDate(CurrentProduct, "dd/mm/yyyy")

            Dim DateDw As String = RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload")

            ' An empty DateDownload value means no update has been downloaded yet, so the
            ' installed date is used in its place.
            If DateDw = "" Then
                DateDownload = currentDate
            Else
                DateDownload = StringToDate(DateDw, "dd/mm/yyyy")
            End If

            Dim strText As String = "Đã có phiên bản cập nhật mới nhất của ECUS4NET ngày " + CurrentProduct + ", bạn hãy click chuột vào đây để lấy bản cập nhật mới nhất về"

            Dim hasNewVersion As Boolean

            strText = GetLastUpdate()

            ' An empty remote date is treated as a connection failure. A download happens only
            ' when the remote date is newer than both dates: installed 01/03, downloaded 01/03,
            ' remote 05/03 downloads once, then DateDownload becomes 05/03 and later checks skip
            ' it.
            If strText <> "" Then
                newDate = StringToDate(strText, "dd/mm/yyyy")
                If newDate > currentDate Then
                    If DateDownload < newDate Then
                        strText = "Phiên bản ECUS4NET của bạn cập nhật ngày " + CurrentProduct + vbCrLf + " Đã có phiên bản cập nhật mới nhất của ECUS4NET  ngày " + strText + ", bạn hãy click chuột vào đây để lấy bản mới nhất về"
                        hasNewVersion = True
                    End If
                Else
                    hasNewVersion = False
                End If
                isInternetError = False
            Else
                isInternetError = True
            End If

            ' The flag is held around the download step; TimeShow_Tick skips while it is True.
            isDownloading = True

            If hasNewVersion Then
                Me.Text = "Auto Updater ECUS4NET (Downloading...)"
                CopyURLToFile(UpdateServer & "ECUS4NETUpdateAuto.EXE")
                Me.Text = "Auto Updater ECUS4NET"
            End If

            isDownloading = False

            Return hasNewVersion

        Catch ex As Exception
            Try
                ErrHandle(ex, "checkUpdateProduct")
            Catch ex1 As Exception
            End Try
        End Try

    End Function

    Public Function CopyURLToFile(ByVal RemoteUri As String) As Boolean

        Dim retVal As Boolean = False
        Try
            Using request As New WebClient
                Dim strResult As String
                ' The remote file is first read whole as text, then fetched again as a file if its
                ' version field is newer.
                Using response As New IO.StreamReader(request.OpenRead(RemoteUri))
                    strResult = response.ReadToEnd
                End Using

                If strResult <> "" Then
                    Dim strRes() As String = Split(strResult, "|")

                    ' The first |-separated field is compared with the running product version as
                    ' strings; only a greater value leads to the download.
                    If strRes(0) > Application.ProductVersion Then
                        ' The old copy is deleted first so DownloadFile writes a fresh file.
                        If FileIO.FileSystem.FileExists(Application.StartupPath & "\ECUS4NETUpdateAuto.exe") Then
                            Kill(Application.StartupPath & "\ECUS4NETUpdateAuto.exe")
                        End If
                        request.DownloadFile(RemoteUri, Application.StartupPath & "\ECUS4NETUpdateAuto.exe")
                        ' Records the remote date set by checkUpdateProduct, not today's date, so
                        ' the same update is not fetched again.
                        Dim strCurrDate As String = Format(newDate, "dd/MM/yyyy")

                        RegWriteRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload", strCurrDate)
                        retVal = True
                    End If
                End If
            End Using
        Catch ex As Exception
            Try
                ErrHandle(ex, "CopyURLFile")
            Catch ex1 As Exception
            End Try
            ' Any failure is reported through ErrHandle and gives False.
            Return False
        End Try

        Return retVal

    End Function

    Private Function IsCheckProcess(ByVal namePro As String) As Boolean
        Dim retVal As Boolean = False
        Try
            Dim MyProc() As Process = Process.GetProcessesByName(namePro)
            If MyProc Is Nothing = False Then
                ' More than one process with the given name gives True; a lookup error gives
                ' False.
                If MyProc.Length > 1 Then
                    retVal = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return retVal

    End Function

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        checkFont()
        ' The form starts hidden while the timer keeps running.
        Visible = False

    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Minimizing hides the form and shows the tray icon instead.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.NotifyIcon1.Visible = True
            Me.Visible = False
        End If
    End Sub

    Private Sub mnuThoat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuThoat.Click

        ' Closing needs a Yes answer to the confirmation prompt.
        If GlobalProject.MsgBox("Bạn có chắc chắn thoát khỏi chương trình không?", vbYesNo, 0) = vbYes Then
            Me.Close()
        End If
    End Sub

    Private Sub ThôngTinSảnPhẩmToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThôngTinSảnPhẩmToolStripMenuItem.Click
        frmThongTinSP.ShowDialog()
        ' The default instance is disposed after the modal dialog, so the next open builds a new
        ' one.
        frmThongTinSP.Dispose()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        ' Add any initialization after the InitializeComponent() call.
        If IsCheckProcess(APP_NAME_AUTO) Then
            End
        End If
        ' The process check above runs before InitializeComponent, so a duplicate process ends the
        ' program before any control is built.
        Me.InitializeComponent()

        ' 60000 ms gives one tick per minute, with a check on every tenth tick.
        TimeShow.Interval = 60000

        ' Ticks run checks only while isShow is True.
        isShow = True
        TimeShow.Start()

    End Sub



End Class
