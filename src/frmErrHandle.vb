''' <summary>
''' Shows an exception in a modal dialog. ErrHandle creates the form, sets the public ex field and
''' appends the caller's name to the title before ShowDialog. Load then fills the text box with the
''' message, a separator and the stack trace, and Using disposes the form once it closes.
''' </summary>
Public Class frmErrHandle

    Public ex As Exception

    Public Shared Sub ErrHandle(ByVal ex As Exception, ByVal functionName As String)
        Using frm As New frmErrHandle
            frm.ex = ex
            frm.Text &= " (" & functionName & ")"
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub C1Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub frmErrHandle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not (ex Is Nothing) Then
            txtErrorDescription.Text = ex.Message
            txtErrorDescription.Text &= vbCrLf & "========================================" & vbCrLf
            txtErrorDescription.Text &= ex.StackTrace
        End If


    End Sub

    Private Sub cmdDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDong.Click
        Me.Close()
    End Sub
End Class
