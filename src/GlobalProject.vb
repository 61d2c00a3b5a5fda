Imports System.Configuration
Imports System.Net
Imports Microsoft.Win32

Public Module GlobalProject

    Public Const APP_NAME_AUTO As String = "ECUS4NETUpdater"
    Public ReadOnly Reg_Key_LocalMachine As RegistryKey = Registry.LocalMachine
    ''' <summary>
    ''' Key under HKEY_LOCAL_MACHINE that the updater shares with the main program; the tests keep
    ''' LastUpdate and DateDownload here.
    ''' </summary>
    Public Const Reg_Key_ECUSVAR As String = "SOFTWARE\ECUS4NET"

    'Thư mục trên máy chủ cập nhật chứa tệp cập nhật và tệp ngày cập nhật (App.config)
    Public UpdateServer As String = ConfigurationManager.AppSettings("UpdateServer")

    Public isShow As Boolean
    Public isInternetError As Boolean

    Public Function RegReadRegistry(ByVal root As RegistryKey, ByVal subKey As String, ByVal name As String) As String
        Using key As RegistryKey = root.OpenSubKey(subKey)
            ' A missing key gives an empty string rather than Nothing, as a missing value does
            ' through the default passed to GetValue.
            If key Is Nothing Then Return ""
            Return CStr(key.GetValue(name, ""))
        End Using
    End Function

    Public Sub RegWriteRegistry(ByVal root As RegistryKey, ByVal subKey As String, ByVal name As String, ByVal value As String)
        Using key As RegistryKey = root.CreateSubKey(subKey)
            key.SetValue(name, value)
        End Using
    End Sub

    'Định dạng kiểu VB6: "dd/mm/yyyy", mm là tháng
    Public Function StringToDate(ByVal text As String, ByVal format As String) As Date
        ' Only the month code changes, so "dd/mm/yyyy" becomes "dd/MM/yyyy" and "10/12/2026"
        ' parses as 10 December 2026; with the invariant culture "/" matches a slash, and text
        ' that does not fit throws FormatException.
        Return Date.ParseExact(text, format.Replace("mm", "MM"), Globalization.CultureInfo.InvariantCulture)
    End Function

    'Ngày của bản cập nhật mới nhất trên máy chủ, "" khi không kết nối được
    Public Function GetLastUpdate() As String
        Try
            Using client As New WebClient
                Return client.DownloadString(UpdateServer & "LastUpdate.txt").Trim()
            End Using
        Catch ex As WebException
            ' Only web failures map to an empty string; other exceptions reach the caller.
            Return ""
        End Try
    End Function

    Public Function MsgBox(ByVal prompt As String, ByVal buttons As MsgBoxStyle, ByVal icon As MsgBoxStyle) As MsgBoxResult
        Return Interaction.MsgBox(prompt, buttons Or icon, Application.ProductName)
    End Function

    Public Sub checkFont()
        For Each family As FontFamily In FontFamily.Families
            ' The name must match exactly, and the first match ends the check without a message.
            If family.Name = "Microsoft Sans Serif" Then Exit Sub
        Next
        MsgBox("Máy tính chưa cài font Microsoft Sans Serif, chữ tiếng Việt có thể không hiển thị đúng.", vbOKOnly, vbExclamation)
    End Sub

End Module
