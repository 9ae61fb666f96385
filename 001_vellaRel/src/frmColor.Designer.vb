<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColor
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSample = New System.Windows.Forms.Label()
        Me.CmdBackColor = New System.Windows.Forms.Button()
        Me.CmdForeColor = New System.Windows.Forms.Button()
        Me.lblNum = New System.Windows.Forms.Label()
        Me.TxtNum = New System.Windows.Forms.TextBox()
        Me.OptShutDown = New System.Windows.Forms.RadioButton()
        Me.OptReboot = New System.Windows.Forms.RadioButton()
        Me.lblNic = New System.Windows.Forms.Label()
        Me.CmbNicName = New System.Windows.Forms.ComboBox()
        Me.ChkFileLog = New System.Windows.Forms.CheckBox()
        Me.txtMonthNum = New System.Windows.Forms.TextBox()
        Me.lblMonth = New System.Windows.Forms.Label()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSample
        '
        Me.lblSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSample.Location = New System.Drawing.Point(12, 9)
        Me.lblSample.Name = "lblSample"
        Me.lblSample.Size = New System.Drawing.Size(120, 45)
        Me.lblSample.Text = "ComputerName"
        Me.lblSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdBackColor
        '
        Me.CmdBackColor.Location = New System.Drawing.Point(140, 8)
        Me.CmdBackColor.Name = "CmdBackColor"
        Me.CmdBackColor.Size = New System.Drawing.Size(110, 23)
        Me.CmdBackColor.Text = "背景色"
        '
        'CmdForeColor
        '
        Me.CmdForeColor.Location = New System.Drawing.Point(140, 32)
        Me.CmdForeColor.Name = "CmdForeColor"
        Me.CmdForeColor.Size = New System.Drawing.Size(110, 23)
        Me.CmdForeColor.Text = "文字色"
        '
        'lblNum
        '
        Me.lblNum.AutoSize = True
        Me.lblNum.Location = New System.Drawing.Point(12, 67)
        Me.lblNum.Name = "lblNum"
        Me.lblNum.Text = "タイマー(分)"
        '
        'TxtNum
        '
        Me.TxtNum.Location = New System.Drawing.Point(90, 64)
        Me.TxtNum.MaxLength = 4
        Me.TxtNum.Name = "TxtNum"
        Me.TxtNum.Size = New System.Drawing.Size(42, 19)
        Me.TxtNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OptShutDown
        '
        Me.OptShutDown.AutoSize = True
        Me.OptShutDown.Location = New System.Drawing.Point(140, 65)
        Me.OptShutDown.Name = "OptShutDown"
        Me.OptShutDown.Text = "ShutDown"
        '
        'OptReboot
        '
        Me.OptReboot.AutoSize = True
        Me.OptReboot.Location = New System.Drawing.Point(140, 85)
        Me.OptReboot.Name = "OptReboot"
        Me.OptReboot.Text = "Reboot"
        '
        'lblNic
        '
        Me.lblNic.AutoSize = True
        Me.lblNic.Location = New System.Drawing.Point(12, 113)
        Me.lblNic.Name = "lblNic"
        Me.lblNic.Text = "NIC"
        '
        'CmbNicName
        '
        Me.CmbNicName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbNicName.Location = New System.Drawing.Point(50, 110)
        Me.CmbNicName.Name = "CmbNicName"
        Me.CmbNicName.Size = New System.Drawing.Size(200, 20)
        '
        'ChkFileLog
        '
        Me.ChkFileLog.AutoSize = True
        Me.ChkFileLog.Location = New System.Drawing.Point(12, 140)
        Me.ChkFileLog.Name = "ChkFileLog"
        Me.ChkFileLog.Text = "ログファイルの出力"
        '
        'txtMonthNum
        '
        Me.txtMonthNum.Location = New System.Drawing.Point(140, 138)
        Me.txtMonthNum.MaxLength = 3
        Me.txtMonthNum.Name = "txtMonthNum"
        Me.txtMonthNum.Size = New System.Drawing.Size(42, 19)
        Me.txtMonthNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMonth
        '
        Me.lblMonth.AutoSize = True
        Me.lblMonth.Location = New System.Drawing.Point(186, 141)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Text = "ヶ月保存"
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(94, 172)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 23)
        Me.CmdOK.Text = "OK"
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Location = New System.Drawing.Point(175, 172)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.CmdCancel.Text = "Cancel"
        '
        'frmColor
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(262, 205)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSample, Me.CmdBackColor, Me.CmdForeColor, Me.lblNum, Me.TxtNum, Me.OptShutDown, Me.OptReboot,
                             Me.lblNic, Me.CmbNicName, Me.ChkFileLog, Me.txtMonthNum, Me.lblMonth, Me.CmdOK, Me.CmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColor"
        Me.ShowInTaskbar = False
        Me.Text = "設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSample As System.Windows.Forms.Label
    Friend WithEvents CmdBackColor As System.Windows.Forms.Button
    Friend WithEvents CmdForeColor As System.Windows.Forms.Button
    Friend WithEvents lblNum As System.Windows.Forms.Label
    Friend WithEvents TxtNum As System.Windows.Forms.TextBox
    Friend WithEvents OptShutDown As System.Windows.Forms.RadioButton
    Friend WithEvents OptReboot As System.Windows.Forms.RadioButton
    Friend WithEvents lblNic As System.Windows.Forms.Label
    Friend WithEvents CmbNicName As System.Windows.Forms.ComboBox
    Friend WithEvents ChkFileLog As System.Windows.Forms.CheckBox
    Friend WithEvents txtMonthNum As System.Windows.Forms.TextBox
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
End Class
