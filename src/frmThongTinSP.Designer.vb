<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThongTinSP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTenSP = New System.Windows.Forms.Label
        Me.lblPhienBan = New System.Windows.Forms.Label
        Me.cmdDong = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTenSP
        '
        Me.lblTenSP.AutoSize = True
        Me.lblTenSP.Location = New System.Drawing.Point(12, 15)
        Me.lblTenSP.Name = "lblTenSP"
        Me.lblTenSP.TabIndex = 0
        '
        'lblPhienBan
        '
        Me.lblPhienBan.AutoSize = True
        Me.lblPhienBan.Location = New System.Drawing.Point(12, 40)
        Me.lblPhienBan.Name = "lblPhienBan"
        Me.lblPhienBan.TabIndex = 1
        '
        'cmdDong
        '
        Me.cmdDong.Location = New System.Drawing.Point(195, 70)
        Me.cmdDong.Name = "cmdDong"
        Me.cmdDong.Size = New System.Drawing.Size(85, 25)
        Me.cmdDong.TabIndex = 2
        Me.cmdDong.Text = "Đóng"
        Me.cmdDong.UseVisualStyleBackColor = True
        '
        'frmThongTinSP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 107)
        Me.Controls.Add(Me.cmdDong)
        Me.Controls.Add(Me.lblPhienBan)
        Me.Controls.Add(Me.lblTenSP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmThongTinSP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thông tin sản phẩm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTenSP As System.Windows.Forms.Label
    Friend WithEvents lblPhienBan As System.Windows.Forms.Label
    Friend WithEvents cmdDong As System.Windows.Forms.Button
End Class
