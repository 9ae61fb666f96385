' The panel's settings dialog: colours, timed-shutdown minutes, shutdown or reboot, the NIC to
' measure, and the file log with the months it keeps. OK hands them to the panel and saves them.
Public Class frmColor

    Private Sub frmColor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' pSubForm is set while this dialog is open. FormClosed clears it however the dialog
        ' closes.
        frmWallPaperPcInfo.pSubForm = True
        If pNicName IsNot Nothing Then CmbNicName.Items.AddRange(pNicName)
        ' The NIC is selected only if the label's text is among the pNicName entries. Otherwise
        ' nothing is selected, and OK leaves the panel's NIC unchanged.
        CmbNicName.SelectedItem = frmWallPaperPcInfo.lblNicName.Text
        ' The panel's CmdLogOut caption is "R" for reboot and "S" for shutdown, as CmdOK_Click
        ' writes it. Any other caption selects shutdown.
        OptReboot.Checked = (frmWallPaperPcInfo.CmdLogOut.Text.ToLower = "r")
        OptShutDown.Checked = Not OptReboot.Checked
        ChkFileLog.Checked = frmWallPaperPcInfo.ChkFileLog.Checked
        txtMonthNum.Text = frmWallPaperPcInfo.txtMonthNum.Text
    End Sub

    Private Sub frmColor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        frmWallPaperPcInfo.pSubForm = False
    End Sub

    Private Sub CmdBackColor_Click(sender As Object, e As EventArgs) Handles CmdBackColor.Click
        lblSample.BackColor = ChooseColor(lblSample.BackColor)
    End Sub

    Private Sub CmdForeColor_Click(sender As Object, e As EventArgs) Handles CmdForeColor.Click
        lblSample.ForeColor = ChooseColor(lblSample.ForeColor)
    End Sub

    Private Function ChooseColor(ByVal objColor As Color) As Color
        Using dlg As New ColorDialog With {.Color = objColor}
            If dlg.ShowDialog(Me) = DialogResult.OK Then Return dlg.Color
        End Using
        Return objColor
    End Function

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        With frmWallPaperPcInfo
            ' Text that is not a number becomes "0".
            .CmdLogOutTime.Text = pIn2Number(TxtNum.Text).ToString
            .CmdLogOut.Text = If(OptReboot.Checked, "R", "S")
            If CmbNicName.SelectedIndex >= 0 Then .lblNicName.Text = CmbNicName.Text
            .ChkFileLog.Checked = ChkFileLog.Checked
            .txtMonthNum.Text = pIn2Number(txtMonthNum.Text).ToString
            .CmdOpenLogFolder.Visible = ChkFileLog.Checked
            ' Called after the captions change, so the tooltip shows the new values.
            .pSetToolTipCmdLotOut()
        End With
        ' The label colours are passed ByRef. A save only reads them, so the copy-back changes
        ' nothing.
        pGetSaveColor(eGetSave.eSave, lblSample.BackColor, lblSample.ForeColor)
        ' Set whenever OK is pressed, even if nothing was edited.
        pChangeData = True
        ' Setting DialogResult closes the modal dialog.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
