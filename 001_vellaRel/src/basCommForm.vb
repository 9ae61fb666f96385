''' <summary>
''' Keeps each form's window layout and the panel's two colours in small "KEY:value" text files in
''' the program's own settings folder, and adds helpers for layout, buttons and message labels. Both
''' setting functions work the same way. A save builds a new table and overwrites the whole file, so
''' the file keeps only the keys whose flags were set on the last save. A restore reads the table
''' back and applies only keys that are both present and flagged. Colours are stored as OLE colour
''' numbers, so alpha is not kept. Any exception on either path is caught and returned as failed.
''' </summary>
Module basCommForm

    ' Reads "KEY:value" lines into a table; Nothing when the file is missing.
    Private Function ReadSettingFile(ByVal strFile As String) As Dictionary(Of String, String)
        ' A missing file gives Nothing rather than an empty table, so callers can tell "never
        ' saved" apart from "saved with no keys".
        If Not IO.File.Exists(strFile) Then Return Nothing
        Dim dic As New Dictionary(Of String, String)
        For Each strLine As String In IO.File.ReadAllLines(strFile)
            ' InStr is 1-based and finds the first colon, so the value may itself hold colons:
            ' "PATH:C:\x" gives key "PATH" and value "C:\x". Lines without a colon are skipped,
            ' and a repeated key keeps its last value.
            Dim intLoc As Integer = InStr(strLine, ":")
            If intLoc > 0 Then dic(Mid(strLine, 1, intLoc - 1)) = Mid(strLine, intLoc + 1)
        Next
        Return dic
    End Function

    Private Sub WriteSettingFile(ByVal strFile As String, ByVal dic As Dictionary(Of String, String))
        ' Overwrites the file with one line per entry, in the table's enumeration order, and does
        ' no escaping.
        IO.File.WriteAllLines(strFile, dic.Select(Function(kv) kv.Key & ":" & kv.Value).ToArray)
    End Sub

    ' Saves or restores the form's size, window state, position, top-most, back and fore colour,
    ' each where its flag is set, per form. Restoring returns failed when nothing is saved.
    Public Function pGetSaveFormSetting(ByVal bolGet As eGetSave, ByVal frm As Form, ByVal bolSize As Boolean, ByVal bolState As Boolean, ByVal bolLocation As Boolean,
                                        ByVal bolTopMost As Boolean, ByVal bolBackColor As Boolean, ByVal bolForeColor As Boolean) As eRetCode
        ' The file name comes from the form's Name, so forms with the same Name share one file.
        ' The folder is created first if it is missing.
        Dim strFile As String = pAdd_PathFile(pGetPath2GalratecAppSettingExeRoute(), frm.Name & "_Form.ini")
        Dim dic As Dictionary(Of String, String)
        Try
            If bolGet = eGetSave.eSave Then
                dic = New Dictionary(Of String, String)
                ' The colon is a statement separator, so both assignments belong to the
                ' single-line If. Values become text through implicit conversion, for example
                ' TopMost becomes "True" or "False".
                If bolSize Then dic("WIDTH") = frm.Width : dic("HEIGHT") = frm.Height
                ' The enum is stored as its number: Normal 0, Minimized 1, Maximized 2.
                If bolState Then dic("STATE") = CInt(frm.WindowState)
                If bolLocation Then dic("LEFT") = frm.Left : dic("TOP") = frm.Top
                If bolTopMost Then dic("TOPMOST") = frm.TopMost
                If bolBackColor Then dic("BACK_COLOR") = ColorTranslator.ToOle(frm.BackColor)
                If bolForeColor Then dic("FORE_COLOR") = ColorTranslator.ToOle(frm.ForeColor)
                WriteSettingFile(strFile, dic)
                Return eRetCode.successful
            End If
            dic = ReadSettingFile(strFile)
            If dic Is Nothing Then Return eRetCode.failed
            ' Only WIDTH is checked for. A file with WIDTH but no HEIGHT throws here after the
            ' width is already set, and the function returns failed. Text that is not a number
            ' becomes 0 through pIn2Number.
            If bolSize AndAlso dic.ContainsKey("WIDTH") Then frm.Width = pIn2Number(dic("WIDTH")) : frm.Height = pIn2Number(dic("HEIGHT"))
            If bolState AndAlso dic.ContainsKey("STATE") Then frm.WindowState = CType(pIn2Number(dic("STATE")), FormWindowState)
            If bolLocation AndAlso dic.ContainsKey("LEFT") Then
                ' Without Manual, the form's StartPosition would replace Left and Top when the
                ' form is first shown.
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = pIn2Number(dic("LEFT")) : frm.Top = pIn2Number(dic("TOP"))
            End If
            If bolTopMost AndAlso dic.ContainsKey("TOPMOST") Then frm.TopMost = (UCase(dic("TOPMOST")) = "TRUE")
            ' OLE colours are 0x00BBGGRR, so a saved 255 restores pure red.
            If bolBackColor AndAlso dic.ContainsKey("BACK_COLOR") Then frm.BackColor = ColorTranslator.FromOle(pIn2Number(dic("BACK_COLOR")))
            If bolForeColor AndAlso dic.ContainsKey("FORE_COLOR") Then frm.ForeColor = ColorTranslator.FromOle(pIn2Number(dic("FORE_COLOR")))
            Return eRetCode.successful
        Catch ex As Exception
            ' Settings applied before the error stay applied.
            Return eRetCode.failed
        End Try
    End Function

    ' Saves or restores the panel's back and fore colours; restoring returns failed when none are saved.
    Public Function pGetSaveColor(ByVal bolGet As eGetSave, ByRef objBackColor As Color, ByRef objForeColor As Color) As eRetCode
        ' A single Color.ini serves the whole program, not one per form.
        Dim strFile As String = pAdd_PathFile(pGetPath2GalratecAppSettingExeRoute(), "Color.ini")
        Dim dic As Dictionary(Of String, String)
        Try
            If bolGet = eGetSave.eSave Then
                dic = New Dictionary(Of String, String)
                dic("BACK_COLOR") = ColorTranslator.ToOle(objBackColor)
                dic("FORE_COLOR") = ColorTranslator.ToOle(objForeColor)
                WriteSettingFile(strFile, dic)
                Return eRetCode.successful
            End If
            dic = ReadSettingFile(strFile)
            ' If either key is missing, both ByRef colours are left unchanged.
            If dic Is Nothing OrElse Not dic.ContainsKey("BACK_COLOR") OrElse Not dic.ContainsKey("FORE_COLOR") Then Return eRetCode.failed
            objBackColor = ColorTranslator.FromOle(pIn2Number(dic("BACK_COLOR")))
            objForeColor = ColorTranslator.FromOle(pIn2Number(dic("FORE_COLOR")))
            Return eRetCode.successful
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' Suspends layout logic only, not painting. Layout stays off until a matching pControlRedrawOn
    ''' call.
    ''' </summary>
    Public Sub pControlRedrawOff(ByVal frm As Form)
        frm.SuspendLayout()
    End Sub

    Public Sub pControlRedrawOn(ByVal frm As Form)
        ' True runs any layout that is pending, and Invalidate(True) repaints the child controls
        ' too.
        frm.ResumeLayout(True)
        frm.Invalidate(True)
    End Sub

    Public Function pGetScreenWidth() As Integer
        ' Covers the primary monitor only, and includes the taskbar area.
        Return Screen.PrimaryScreen.Bounds.Width
    End Function

    ' Enables or disables every button of the form, and its text boxes too with bolTextBox.
    Public Sub pEnabledCommandBoutton(ByVal frm As Form, ByVal bolEnabled As Boolean, ByVal bolTextBox As Boolean, ByVal bolRefresh As Boolean)
        ' Only the form's direct children are visited, so buttons or text boxes inside panels or
        ' group boxes are not changed.
        For Each ctl As Control In frm.Controls
            If TypeOf ctl Is Button OrElse (bolTextBox AndAlso TypeOf ctl Is TextBox) Then ctl.Enabled = bolEnabled
        Next
        ' Refresh repaints at once, so the change shows before a long task that blocks the UI
        ' thread.
        If bolRefresh Then frm.Refresh()
    End Sub

    Public Sub pShowMessageLabel(ByVal frm As Form, ByVal lbl As Label, ByVal bolShow As Boolean, ByVal strMsg As String)
        lbl.Text = strMsg
        lbl.Visible = bolShow
        ' Brings the label in front of overlapping controls. Its text is updated even when it is
        ' being hidden.
        If bolShow Then lbl.BringToFront()
        frm.Refresh()
    End Sub

End Module
