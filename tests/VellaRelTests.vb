Imports System.Text
Imports Microsoft.Win32
Imports vellaRel

''' <summary>
''' Exercises the desktop panel frmWallPaperPcInfo through its own handlers, with timer ticks fired
''' by hand. Each test starts with an empty settings folder and no log folder for this machine. The
''' panel is shown as My.Forms' default instance, so the settings dialog and the test reach the same
''' object. Effects are read back from files, the registry, the clipboard, or the STUB_LOG file,
''' where launched commands and winmm calls leave their text. SMB_CONF and DPKG_STATUS point the
''' share and software lists at files the tests write. TearDown clears the default instance, so the
''' next StartPanel builds a new form.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class VellaRelTests

    Private mPanel As frmWallPaperPcInfo
    ''' <summary>
    ''' Used both for the label checks and in the per-machine folder name "log" plus machine name.
    ''' </summary>
    Private ReadOnly mPC As String = Environment.MachineName

    ' The panel as the program joins it: My.Forms' default instance, which the settings dialog reaches.
    Private Shared Function Forms() As Object
        ' My.MyProject.Forms is non-public and static, so it is read through reflection and
        ' fetched again on each call.
        Return GetType(frmWallPaperPcInfo).Assembly.GetType("vellaRel.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
    End Function

    Private Sub StartPanel()
        ' Reading a My.Forms property creates the default instance when none exists or the old one
        ' is disposed.
        mPanel = CType(Forms().GetType().GetProperty("frmWallPaperPcInfo").GetValue(Forms()), frmWallPaperPcInfo)
        mPanel.Show()
    End Sub

    Private Function AppPath() As String
        Return ModuleCall(GetType(frmWallPaperPcInfo), "basComm", "pGetAppPath")
    End Function

    Private Function SettingsFolder() As String
        Return ModuleCall(GetType(frmWallPaperPcInfo), "basComm", "pGetPath2GalratecAppSettingExeRoute")
    End Function

    <SetUp>
    Public Sub Start()
        ' Every saved file goes, Color.ini included, so the panel loads defaults and the settings
        ' test can check that Color.ini is not written.
        For Each strFile As String In Directory.GetFiles(SettingsFolder())
            File.Delete(strFile)
        Next
        Dim strLog As String = Path.Combine(AppPath(), "log" & mPC)
        ' Removing this machine's log folder lets the file-log and prune tests count only what
        ' they create.
        If Directory.Exists(strLog) Then Directory.Delete(strLog, True)
        StartPanel()
    End Sub

    <TearDown>
    Public Sub Finish()
        ' Setting a My.Forms property to Nothing disposes that form and clears the instance, so
        ' one test's panel never carries into the next.
        Forms().GetType().GetProperty("frmWallPaperPcInfo").SetValue(Forms(), Nothing)
    End Sub

    <Test>
    Public Sub Start_ShowsThisPcsFigures()
        Assert.That(Ctl(mPanel, "lblCompName").Text, [Is].EqualTo(mPC))
        Assert.That(Ctl(mPanel, "lblUserName").Text, [Is].EqualTo(Environment.UserName))
        ' Only a dotted four-part IPv4 address is accepted.
        Assert.That(Ctl(mPanel, "lblIpAddress").Text, Does.Match("^\d+\.\d+\.\d+\.\d+$"))
        Assert.That(Ctl(mPanel, "lblOSversion").Text, [Is].EqualTo(Environment.OSVersion.VersionString))
        Assert.That(Ctl(mPanel, "lblTime").Text, Does.Match("^\d+日 \d\d:\d\d$"))
        Assert.That(Ctl(mPanel, "lblMemory").Text, Does.Match("^[\d,]+ MB$"))
        Assert.That(Ctl(mPanel, "lblSend").Text, Does.Match("^[\d,]+\.\d{3}$"))
        Assert.That(Ctl(mPanel, "CmdStartUp").Text, [Is].EqualTo("SetStartUp"))
    End Sub

    <Test>
    Public Sub Tick_WithFileLog_AppendsOneRowPerTickToTheDayFile_ThatMeldaTraImports()
        ' Checking the box makes each tick append one sample line to today's file.
        Ctl(mPanel, "ChkFileLog").Checked = True
        Click(mPanel, "Timer1_Tick")
        Click(mPanel, "Timer1_Tick")
        ' The layout is app folder, then "log" plus machine name, then a yyyyMM month folder, then
        ' logInfo_<machine>_yyyyMMdd.csv. This is the layout the meldaTra tests build with
        ' DayFile.
        Dim strFile As String = Path.Combine(AppPath(), "log" & mPC, Now.ToString("yyyyMM"), "logInfo_" & mPC & "_" & Now.ToString("yyyyMMdd") & ".csv")
        Dim lines() As String = File.ReadAllLines(strFile, Encoding.GetEncoding("Shift-JIS"))
        ' Three lines: the header written with the first tick, then one line per tick.
        Assert.That(lines.Length, [Is].EqualTo(3))
        Assert.That(lines(0), Does.StartWith("ComputerName" & vbTab & "DateTime"))
        ' Seven tab-separated fields, matching the header meldaTra expects.
        Assert.That(lines(2).Split(ControlChars.Tab), [Has].Length.EqualTo(7))
        Assert.That(lines(2), Does.StartWith(mPC & vbTab & Now.ToString("yyyy/MM/dd ")))
        ' meldaTra reads what vellaRel writes.
        Dim frmImport As New meldaTra.frmReportsLogInfo
        frmImport.Show()
        Dim strMdb As String = frmImport.GetMDBFileFull()
        If File.Exists(strMdb) Then File.Delete(strMdb)
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & strMdb & ";Version=3")
            conn.Open()
            ' The same command object first builds the schema and is later reused for the count.
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(File.ReadAllText(Path.Combine(AppPath(), "repLogFilePcInfo.sql")), conn)
                cmd.ExecuteNonQuery()
                ' The import is pointed at the month folder that holds today's file.
                Ctl(frmImport, "TxtPath").Text = Path.GetDirectoryName(strFile)
                Using New DialogAnswerer(DialogResult.Yes)
                    Click(frmImport, "CmdStart_Click")
                End Using
                cmd.CommandText = "SELECT COUNT(*) FROM T_PCINFO WHERE コンピュータ名 = '" & mPC & "'"
                ' One imported row per tick, counted for this machine's name only.
                Assert.That(cmd.ExecuteScalar(), [Is].EqualTo(2))
            End Using
        End Using
        frmImport.Close()
    End Sub

    <Test>
    Public Sub Tick_PrunesMonthFoldersOlderThanTheMonthsToKeep_OncePerDay()
        Dim strLog As String = Path.Combine(AppPath(), "log" & mPC)
        ' With two months to keep, the folder three months back is due for removal and the one two
        ' months back is not.
        Dim strOld As String = Path.Combine(strLog, Now.AddMonths(-3).ToString("yyyyMM"))
        Dim strKept As String = Path.Combine(strLog, Now.AddMonths(-2).ToString("yyyyMM"))
        ' A folder whose name is not a month must survive pruning.
        Dim strOther As String = Path.Combine(strLog, "notes")
        For Each strDir As String In {strOld, strKept, strOther}
            Directory.CreateDirectory(strDir)
        Next
        Ctl(mPanel, "ChkFileLog").Checked = True
        Ctl(mPanel, "txtMonthNum").Text = "2"
        ' A previous-prune label showing today's date means pruning has already run today, so this
        ' tick must leave every folder in place.
        Ctl(mPanel, "lblPrevDelDay").Text = Now.ToString("yyyy/MM/dd")
        Click(mPanel, "Timer1_Tick")
        Assert.That(Directory.Exists(strOld), [Is].True, "pruned once a day only")
        ' Clearing the label lets the next tick prune.
        Ctl(mPanel, "lblPrevDelDay").Text = ""
        Click(mPanel, "Timer1_Tick")
        Assert.That({Directory.Exists(strOld), Directory.Exists(strKept), Directory.Exists(strOther)}, [Is].EqualTo({False, True, True}))
        ' After pruning, the label records today's date, which holds off pruning until tomorrow.
        Assert.That(Ctl(mPanel, "lblPrevDelDay").Text, [Is].EqualTo(Now.ToString("yyyy/MM/dd")))
    End Sub

    <Test>
    Public Sub CmdEnd_SavesPositionAndSettings_NextStartRestoresThem()
        mPanel.Left = 200 : mPanel.Top = 210
        Ctl(mPanel, "CmdLogOutTime").Text = "15"
        Ctl(mPanel, "CmdLogOut").Text = "R"
        Ctl(mPanel, "lblNicName").Text = "eth0"
        Ctl(mPanel, "ChkFileLog").Checked = True
        Ctl(mPanel, "txtMonthNum").Text = "3"
        ' The end handler saves position and settings; StartPanel then gets a fresh default
        ' instance that loads them.
        Click(mPanel, "CmdEnd_Click")
        StartPanel()
        Assert.That({mPanel.Left, mPanel.Top}, [Is].EqualTo({200, 210}))
        Assert.That({Ctl(mPanel, "CmdLogOutTime").Text, Ctl(mPanel, "CmdLogOut").Text, Ctl(mPanel, "lblNicName").Text, Ctl(mPanel, "txtMonthNum").Text},
                    [Is].EqualTo({"15", "R", "eth0", "3"}))
        Assert.That(Ctl(mPanel, "ChkFileLog").Checked, [Is].True)
        Assert.That(Ctl(mPanel, "CmdOpenLogFolder").Visible, [Is].True)
        ' The tooltip follows the restored "R", which shows the log-out button set to reboot.
        Assert.That(Ctl(mPanel, "objToolTip").GetToolTip(Ctl(mPanel, "CmdLogOut")), [Is].EqualTo("Reboot"))
    End Sub

    <Test>
    Public Sub CmdStartUp_SetsAndRemovesTheRunKeyValue()
        ' Reads the vellaRel value under the current user's Run key; the ?. yields Nothing when
        ' the key itself is missing.
        Dim isSet = Function() Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")?.GetValue("vellaRel") IsNot Nothing
        ' No answerer is active here, so the first click must set the value without asking.
        Click(mPanel, "CmdStartUp_Click")
        Assert.That(isSet(), [Is].True)
        Assert.That(Ctl(mPanel, "CmdStartUp").Text, [Is].EqualTo("UnStartUp"))
        ' Removing asks first, and No keeps the value.
        Using New DialogAnswerer(DialogResult.No)
            Click(mPanel, "CmdStartUp_Click")
        End Using
        Assert.That(isSet(), [Is].True, "No keeps it")
        Using New DialogAnswerer(DialogResult.Yes)
            Click(mPanel, "CmdStartUp_Click")
        End Using
        Assert.That(isSet(), [Is].False)
        Assert.That(Ctl(mPanel, "CmdStartUp").Text, [Is].EqualTo("SetStartUp"))
    End Sub

    ''' <summary>
    ''' Each share name is padded to 11 columns, then ": " and its path.
    ''' </summary>
    <Test>
    Public Sub CmdShare_ShowsTheSharedFolders_AndHidesThemAgain()
        Dim strConf As String = Path.Combine(NewFolder("smb"), "smb.conf")
        ' Three sections: [global], [data] with a path, and [homes] with no path.
        File.WriteAllLines(strConf, {"[global]", "   workgroup = WG", "[data]", "   path = /srv/data", "[homes]", "   browseable = no"})
        Environment.SetEnvironmentVariable("SMB_CONF", strConf)
        Click(mPanel, "CmdShare_Click")
        Dim lst As ListBox = Ctl(mPanel, "LstShare")
        Assert.That(lst.Visible, [Is].True)
        ' [global] is left out, and a share with no path shows an empty path.
        Assert.That(lst.Items.Cast(Of String), [Is].EqualTo({"data       : /srv/data", "homes      : "}))
        ' A second click hides the list again.
        Click(mPanel, "CmdShare_Click")
        Assert.That(lst.Visible, [Is].False)
    End Sub

    <Test>
    Public Sub SettingsDialog_OkAppliesAndSaves_CancelChangesNothing()
        ' When an action is given, the action works the dialog and the answer passed here is not
        ' used. This one types 99 and presses Cancel.
        Using New DialogAnswerer(DialogResult.Cancel, Sub(frm)
                                                          Ctl(frm, "TxtNum").Text = "99"
                                                          Ctl(frm, "CmdCancel").PerformClick()
                                                      End Sub)
            Click(mPanel, "CmdColor_Click")
        End Using
        ' Cancel leaves the panel's countdown button at its default text.
        Assert.That(Ctl(mPanel, "CmdLogOutTime").Text, [Is].EqualTo("O"))
        Assert.That(File.Exists(Path.Combine(SettingsFolder(), "Color.ini")), [Is].False)
        Dim bolSubForm As Boolean = False
        Using New DialogAnswerer(DialogResult.OK, Sub(frm)
                                                      ' Read while the dialog is still open: pSubForm is
                                                      ' True only during the dialog and False once it
                                                      ' closes.
                                                      bolSubForm = mPanel.pSubForm
                                                      ' The sample label's colours become the panel label
                                                      ' colours when OK is pressed.
                                                      Ctl(frm, "lblSample").BackColor = Color.Green
                                                      Ctl(frm, "lblSample").ForeColor = Color.Yellow
                                                      Ctl(frm, "TxtNum").Text = "7"
                                                      Ctl(frm, "OptReboot").Checked = True
                                                      Ctl(frm, "ChkFileLog").Checked = True
                                                      Ctl(frm, "txtMonthNum").Text = "4"
                                                      Ctl(frm, "CmdOK").PerformClick()
                                                  End Sub)
            Click(mPanel, "CmdColor_Click")
        End Using
        Assert.That(bolSubForm, [Is].True)
        Assert.That(mPanel.pSubForm, [Is].False)
        Assert.That(Ctl(mPanel, "lblCompName").BackColor.ToArgb, [Is].EqualTo(Color.Green.ToArgb))
        Assert.That(Ctl(mPanel, "lblCompName").ForeColor.ToArgb, [Is].EqualTo(Color.Yellow.ToArgb))
        Dim strSettings As String = File.ReadAllText(Path.Combine(SettingsFolder(), "frmWallPaperPcInfo_Setting.ini"))
        ' Each dialog field lands under its own key: TxtNum as SHOUTDOWN_NUM, the reboot option as
        ' LOGOUT:R, and the file-log box and month count under theirs.
        Assert.That(strSettings, Does.Contain("SHOUTDOWN_NUM:7").And.Contain("LOGOUT:R").And.Contain("CHK_FILE_LOG:True").And.Contain("FILE_LOG_MONTHNUM:4"))
        Assert.That(Ctl(mPanel, "objToolTip").GetToolTip(Ctl(mPanel, "CmdLogOutTime")), [Is].EqualTo("Reboot"))
    End Sub

    <Test>
    Public Sub CompNameLabel_ClickDelays_DoubleClickRefreshes_DragMoves()
        ' A single click sets the refresh timer to 30000 ms.
        Click(mPanel, "lblCompName_Click")
        Assert.That(Ctl(mPanel, "Timer1").Interval, [Is].EqualTo(30000))
        Ctl(mPanel, "lblCompName").Text = "x"
        ' A double click rewrites the labels from current values, so the name comes back.
        Click(mPanel, "lblCompName_DoubleClick")
        Assert.That(Ctl(mPanel, "lblCompName").Text, [Is].EqualTo(mPC))
        Dim intLeft As Integer = mPanel.Left, intTop As Integer = mPanel.Top
        ' Pressing at (10,10) and moving to (25,40) with the left button shifts the form by the
        ' difference: 15 across and 30 down.
        Run(mPanel, "lblCompName_MouseDown", mPanel, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
        Run(mPanel, "lblCompName_MouseMove", mPanel, New MouseEventArgs(MouseButtons.Left, 0, 25, 40, 0))
        Assert.That({mPanel.Left, mPanel.Top}, [Is].EqualTo({intLeft + 15, intTop + 30}))
    End Sub

    <Test>
    Public Sub CmdGetAppList_PutsTheInstalledSoftwareOnTheClipboard()
        Dim strStatus As String = Path.Combine(NewFolder("dpkg"), "status")
        ' Two stanzas: one installed and one deinstalled with only config files left. Only the
        ' installed one is listed, as "[name version]" followed by a blank line.
        File.WriteAllLines(strStatus, {"Package: mono-runtime", "Status: install ok installed", "Version: 6.8", "", "Package: gone", "Status: deinstall ok config-files", "Version: 1"})
        Environment.SetEnvironmentVariable("DPKG_STATUS", strStatus)
        Click(mPanel, "CmdGetAppList_Click")
        Assert.That(Clipboard.GetText(), [Is].EqualTo("[mono-runtime 6.8]" & Environment.NewLine & Environment.NewLine))
    End Sub

    <Test>
    Public Sub Tick_RebuildsTheAddedDriveRows_AndRefreshesAgainAfterAStepThrows()
        ' Controls tagged "add", compared without regard to case, are the rows made for each extra
        ' fixed drive.
        Dim added = Function() mPanel.Controls.Cast(Of Control).Where(Function(c) LCase(c.Tag) = "add").ToList()
        Dim oldRows As List(Of Control) = added()
        ' Assume marks the test inconclusive, rather than failed, on a machine without such
        ' drives.
        Assume.That(oldRows, [Is].Not.Empty, "a fixed drive besides C")
        Click(mPanel, "Timer1_Tick")
        Click(mPanel, "Timer1_Tick")
        ' Two ticks leave the same count and dispose all of the old rows, so each tick rebuilds
        ' the rows instead of adding to them.
        Assert.That(added().Count, [Is].EqualTo(oldRows.Count))
        Assert.That(oldRows.All(Function(c) c.IsDisposed), [Is].True)
        Dim lbl As Label = Ctl(mPanel, "lblUserName")
        ' A handler that throws makes one step of the tick fail when the tick sets the user name.
        Dim fail As EventHandler = Sub() Throw New InvalidOperationException()
        ' Set to "x" first, so the tick has to change the text and so fires the throwing handler.
        lbl.Text = "x"
        AddHandler lbl.TextChanged, fail
        Click(mPanel, "Timer1_Tick")
        RemoveHandler lbl.TextChanged, fail
        ' Reset to "x" again, so the next tick must rewrite the name.
        lbl.Text = "x"
        Click(mPanel, "Timer1_Tick")
        ' A later tick still refreshes after a failed one.
        Assert.That(lbl.Text, [Is].EqualTo(Environment.UserName))
        Dim intLayouts As Integer = 0
        AddHandler mPanel.Layout, Sub() intLayouts += 1
        mPanel.PerformLayout()
        ' PerformLayout raises Layout only while layout is not suspended, so one count shows the
        ' failed tick resumed drawing.
        Assert.That(intLayouts, [Is].EqualTo(1), "redraw is on again")
    End Sub

    <Test>
    Public Sub Samples_KeepASlidingWindowOf60()
        Dim history As Object = Ctl(mPanel, "minfMem")
        ' Samples are taken until the history holds 59, one short of its 60 slots.
        Do While Ctl(mPanel, "minfMem").intCount < 59
            Run(mPanel, "SetMemoryDiskInfo")
        Loop
        Dim dblSend() As Double = history.dblNetSendMB
        ' Fills all 60 slots with their own index, so that any shift is visible.
        For i As Integer = 0 To 59
            dblSend(i) = i
        Next
        ' One more sample with the count already at 59: the count stays at 59 and every value
        ' moves down one slot, so slot 0 now holds 1 and slot 58 holds 59.
        Run(mPanel, "SetMemoryDiskInfo")
        Assert.That(Ctl(mPanel, "minfMem").intCount, [Is].EqualTo(59))
        Assert.That(dblSend.Take(59), [Is].EqualTo(Enumerable.Range(1, 59).Select(Function(i) CDbl(i))))
    End Sub

    <Test>
    Public Sub CmdLogOut_RRebootsAnythingElseShutsDown_NoDoesNothing()
        Dim strLog As String = NewStubLog()
        ' Answering No runs nothing, which the exact log comparison below confirms.
        Using New DialogAnswerer(DialogResult.No)
            Click(mPanel, "CmdLogOut_Click")
        End Using
        ' A lower-case r still means reboot.
        Ctl(mPanel, "CmdLogOut").Text = "r"
        Using New DialogAnswerer(DialogResult.Yes)
            Click(mPanel, "CmdLogOut_Click")
            ' The batch file runs through cmd.exe /c. The log then shows its lines, each indented
            ' two spaces, ending with an immediate reboot.
            Assert.That(ReadStubLog(strLog, "shutdown.exe /r"), [Is].EqualTo("cmd.exe /c " & Path.Combine(AppPath(), "Reboot.bat") & vbLf & "  @echo off" & vbLf & "  shutdown.exe /r /t 0" & vbLf))
            File.Delete(strLog)
            ' Any other letter means shut down.
            Ctl(mPanel, "CmdLogOut").Text = "X"
            Click(mPanel, "CmdLogOut_Click")
        End Using
        Assert.That(ReadStubLog(strLog, "shutdown.exe /s"), Does.Contain("ShutDown.bat").And.Contain("shutdown.exe /s /t 0"))
    End Sub

    <Test>
    Public Sub HyperV_WritesItsBatOnlyWhenMissing_RunsItElevatedThenReboots()
        Dim strOn As String = Path.Combine(AppPath(), "HyperVOn.bat"), strOff As String = Path.Combine(AppPath(), "HyperVOff.bat")
        ' With the On file missing, it must be written; the Off file is prewritten with one marker
        ' line that must survive.
        If File.Exists(strOn) Then File.Delete(strOn)
        File.WriteAllText(strOff, "rem kept" & vbCrLf)
        Dim strLog As String = NewStubLog()
        Using New DialogAnswerer(DialogResult.Yes)
            Click(mPanel, "CmdHyperOff_Click")
            ' CmdHyperOff writes and runs HyperVOn.bat, whose lines set the hypervisor launch type
            ' off, and then a reboot follows.
            Assert.That(ReadStubLog(strLog, "shutdown.exe"), [Is].EqualTo("cmd.exe /c " & strOn & vbLf & "  @echo on" & vbLf & "  C:\Windows\System32\bcdedit.exe /set hypervisorlaunchtype off" & vbLf & "shutdown.exe /r /t 0" & vbLf))
            File.Delete(strLog)
            Click(mPanel, "CmdHyperOn_Click")
            ' An existing batch file is run as it stands, followed by the same reboot.
            Assert.That(ReadStubLog(strLog, "shutdown.exe"), [Is].EqualTo("cmd.exe /c " & strOff & vbLf & "  rem kept" & vbLf & "shutdown.exe /r /t 0" & vbLf))
        End Using
        ' The written file holds exactly its two lines.
        Assert.That(File.ReadAllLines(strOn), [Is].EqualTo({"@echo on", "C:\Windows\System32\bcdedit.exe /set hypervisorlaunchtype off"}))
        Assert.That(File.ReadAllText(strOff), [Is].EqualTo("rem kept" & vbCrLf))
    End Sub

    <Test>
    Public Sub CmdLogOutTime_ZeroActsAtOnce_OtherwiseCountsDownToTheDeadline_CancelStopsIt()
        Dim strLog As String = NewStubLog()
        Dim pan As Panel = Ctl(mPanel, "PanShoutDown")
        ' Zero minutes, with the log-out button not set to R, shuts down at once after the Yes,
        ' and no countdown panel is shown.
        Ctl(mPanel, "CmdLogOutTime").Text = "0"
        Using New DialogAnswerer(DialogResult.Yes)
            Click(mPanel, "CmdLogOutTime_Click")
        End Using
        Assert.That(ReadStubLog(strLog, "shutdown.exe /s"), Does.Contain("ShutDown.bat").And.Contain("shutdown.exe /s /t 0"))
        Assert.That(pan.Visible, [Is].False)
        File.Delete(strLog)
        ' One minute with R starts a countdown to a reboot.
        Ctl(mPanel, "CmdLogOutTime").Text = "1"
        Ctl(mPanel, "CmdLogOut").Text = "R"
        Using New DialogAnswerer(DialogResult.Yes)
            Click(mPanel, "CmdLogOutTime_Click")
        End Using
        Assert.That(pan.Visible, [Is].True)
        Dim datDeadline As Date = CDate(Ctl(mPanel, "lblTimeShoutDown").Text)
        ' About 60 seconds ahead; the 58..60 range allows for time spent since the click.
        Assert.That((datDeadline - Now).TotalSeconds, [Is].InRange(58, 60))
        ' The displayed time may land on either second, depending on when the seconds roll over.
        Assert.That(Ctl(mPanel, "lblTimeShoutDownDisp").Text, [Is].AnyOf(datDeadline.ToString("HH:mm:ss"), datDeadline.AddSeconds(1).ToString("HH:mm:ss")))
        Click(mPanel, "Timer1_Tick")
        ' A tick before the deadline shows the seconds left and runs nothing.
        Assert.That(Ctl(mPanel, "lblTimeLast").Text, Does.Match("^(59|60)秒後$"))
        Assert.That(File.Exists(strLog), [Is].False, "nothing before the deadline")
        ' Moving the deadline one second into the past makes the next tick run the reboot.
        Ctl(mPanel, "lblTimeShoutDown").Text = Now.AddSeconds(-1).ToString()
        Click(mPanel, "Timer1_Tick")
        Assert.That(ReadStubLog(strLog, "shutdown.exe /r"), Does.Contain("Reboot.bat").And.Contain("shutdown.exe /r /t 0"))
        File.Delete(strLog)
        ' With the panel showing and its deadline past, Cancel must stop the countdown before the
        ' next tick acts.
        pan.Visible = True ' the countdown again, its deadline passed
        Click(mPanel, "CmdCancel_Click")
        Assert.That(pan.Visible, [Is].False)
        Click(mPanel, "Timer1_Tick")
        ' Leaves time for any command the tick might have launched to reach the log.
        Threading.Thread.Sleep(500)
        Assert.That(File.Exists(strLog), [Is].False, "cancelled")
    End Sub

    <Test>
    Public Sub CmdOpenAndCmdClose_HandTheirMciCommandsToWinmm()
        Dim strLog As String = NewStubLog()
        Click(mPanel, "CmdOpen_Click")
        Click(mPanel, "CmdClose_Click")
        ' Open and close each send one MCI string, logged in call order.
        Assert.That(ReadStubLog(strLog), [Is].EqualTo("mciSendStringA Set CDAudio Door Open Wait" & vbLf & "mciSendStringA Set cdaudio door closed wait" & vbLf))
        ' The panel stays shown after both calls.
        Assert.That(mPanel.Visible, [Is].True)
    End Sub

    <Test>
    Public Sub CmdControlAndCmdTask_StartControlPanelAndTaskManager()
        Dim strLog As String = NewStubLog()
        Click(mPanel, "CmdControl_Click")
        Click(mPanel, "CmdTask_Click")
        ' Both programs start with an empty argument, hence the trailing space on each line.
        Assert.That(ReadStubLog(strLog, "control", "taskmgr.exe"), Does.Contain("control " & vbLf).And.Contain("taskmgr.exe " & vbLf))
    End Sub

    <Test>
    Public Sub DriveLetterAndCmdOpenLogFolder_HandTheirPathsToExplorer()
        Dim strLog As String = NewStubLog()
        Click(mPanel, "lblDrvC_DoubleClick")
        ' Double-clicking the drive letter opens the root of that drive.
        Assert.That(ReadStubLog(strLog, "explorer.exe"), [Is].EqualTo("explorer.exe C:\" & vbLf))
        File.Delete(strLog)
        Click(mPanel, "CmdOpenLogFolder_Click")
        ' The log-folder button opens this machine's log folder under the app folder.
        Assert.That(ReadStubLog(strLog, "explorer.exe"), [Is].EqualTo("explorer.exe " & Path.Combine(AppPath(), "log" & mPC) & vbLf))
    End Sub

End Class
