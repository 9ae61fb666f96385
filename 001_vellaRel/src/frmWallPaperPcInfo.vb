' Shows a small desktop panel with machine facts (name, user, IP, OS, uptime), memory, swap and
' fixed-drive sizes, and a 60-sample graph of free memory, CPU, disk and network use. Timer1
' drives the refresh: each tick calls GetPcInfo, which rebuilds the drive labels in SetDriveInfo
' and takes one sample in SetMemoryDiskInfo. SetMemoryDiskInfo stores the sample in the shared
' minfMem history and calls PutGraph to redraw it. Settings are kept in a key:value ini file read
' on Load and written on close or after the colour dialog. Optional tab-separated log files are
' appended per tick and pruned by month. Buttons offer shutdown or reboot, either at once or after
' a countdown, plus a Hyper-V toggle and an autostart registry switch.
Imports vellaRel.basComm
Imports vellaRel.basWinAPI
Imports vellaRel.basFile
Imports vellaRel.basSystemInfo
Imports System.Management
Imports vellaRel.basCommForm
Imports vellaRel.basWallPaperPcInfo
Imports vellaRel.basNetwork
Imports WUApiLib

Public Class frmWallPaperPcInfo

    ''' <summary>
    ''' The button's caption doubles as its state: CmdStartUp_Click compares the text with this
    ''' constant to decide whether to register or remove autostart.
    ''' </summary>
    Private Const mMSG_SETSTARTUP As String = "SetStartUp"
    Private Const mMSG_UNSTARTUP As String = "UnStartUp"
    ''' <summary>
    ''' Starts as the default top position used when no saved position exists. Load then replaces it
    ''' with the form's computed base height, and from then on it is the threshold that extra drive
    ''' rows and the share toggle must exceed before resizing the form.
    ''' </summary>
    Private mHEIGHT_MIN As Integer = 160
    ''' <summary>
    ''' Captured once after the first SetDriveInfo call, so it includes the drive rows.
    ''' CmdShare_Click restores it when the share list is hidden.
    ''' </summary>
    Private mFormHeight As Integer = 0
    Private mbolEvents As Boolean = False
    Private bolExit As Boolean = False
    ''' <summary>
    ''' Busy flag shared by Timer1_Tick and lblCompName_DoubleClick, so a refresh cannot start while
    ''' another is still running.
    ''' </summary>
    Private mbolRun As Boolean = False
    Private mMousePoint As Point
    ''' <summary>
    ''' Both counters are created lazily on first use by the GetPerformance2* functions; the
    ''' matching mbolinf* flags record that creation succeeded.
    ''' </summary>
    Private minfCPU As PerformanceCounter = Nothing
    Private minfDisk As PerformanceCounter = Nothing
    Private mbolinfCpu As Boolean = False
    Private mbolinfDisk As Boolean = False
    ''' <summary>
    ''' Set when another process with the same name is already running; FormClosed then skips
    ''' saving, so the extra instance does not overwrite the running one's settings.
    ''' </summary>
    Private bolDouble As Boolean = False 'Double check
    Public pSubForm As Boolean = False
    ''' <summary>
    ''' Timer intervals in milliseconds: 15 s for normal refresh, 30 s after a click or drag on the
    ''' computer name, and 1 s while a shutdown countdown is shown.
    ''' </summary>
    Private mTIMER_INTERVAL_DEFAULT = 15000
    Private mTIMER_INTERVAL_MAX = 30000
    Private mTIMER_INTERVAL_CLICK = 30000
    Private mTIMER_INTERVAL_MIN = 1000
    ''' <summary>
    ''' Set by a single click on the computer name; the next tick then only re-lowers the window and
    ''' resets the interval instead of doing a full refresh.
    ''' </summary>
    Private mClickCompName As Boolean = False
    Private mComputerName As String = basComm.pGetComputerName()
    ''' <summary>
    ''' Log root folder name, "log" plus the computer name, created under the application path.
    ''' </summary>
    Private mFolerLogServer As String = "log" & basComm.pGetComputerName()

    ''' <summary>
    ''' Rolling history read by PutGraph and written by SetMemoryDiskInfo.
    ''' </summary>
    Private minfMem As minfMemHistory

    Private Declare Function MciSendString Lib "winmm.dll" Alias "mciSendStringA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpszCommand As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByRef lpszReturnString As String, ByVal cchReturn As Integer, ByVal hwndCallback As Integer) As Integer
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    ''' <summary>
    ''' One memory sample. For physical memory both fields are in bytes; for swap, SetMemoryDiskInfo
    ''' stores dblMax in MB and dblFree in bytes.
    ''' </summary>
    Public Structure minfMemory
        Dim dblFree As Double
        Dim dblMax As Double
    End Structure

    ''' <summary>
    ''' Parallel arrays sized 0..intMaxCount, one slot per sample. intCount is the index of the
    ''' newest sample and is -1 while empty. Every array must be shifted together so that index i
    ''' refers to the same moment in each series.
    ''' </summary>
    Public Structure minfMemHistory
        Dim intCount As Integer
        Dim intMaxCount As Integer
        Dim infMem() As minfMemory
        Dim infSwap() As minfMemory
        Dim dblCpuUsage() As Double, dblDiskUsage() As Double
        Dim dblNetSendPar() As Double
        Dim dblNetReceivedPar() As Double
        Dim dblNetSendMB() As Double
        Dim dblNetReceivedMB() As Double
    End Structure

    ''' <summary>
    ''' Persists the window position and the ini settings on close, and releases the CPU counter
    ''' first.
    ''' </summary>
    Private Sub frmWallPaperPcInfo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' A duplicate instance exits without saving, so the first instance's stored position and
        ' settings stay intact.
        If bolDouble = False Then
            pRetVal = pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False)
            mbolinfCpu = False
            Try
                minfCPU.Close()
            Catch ex As Exception
            End Try
            minfCPU.Dispose()
            GetSaveFormControlSetting(eGetSave.eSave)
        End If
    End Sub

    ''' <summary>
    ''' Initialises the form: single-instance check, position restore, static labels, the first
    ''' samples, autostart state, colours, history buffers and the log folder. The form height is
    ''' computed last and then stored as mHEIGHT_MIN.
    ''' </summary>
    Private Sub frmWallPaperPcInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PanShoutDown.Visible = False
        ' More than one process with this name means another copy is running; this one marks
        ' itself and asks the application to exit.
        If Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1 Then
            'Double check
            bolExit = True
            bolDouble = True
            Application.Exit()
        End If
        Timer1.Stop()
        Dim rect As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' Restores the saved form position. On failure the form is centred horizontally and placed
        ' at the default top.
        pRetVal = pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False)
        If pRetVal = eRetCode.failed Then
            Me.Top = mHEIGHT_MIN
            Me.Left = CInt((rect.Width - Me.Width) / 2)
        Else
            ' Recentres a saved position that would leave the form mostly off the right edge. For
            ' example, with a 300 px wide form on a 1920 px screen, any Left above 1590 is reset.
            If Me.Left > pGetScreenWidth() - (Me.Width * 1.1) Then
                Me.Left = CInt((rect.Width - Me.Width) / 2)
            End If
            If Me.Top < 0 Then
                Me.Top = mHEIGHT_MIN
            End If
        End If
        ' Reads the ini settings before any sampling, because SetMemoryDiskInfo relies on
        ' lblNicName.Text to pick the network adapter.
        GetSaveFormControlSetting(eGetSave.eGet)

        ' The share list overlays the memory label area and stays hidden until CmdShare toggles
        ' it.
        LstShare.Left = lblMemory.Left
        LstShare.Top = lblMemory.Top
        LstShare.Visible = False
        lblMessage.Visible = False
        Me.objToolTip.SetToolTip(Me.lblOSversion, "version:" & pGetAppVersion)
        lblCompName.Text = System.Environment.MachineName
        lblUserName.Text = System.Environment.UserName
        lblIpAddress.Text = pGetIpAddress()
        lblOSversion.Text = pGetOSVersion(eOsVersion.win2000)
        lblOSversion.Height = lblUserName.Height
        SetMemoryDiskInfo()
        SetDriveInfo()
        Timer1.Enabled = True
        ' The caption reflects the current registry state, so the first click on CmdStartUp
        ' performs the opposite action.
        pRetVal = pChkRegKey2AutoStart()
        If pRetVal = eRetCode.failed Then
            CmdStartUp.Text = mMSG_SETSTARTUP
        Else
            CmdStartUp.Text = mMSG_UNSTARTUP
        End If
        Call SetColor()
        ' Places the countdown panel slightly above centre. For example, a 400 px form and a 100
        ' px panel give Top = 300 / 2.5 = 120.
        PanShoutDown.Top = CInt((Me.Height - PanShoutDown.Height) / 2.5)
        PanShoutDown.Left = CInt((Me.Width - PanShoutDown.Width) / 2)

        lblTime.Text = basComm.pGetSyetemUpTime
        Timer1.Interval = mTIMER_INTERVAL_DEFAULT
        ' Allocates 60 slots (0..59) per series and marks the history as empty, so the first
        ' sample lands in slot 0.
        With minfMem
            .intMaxCount = 59
            .intCount = -1
            ReDim .infMem(.intMaxCount)
            ReDim .infSwap(.intMaxCount)
            ReDim .dblCpuUsage(.intMaxCount)
            ReDim .dblDiskUsage(.intMaxCount)
            ReDim .dblNetReceivedPar(.intMaxCount)
            ReDim .dblNetSendPar(.intMaxCount)
            ReDim .dblNetReceivedMB(.intMaxCount)
            ReDim .dblNetSendMB(.intMaxCount)
        End With
        ' PutGraph draws into this bitmap via Graphics.FromImage, so the bitmap must exist before
        ' the first graph call.
        PicG.Image = New Bitmap(PicG.Width, PicG.Height)
        ' The Hyper-V buttons and the NIC name label are shown only when the current user name
        ' contains a fixed substring.
        If basComm.pGetUserName().ToLower.IndexOf("aldafen") >= 0 Then
            CmdHyperOff.Visible = True
            lblNicName.Visible = True
        Else
            CmdHyperOff.Visible = False
            lblNicName.Visible = False
        End If
        CmdHyperOn.Visible = CmdHyperOff.Visible
        If CmdHyperOn.Visible = True Then
            ' The form height ends just below the graph; when the Hyper-V buttons are shown, one
            ' extra button height is added for them.
            Me.Height = PicG.Top + PicG.Height + (lblReceived.Height / 2) + CmdHyperOn.Height
        Else
            Me.Height = PicG.Top + PicG.Height + (lblReceived.Height / 2)
        End If
        ' The log-related controls are hidden; their values still come from the ini file and still
        ' drive PutFileLog and DelFileLogFolder.
        txtMonthNum.Visible = False : ChkFileLog.Visible = False
        lblPrevDelDay.Visible = False
        ' Creates the log root folder up front, so CmdOpenLogFolder has a folder to open even
        ' before the first log write.
        pCreateFolder(pAdd_PathFileNet(pGetAppPath(), mFolerLogServer))
        ' From here on mHEIGHT_MIN is the base height used as the resize threshold.
        mHEIGHT_MIN = Me.Height
    End Sub

    ''' <summary>
    ''' Sends the window to the bottom of the z-order, takes another sample and starts the timer.
    ''' </summary>
    Private Sub frmWallPaperPcInfo_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        pSetWindowPos2Low(Me.Handle, True)
        SetMemoryDiskInfo()
        Timer1.Start()
        ' When a NIC is configured, extra samples are taken so the graph has line segments to
        ' draw, and one tick is run at once instead of waiting 15 s.
        If Me.lblNicName.Text.Length <> 0 Then
            SetMemoryDiskInfo() : SetMemoryDiskInfo()
            Timer1_Tick(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Periodic refresh. It also drives the shutdown countdown and writes a log row. Ticks that
    ''' arrive while mbolRun is set are ignored.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If mbolRun = False Then
            Try
                ' Consumes a pending single click: only re-lowers the window and switches to the
                ' 30 s interval, without refreshing any data.
                If mClickCompName = True Then
                    pSetWindowPos2Low(Me.Handle, True)
                    Timer1.Interval = mTIMER_INTERVAL_MAX
                    mClickCompName = False
                Else
                    ' The timer is disabled during GetPcInfo so a slow sample cannot overlap the
                    ' next tick. Redraw is suspended so the labels update together.
                    Timer1.Enabled = False
                    LstShare.Visible = False
                    pControlRedrawOff(Me)
                    mbolRun = True
                    GetPcInfo()
                    pControlRedrawOn(Me)
                    mbolRun = False
                    ' A log row is written only after GetPcInfo, so it records the values just
                    ' shown.
                    If ChkFileLog.Checked = True Then
                        PutFileLog()
                    End If
                    Timer1.Enabled = True
                End If
                If PanShoutDown.Visible = True Then
                    ' lblTimeShoutDown holds the target time as text set by CmdLogOutTime_Click;
                    ' CDate parses it back for comparison.
                    If CDate(lblTimeShoutDown.Text) < Now Then
                        ' Hiding the panel ends the countdown, so the batch runs only once.
                        PanShoutDown.Visible = False
                        If CmdLogOut.Text.ToLower = "r" Then
                            basComm.pOSRebootBat()
                        Else
                            basComm.pOSShoutDownBat()
                        End If
                    Else
                        ' Remaining seconds until the target. For example, a target at 10:05:00
                        ' checked at 10:04:30 gives 30.
                        Dim iDiff As Integer = DateDiff(DateInterval.Second, Now, CDate(lblTimeShoutDown.Text))
                        lblTimeLast.Text = iDiff.ToString & "秒後"
                    End If
                End If
            Catch ex As Exception
            Finally
                ' The timer, the busy flag and redraw are restored even if a step above throws.
                ' Without this, a failure would stop all refreshing.
                If mbolRun = True Then pControlRedrawOn(Me) : mbolRun = False
                Timer1.Enabled = True
            End Try
        End If
    End Sub

    Private Sub CmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEnd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Toggles autostart registration depending on the button caption. Removal asks for
    ''' confirmation, and the caption changes only when the registry call succeeds.
    ''' </summary>
    Private Sub CmdStartUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStartUp.Click
        Dim msg As String : msg = "レジストリ登録に失敗しました."
        If CmdStartUp.Text = mMSG_SETSTARTUP Then
            pRetVal = pREGSet2AutoRun()
            If pRetVal = eRetCode.successful Then
                CmdStartUp.Text = mMSG_UNSTARTUP
            Else
                MsgBox(msg, MsgBoxStyle.Critical, "確認")
            End If
        Else
            If MsgBox("自動起動を解除します.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then
                pRetVal = pREGDel2AutoRun()
                If pRetVal = eRetCode.successful Then
                    CmdStartUp.Text = mMSG_SETSTARTUP
                Else
                    msg = "レジストリ登録削除に失敗しました."
                    MsgBox(msg, MsgBoxStyle.Critical, "確認")
                End If
            End If
        End If
        pSetWindowPos2Low(Me.Handle, True)
    End Sub

    ''' <summary>
    ''' Toggles the share list over the memory area. The timer is stopped while the list is rebuilt
    ''' and restarted afterwards.
    ''' </summary>
    Private Sub CmdShare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdShare.Click
        Dim msg As String, infShares As Dictionary(Of String, String)
        ' GetPcInfo runs before the toggle, so SetDriveInfo may resize the form first.
        GetPcInfo()
        Timer1.Stop()
        LstShare.Visible = Not LstShare.Visible()
        If LstShare.Visible = False Then
            ' When the list is hidden again, the height recorded after the first drive layout is
            ' restored, but only if it exceeds the base height.
            If mFormHeight > mHEIGHT_MIN Then
                Me.Height = mFormHeight
            End If
            pSetWindowPos2Low(Me.Handle, True)
            SetMemoryDiskInfo()
        Else    '共有を表示
            msg = ""
            infShares = GetSharedResources()
            LstShare.BringToFront()
            LstShare.Items.Clear()
            For Each kvp As KeyValuePair(Of String, String) In infShares
                ' Pads each share name to 10 characters so the paths line up in the list, for
                ' example "C$        : C:\".
                msg = basComm.pAddRightSpace(kvp.Key, 10) & " : " & kvp.Value
                LstShare.Items.Add(msg)
            Next
            LstShare.Visible = True
        End If
        Timer1.Start()
    End Sub

    Private Sub CmdColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdColor.Click
        OpenSettingForm()
    End Sub

    ''' <summary>
    ''' Defers the refresh: the next tick handles the click flag instead of sampling, and the
    ''' interval becomes 30 s.
    ''' </summary>
    Private Sub lblCompName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCompName.Click
        If mClickCompName = True Then Exit Sub
        mClickCompName = True
        Timer1.Interval = mTIMER_INTERVAL_CLICK
    End Sub

    ''' <summary>
    ''' Forces an immediate refresh. It is skipped if one is already running, and the timer and busy
    ''' flag are restored even if GetPcInfo throws.
    ''' </summary>
    Private Sub lblCompName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCompName.DoubleClick
        If mbolRun = True Then Exit Sub
        mbolRun = True
        Timer1.Enabled = False
        LstShare.Visible = False
        Try
            GetPcInfo()
        Finally
            Timer1.Enabled = True
            mbolRun = False
        End Try
    End Sub

    ''' <summary>
    ''' Records the grab point inside the label for dragging the borderless form.
    ''' </summary>
    Private Sub lblCompName_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCompName.MouseDown
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            mMousePoint = New Point(e.X, e.Y)
            Timer1.Interval = mTIMER_INTERVAL_MAX
        End If
    End Sub

    Private Sub lblCompName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCompName.MouseMove
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            ' Moves the form by the mouse's offset from the grab point. For example, grabbed at
            ' (5,5) and now at (15,8), the form shifts by (10,3).
            Me.Left = Me.Left + (e.X - mMousePoint.X)
            Me.Top = Me.Top + (e.Y - mMousePoint.Y)
            ' The form is raised while dragging; the next refresh or setting change lowers it
            ' again.
            pSetWindowPos2TopFocus(Me.Handle)
            Timer1.Interval = mTIMER_INTERVAL_CLICK
        End If
    End Sub

    ''' <summary>
    ''' Hiding the panel is what stops the countdown, because Timer1_Tick checks the target time
    ''' only while the panel is visible.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        PanShoutDown.Visible = False
        Timer1.Interval = mTIMER_INTERVAL_MAX
    End Sub

    Private Sub CmdHyperOff_Click(sender As Object, e As EventArgs) Handles CmdHyperOff.Click
        If MsgBox("HyperVをOffにします." & vbCrLf & "再起動します.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") = MsgBoxResult.Yes Then
            ' Passing True makes executeHyperVbat write the "off" command into HyperVOn.bat.
            Call executeHyperVbat(True)
        End If
    End Sub

    Private Sub CmdHyperOn_Click(sender As Object, e As EventArgs) Handles CmdHyperOn.Click
        If MsgBox("HyperVをOnにします." & vbCrLf & "再起動します.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") = MsgBoxResult.Yes Then
            Call executeHyperVbat(False)
        End If
    End Sub

    ''' <summary>
    ''' Opens the Control Panel; a launch failure is ignored.
    ''' </summary>
    Private Sub CmdControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdControl.Click
        Try
            Process.Start("control")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CmdOpenLogFolder_Click(sender As Object, e As EventArgs) Handles CmdOpenLogFolder.Click
        Call basFile.pOpenExploer(pAdd_PathFileNet(pGetAppPath(), mFolerLogServer))
    End Sub
    Private Sub CmdTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTask.Click
        Try
            Process.Start("taskmgr.exe")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the colour dialog modally below the form and pauses sampling while it is open.
    ''' pChangeData is cleared first and checked afterwards, so colours are reapplied and settings
    ''' saved only when the dialog reports a change.
    ''' </summary>
    Private Sub OpenSettingForm()
        Dim objfrm As New frmColor
        Timer1.Stop()
        pChangeData = False
        objfrm.StartPosition = FormStartPosition.Manual
        ' The dialog's left edge is at the form's horizontal centre and its top at the form's
        ' bottom edge.
        objfrm.Left = CInt(Me.Left + (Me.Width / 2))
        objfrm.Top = Me.Top + Me.Height
        objfrm.lblSample.BackColor = lblCompName.BackColor
        objfrm.lblSample.ForeColor = lblCompName.ForeColor
        objfrm.TxtNum.Text = CmdLogOutTime.Text
        objfrm.ShowDialog()
        objfrm.Dispose()
        If pChangeData = True Then
            SetColor()
            GetSaveFormControlSetting(eGetSave.eSave)
        End If
        pSetWindowPos2Low(Me.Handle, True)
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Writes a two-line batch that sets hypervisorlaunchtype through bcdedit, runs it elevated and
    ''' then reboots. True writes "off" into HyperVOn.bat; False writes "auto" into HyperVOff.bat.
    ''' </summary>
    Private Sub executeHyperVbat(ByVal bolOn As Boolean)
        Dim pathName As String = pGetAppPath()
        Dim exePath As String = "", sCmd As String = "C:\Windows\System32\bcdedit.exe /set hypervisorlaunchtype"
        Dim exeArguments As String = ""
        If bolOn = True Then
            exePath = "HyperVOn.bat"
            sCmd = sCmd & " off"
        Else
            exePath = "HyperVOff.bat"
            sCmd = sCmd & " auto"
        End If
        exePath = pAdd_PathFile(pathName, exePath)
        ' The batch is created only when missing, so an existing file is run unchanged even if the
        ' command text here differs.
        If pChk_File(exePath) = eRetCode.failed Then
            '作成
            Try
                Dim sw6 As New IO.StreamWriter(exePath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                sw6.WriteLine("@echo on")
                sw6.WriteLine(sCmd)
                sw6.Close()
            Catch ex6 As Exception

            End Try
        End If
        ' Checked again after the write attempt, because a failed write is silently ignored above.
        If pChk_File(exePath) = eRetCode.failed Then
            Call MsgBox("指定のファイルが存在しません.", MsgBoxStyle.Critical, "確認") : Exit Sub
        End If
        Try
            ' A reboot is requested right after the elevated launch; an exception from either call
            ' is shown in a message box.
            pExecuteElevated(exePath, exeArguments, Nothing, True)
            pOSReboot()
        Catch ex As Exception
            Call MsgBox("処理エラーが発生しました." & " " & ex.Message & "のエラーがありました.", MsgBoxStyle.Critical, "確認")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one drive row: size, free and letter labels, each copied in style from the C-drive
    ''' labels. The row is placed below rTop plus one label height and the spacing intInterVal. rTop
    ''' is then moved to the new row and rCount counts the rows added.
    ''' </summary>
    Private Sub AddDriveName2Control(ByVal strDrvName As String, ByVal lngDrvSpace As Long, ByVal lngFreeSpace As Long, ByVal intInterVal As Integer, ByRef rCount As Integer, ByRef rTop As Integer)
        ' Names are lowercased, for example "lbldrvspaced" for drive D.
        Dim ctlName As String = LCase("lbldrv" & strDrvName)
        Dim ctlNameSpace As String = LCase("lbldrvspace" & strDrvName)
        Dim ctlNameFree As String = LCase("lbldrvfree" & strDrvName)
        Dim ctlSpace As New Label
        Dim ctlFree As New Label
        Dim ctlDrv As New Label
        Dim lngTop As Integer = 0
        Try
            rCount = rCount + 1
            ctlSpace.Name = ctlNameSpace
            ctlSpace.BackColor = lblCDrv.BackColor
            ctlSpace.BorderStyle = lblCDrv.BorderStyle
            ctlSpace.ForeColor = lblCDrv.ForeColor
            ctlSpace.Width = lblCDrv.Width
            ctlSpace.Height = lblCDrv.Height
            ' The "ADD" tag marks dynamic labels: SetDriveInfo removes them before rebuilding, and
            ' SetColor recolours any control that has a tag.
            ctlSpace.Tag = "ADD"
            ctlSpace.Font = lblCDrv.Font
            ctlSpace.TextAlign = lblCDrv.TextAlign
            ' For example, rTop 200, label height 20 and spacing 8 place the row at 228.
            ctlSpace.Top = rTop + lblCDrv.Height + intInterVal
            ctlSpace.Left = lblCDrv.Left

            ' Bytes to GB with one decimal. For example, 500,107,862,016 bytes becomes "465.8 GB".
            ctlSpace.Text = Format(lngDrvSpace / (1024 * 1024 * 1024), "#,##0.0") & " GB"
            ctlSpace.Visible = True

            Me.Controls.Add(ctlSpace)

            ctlFree.Name = ctlNameFree
            ctlFree.BackColor = lblCDrvFree.BackColor
            ctlFree.BorderStyle = lblCDrvFree.BorderStyle
            ctlFree.ForeColor = lblCDrvFree.ForeColor
            ctlFree.Width = lblCDrvFree.Width
            ctlFree.Height = lblCDrvFree.Height
            ctlFree.Tag = "ADD"
            ctlFree.Font = lblCDrvFree.Font
            ctlFree.TextAlign = lblCDrvFree.TextAlign
            ctlFree.Top = rTop + lblCDrvFree.Height + intInterVal
            ctlFree.Left = lblCDrvFree.Left

            ctlFree.Text = Format(lngFreeSpace / (1024 * 1024 * 1024), "#,##0.0") & " GB"
            ctlFree.Visible = True
            ' The bottom of this row plus the spacing becomes the form height candidate checked at
            ' the end.
            lngTop = ctlFree.Top + ctlFree.Height + intInterVal

            Me.Controls.Add(ctlFree)
            ' rTop advances to this row, so the next drive is stacked below it.
            rTop = ctlSpace.Top

            ctlDrv.Name = ctlName
            ctlDrv.BackColor = lblDrvC.BackColor
            ctlDrv.BorderStyle = lblDrvC.BorderStyle
            ctlDrv.ForeColor = lblDrvC.ForeColor
            ctlDrv.Width = lblDrvC.Width
            ctlDrv.Height = lblDrvC.Height
            ctlDrv.Tag = "ADD"
            ctlDrv.Font = lblDrvC.Font
            ctlDrv.TextAlign = lblDrvC.TextAlign
            ctlDrv.Top = ctlSpace.Top
            ctlDrv.Left = lblDrvC.Left
            ctlDrv.Text = strDrvName
            ctlDrv.Visible = True
            Me.Controls.Add(ctlDrv)

            ' Letters D to Z get a double-click handler; A, B and any other name get none.
            Select Case strDrvName
                Case "D"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvD_DoubleClick
                Case "E"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvE_DoubleClick
                Case "F"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvF_DoubleClick
                Case "G"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvG_DoubleClick
                Case "H"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvH_DoubleClick
                Case "I"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvI_DoubleClick
                Case "J"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvJ_DoubleClick
                Case "K"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvK_DoubleClick
                Case "L"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvL_DoubleClick
                Case "M"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvM_DoubleClick
                Case "N"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvN_DoubleClick
                Case "O"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvO_DoubleClick
                Case "P"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvP_DoubleClick
                Case "Q"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvQ_DoubleClick
                Case "R"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvR_DoubleClick
                Case "S"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvS_DoubleClick
                Case "T"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvT_DoubleClick
                Case "U"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvU_DoubleClick
                Case "V"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvV_DoubleClick
                Case "W"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvW_DoubleClick
                Case "X"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvX_DoubleClick
                Case "Y"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvY_DoubleClick
                Case "Z"
                    AddHandler ctlDrv.DoubleClick, AddressOf lblDrvZ_DoubleClick
            End Select
        Catch ex As Exception
            ' A failure undoes the count, but any labels already added stay on the form.
            rCount = rCount - 1
        End Try
        ' The form grows to fit the new row only when that exceeds the base height.
        If lngTop > mHEIGHT_MIN Then
            Me.Height = lngTop
        End If
    End Sub

    ''' <summary>
    ''' Opens the drive in Explorer. The letter comes from pIn2String of the label text, and an
    ''' empty result does nothing.
    ''' </summary>
    Private Sub lblDrvC_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDrvC.DoubleClick
        Dim sDrive As String
        sDrive = pIn2String(lblDrvC.Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call basFile.pOpenExploer(sDrive & ":\")
    End Sub

    ''' <summary>
    ''' Same as the C handler but reads the sender label, since these labels are created at run
    ''' time; the remaining letter handlers below are identical.
    ''' </summary>
    Private Sub lblDrvD_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvE_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvF_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvG_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvH_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvI_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvJ_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvK_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvL_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvM_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvN_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvO_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvP_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvQ_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvR_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvS_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvT_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvU_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvV_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvW_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvX_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvY_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub
    Private Sub lblDrvZ_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sDrive As String
        sDrive = pIn2String(DirectCast(sender, Label).Text, False, "")
        If sDrive.Length = 0 Then Exit Sub
        Call pOpenExploer(sDrive & ":\")
    End Sub

    ''' <summary>
    ''' Applies the saved back and fore colours to every top-level control with a non-empty Tag, the
    ''' dynamic drive labels among them. Nothing changes if the saved colours cannot be read.
    ''' </summary>
    Private Sub SetColor()
        Dim objForeColor As New Color, objBackColor As New Color
        Dim ctlWk As Control = Nothing, enumCtrls As System.Collections.IEnumerator
        pRetVal = pGetSaveColor(eGetSave.eGet, objBackColor, objForeColor)
        If pRetVal = eRetCode.successful Then
            enumCtrls = Me.Controls.GetEnumerator
            Do While enumCtrls.MoveNext()
                ctlWk = DirectCast(enumCtrls.Current, Control)
                If Not IsNull(ctlWk.Tag, True) Then
                    ctlWk.BackColor = objBackColor
                    ctlWk.ForeColor = objForeColor
                End If
            Loop
            ' These graph legend labels have their back colour set explicitly; their fore colours
            ' are what PutGraph uses as the line colours.
            lblMemoryFree.BackColor = objBackColor
            lblACPU.BackColor = objBackColor : lblADisk.BackColor = objBackColor
            lblReceived.BackColor = objBackColor : lblSend.BackColor = objBackColor
            LstShare.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the drive area: removes earlier dynamic labels, fills the C-drive labels, then adds
    ''' one row per other fixed drive, spaced by the gap found between the memory label and the C
    ''' label.
    ''' </summary>
    Private Sub SetDriveInfo()
        Dim ctlCon As Control
        Dim drives() As System.IO.DriveInfo = System.IO.DriveInfo.GetDrives()
        Dim strDrvName As String = ""
        Dim longTotal As Long = 0
        ' This gap between the memory label's bottom and the C label's top is reused as the
        ' spacing between drive rows.
        Dim intKStart As Integer = lblCDrv.Top - (lblMemory.Top + lblMemory.Height)
        Dim intKCount As Integer = 0, intKTop As Integer = lblCDrv.Top
        Dim intCount As Integer = -1
        Dim enumCtrls As System.Collections.IEnumerator
        ' A copy is enumerated, so removing a label does not skip the one after it.
        enumCtrls = New ArrayList(Me.Controls).GetEnumerator
        Do While enumCtrls.MoveNext()
            ctlCon = DirectCast(enumCtrls.Current, Control)
            intCount = intCount + 1
            ' Only Label controls tagged "add" (any case) are removed and disposed; designer
            ' labels have other or empty tags.
            If ctlCon.GetType.Name = "Label" Then
                If LCase(ctlCon.Tag) = "add" Then
                    Me.Controls.Remove(ctlCon)
                    ctlCon.Dispose()
                End If
            End If
        Loop
        Try
            For Each objDrv In drives
                ' The first character of the root name, for example "D:\" gives "D".
                strDrvName = Mid(objDrv.Name, 1, 1)
                pRetVal = basFile.pDriveExists(strDrvName)
                If pRetVal <> basComm.eRetCode.failed Then
                    ' Only fixed drives are shown; removable, network, optical, RAM and unknown
                    ' drives match empty cases.
                    Select Case objDrv.DriveType
                        Case System.IO.DriveType.Unknown
                        Case System.IO.DriveType.NoRootDirectory
                        Case System.IO.DriveType.Removable
                        Case System.IO.DriveType.Network
                        Case System.IO.DriveType.CDRom
                        Case System.IO.DriveType.Ram
                        Case System.IO.DriveType.Fixed
                            If strDrvName = "C" Then
                                longTotal = objDrv.TotalSize
                                lblCDrv.Text = Format(longTotal / (1024 * 1024 * 1024), "#,##0.0") & " GB"
                                longTotal = objDrv.AvailableFreeSpace
                                lblCDrvFree.Text = Format(longTotal / (1024 * 1024 * 1024), "#,##0.0") & " GB"
                            Else
                                ' Each drive is tried on its own, so one whose size cannot be read
                                ' is skipped without stopping the rest.
                                Try
                                    longTotal = objDrv.TotalSize
                                    AddDriveName2Control(strDrvName, objDrv.TotalSize, objDrv.AvailableFreeSpace, intKStart, intKCount, intKTop)
                                Catch ex As Exception
                                End Try
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
        End Try
        ' Only the first layout's height is recorded; later rebuilds do not change it.
        If mFormHeight = 0 Then
            mFormHeight = Me.Height
        End If
    End Sub

    '20140108 Performance Counter の [_Total] からCPU/Diskの平均値を"%"で取得する

    Private Sub SetMemoryDiskInfo()
        ' Takes one sample: memory and swap labels, CPU and disk percentages, and traffic of the
        ' chosen adapter. The sample is appended to minfMem, shifting out the oldest when full,
        ' and then PutGraph redraws. When traffic cannot be matched to a configured NIC, the
        ' settings dialog is opened after a warning.
        Dim infMem As minfMemory = Nothing, infSwap As minfMemory = Nothing, infNet As pinfNetworkVolume = Nothing, infNetRet As pinfNetworkVolume = Nothing
        Dim listInfNet As IList = New List(Of pinfNetworkVolume)
        Dim bolNic As Boolean = False, intCpuUsage As Integer = 0, intDiskUsage As Integer = 0
        Dim ii As Integer = 0
        Dim strNicName As String = lblNicName.Text, bolNicMessage As Boolean = False, strMessage As String = ""
        Try
            infMem.dblMax = My.Computer.Info.TotalPhysicalMemory
            ' Bytes to MB without decimals. For example, 17,179,869,184 bytes becomes "16,384 MB".
            lblMemory.Text = Format(infMem.dblMax / (1024 * 1024), "#,##0") & " MB"
            infMem.dblFree = My.Computer.Info.AvailablePhysicalMemory
            lblMemoryFree.Text = Format(infMem.dblFree / (1024 * 1024), "#,##0") & " MB"

            ' Swap size is stored in MB here, so the GB branch divides only by 1024.
            infSwap.dblMax = My.Computer.Info.TotalVirtualMemory / (1024 * 1024)
            ' 9999 MB and up is shown in GB. For example, 20,480 MB becomes "20 GB".
            If infSwap.dblMax > 9999 Then
                '10GB以上
                lblSwapSize.Text = Format(infSwap.dblMax / 1024, "#,##0") & " GB"
                infSwap.dblFree = My.Computer.Info.AvailableVirtualMemory
                lblSwapFreeSize.Text = Format(infSwap.dblFree / (1024 * 1024 * 1024), "#,##0") & " GB"
            Else
                lblSwapSize.Text = Format(infSwap.dblMax, "#,##0") & " MB"
                infSwap.dblFree = My.Computer.Info.AvailableVirtualMemory
                lblSwapFreeSize.Text = Format(infSwap.dblFree / (1024 * 1024), "#,##0") & " MB"
            End If
            ' The index advances before the full-buffer check below, so it can briefly reach
            ' intMaxCount + 1.
            minfMem.intCount = minfMem.intCount + 1

            ' Integer variables round the Double results to whole percent with banker's rounding,
            ' for example 12.5 becomes 12, so the "0.0" labels always end in .0.
            intCpuUsage = GetPerformance2CPUUsagePar() : intDiskUsage = GetPerformance2DiskUsagePar()

            listInfNet = pGetNetDataVolume()
            ' With exactly one adapter its name is used and stored as the only pNicName entry.
            ' With several, pNicName is filled once with all names, presumably for selection
            ' elsewhere.
            If listInfNet.Count = 1 Then
                infNet = CType(listInfNet.Item(0), pinfNetworkVolume)
                strNicName = infNet.strNicName
                ReDim pNicName(0) : pNicName(0) = strNicName
            ElseIf IsNothing(pNicName) Then
                ReDim pNicName(listInfNet.Count - 1)
                For ii = 0 To listInfNet.Count - 1
                    infNet = CType(listInfNet.Item(ii), pinfNetworkVolume)
                    pNicName(ii) = infNet.strNicName
                Next
            End If
            ' Once the buffer is full (intCount 60 > 59), the index is clamped to 59 and every
            ' series moves left by one, dropping slot 0 so the new sample goes into slot 59.
            If minfMem.intMaxCount < minfMem.intCount Then
                minfMem.intCount = minfMem.intMaxCount
                For ii = 0 To minfMem.intMaxCount - 1
                    minfMem.infMem(ii) = minfMem.infMem(ii + 1)
                    minfMem.infSwap(ii) = minfMem.infSwap(ii + 1)
                    minfMem.dblCpuUsage(ii) = minfMem.dblCpuUsage(ii + 1)
                    minfMem.dblDiskUsage(ii) = minfMem.dblDiskUsage(ii + 1)

                    minfMem.dblNetReceivedPar(ii) = minfMem.dblNetReceivedPar(ii + 1)
                    minfMem.dblNetSendPar(ii) = minfMem.dblNetSendPar(ii + 1)
                    minfMem.dblNetReceivedMB(ii) = minfMem.dblNetReceivedMB(ii + 1)
                    minfMem.dblNetSendMB(ii) = minfMem.dblNetSendMB(ii + 1)
                Next
            End If
            minfMem.infMem(minfMem.intCount) = infMem
            minfMem.infSwap(minfMem.intCount) = infSwap
            minfMem.dblCpuUsage(minfMem.intCount) = intCpuUsage
            minfMem.dblDiskUsage(minfMem.intCount) = intDiskUsage
            ' With no NIC name but adapters present, a warning is flagged; the message is shown
            ' after the Try so that an exception does not suppress it.
            If strNicName = "" Then
                If listInfNet.Count = 0 Then
                Else
                    bolNicMessage = True
                End If
            Else
                ' A single adapter is used whatever its name; among several, only the one whose
                ' name matches exactly is used.
                If listInfNet.Count = 1 Then
                    infNetRet = CType(listInfNet.Item(0), pinfNetworkVolume)
                    bolNic = True
                Else
                    For ii = 0 To listInfNet.Count - 1
                        infNet = CType(listInfNet.Item(ii), pinfNetworkVolume)
                        If infNet.strNicName = strNicName Then
                            infNetRet = infNet
                            bolNic = True
                            Exit For
                        End If
                    Next
                End If
                ' Network slots are written only when an adapter was matched; otherwise this slot
                ' keeps its previous contents.
                If bolNic = True Then
                    minfMem.dblNetReceivedPar(minfMem.intCount) = infNetRet.dblReceivedPercent
                    minfMem.dblNetSendPar(minfMem.intCount) = infNetRet.dblSendPercent
                    minfMem.dblNetReceivedMB(minfMem.intCount) = infNetRet.dblReceivedMB
                    minfMem.dblNetSendMB(minfMem.intCount) = infNetRet.dblSendMB
                End If
            End If
            Call PutGraph()
        Catch ex As Exception
        End Try
        ' The warning and dialog appear on every sample until a NIC name is set.
        If bolNicMessage = True Then
            strMessage = "トラフィックを計測するNICを設定してください."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Call OpenSettingForm()
        End If
    End Sub

    ''' <summary>
    ''' Lists shares from WMI Win32_Share as name to path. A query error, or a duplicate name
    ''' rejected by Dictionary.Add, ends the loop and returns what was collected so far.
    ''' </summary>
    Private Function GetSharedResources() As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)
        Try
            Dim mc As New ManagementClass("Win32_Share")
            For Each mo As ManagementObject In mc.GetInstances()
                dict.Add(CStr(mo("Name")), CStr(mo("Path")))
            Next mo
        Catch ex As Exception
        End Try
        Return dict
    End Function

    Private Sub PutGraph()
        Dim intLetS As Integer = 0
        Dim sngWk As Double = 0
        ' Horizontal step per sample is width / 59. For example, a 295 px wide box gives 5 px
        ' between points.
        Dim dblPicUnitX As Double = PicG.Width / minfMem.intMaxCount, dblPicUnitY1 As Double = 0, dblPicY2 As Double = PicG.Height
        Dim objGraph As Graphics = Graphics.FromImage(PicG.Image)
        Dim objPenBase As New Pen(Color.Blue, 1)
        Dim objPenCPU As New Pen(Color.Red, 1)
        Dim objPenDisk As New Pen(Color.White, 1)
        Dim objPenReceived As New Pen(Color.Blue, 2)
        Dim objPenSend As New Pen(Color.Blue, 2)
        Dim intSy As Integer = 0, intSy1 As Integer = 0, intSx As Integer = 0, intSx1 As Integer = 0
        Dim objPointFrom As New Point(0, 10), objPointTo As New Point(10, 0)
        ' With no samples, nothing is drawn; the pens and graphics are still disposed and the box
        ' invalidated.
        If minfMem.intCount = -1 Then
        Else
            ' The vertical scale comes from slot 0's larger maximum; the graph is not drawn if
            ' both maxima are zero.
            If minfMem.infSwap(0).dblMax = 0 And minfMem.infMem(0).dblMax = 0 Then
            Else
                If minfMem.infSwap(0).dblMax > minfMem.infMem(0).dblMax Then
                    sngWk = minfMem.infSwap(0).dblMax
                Else
                    sngWk = minfMem.infMem(0).dblMax
                End If
                dblPicUnitY1 = PicG.Height / sngWk
                objGraph.FillRectangle(Brushes.Black, 0, 0, PicG.Width, PicG.Height)
                '線種を設定
                objPenBase.Dispose() : objPenBase = New Pen(Color.Gray, 1)

                ' A vertical grid line every 4 samples: 0, 4, … 56, giving 15 lines.
                For intLetS = 0 To minfMem.intMaxCount Step 4
                    intSx = intLetS * dblPicUnitX
                    objPointFrom = New Point(intSx, 0)
                    objPointTo = New Point(intSx, dblPicY2)

                    objGraph.DrawLine(objPenBase, objPointFrom, objPointTo)
                Next

                objPenBase.Dispose() : objPenCPU.Dispose() : objPenDisk.Dispose() : objPenSend.Dispose() : objPenReceived.Dispose()
                ' Line colours are taken from the legend labels' fore colours, so the colours
                ' shown in the legend match the lines.
                objPenBase = New Pen(lblMemoryFree.ForeColor(), 1) : objPenCPU = New Pen(lblACPU.ForeColor(), 1)
                objPenDisk = New Pen(lblADisk.ForeColor(), 1) : objPenSend = New Pen(lblSend.ForeColor(), 1)
                objPenReceived = New Pen(lblReceived.ForeColor(), 1)
                ' The labels show the newest sample, which is also what PutFileLog writes.
                lblACPU.Text = Format(minfMem.dblCpuUsage(minfMem.intCount), "0.0") & "%"
                lblADisk.Text = Format(minfMem.dblDiskUsage(minfMem.intCount), "0.0") & "%"
                lblSend.Text = Format(minfMem.dblNetSendMB(minfMem.intCount), "#,##0.000")
                lblReceived.Text = Format(minfMem.dblNetReceivedMB(minfMem.intCount), "#,##0.000")
                ' Each pass draws the segment from sample i to i+1 for every series, so at least
                ' two samples are needed for any line.
                For intLetS = 0 To minfMem.intCount - 1
                    intSx = intLetS * dblPicUnitX
                    intSx1 = (intLetS + 1) * dblPicUnitX

                    intSy = PicG.Height - (dblPicUnitY1 * minfMem.infMem(intLetS).dblFree)
                    intSy1 = PicG.Height - (dblPicUnitY1 * minfMem.infMem(intLetS + 1).dblFree)
                    objPointFrom = New Point(intSx, intSy)
                    objPointTo = New Point(intSx1, intSy1)
                    objGraph.DrawLine(objPenBase, objPointFrom, objPointTo)

                    ' Percentages are scaled so that 90% reaches the top edge. For example, at 90
                    ' px height, 45% gives y = 45; values above 90% fall above the visible area.
                    intSy = PicG.Height - (PicG.Height * minfMem.dblCpuUsage(intLetS) / 90)
                    intSy1 = PicG.Height - (PicG.Height * minfMem.dblCpuUsage(intLetS + 1) / 90)
                    objPointFrom = New Point(intSx, intSy)
                    objPointTo = New Point(intSx1, intSy1)
                    objGraph.DrawLine(objPenCPU, objPointFrom, objPointTo)

                    intSy = PicG.Height - (PicG.Height * minfMem.dblDiskUsage(intLetS) / 90)
                    intSy1 = PicG.Height - (PicG.Height * minfMem.dblDiskUsage(intLetS + 1) / 90)
                    objPointFrom = New Point(intSx, intSy)
                    objPointTo = New Point(intSx1, intSy1)
                    objGraph.DrawLine(objPenDisk, objPointFrom, objPointTo)

                    intSy = PicG.Height - (PicG.Height * minfMem.dblNetReceivedPar(intLetS) / 90)
                    intSy1 = PicG.Height - (PicG.Height * minfMem.dblNetReceivedPar(intLetS + 1) / 90)
                    objPointFrom = New Point(intSx, intSy)
                    objPointTo = New Point(intSx1, intSy1)
                    objGraph.DrawLine(objPenReceived, objPointFrom, objPointTo)

                    intSy = PicG.Height - (PicG.Height * minfMem.dblNetSendPar(intLetS) / 90)
                    intSy1 = PicG.Height - (PicG.Height * minfMem.dblNetSendPar(intLetS + 1) / 90)
                    objPointFrom = New Point(intSx, intSy)
                    objPointTo = New Point(intSx1, intSy1)
                    objGraph.DrawLine(objPenSend, objPointFrom, objPointTo)
                Next
            End If
        End If
        ' The pens are disposed on every path, including the early ones where only the initial
        ' pens exist.
        objPenBase.Dispose() : objPenCPU.Dispose() : objPenDisk.Dispose() : objPenSend.Dispose() : objPenReceived.Dispose()
        objGraph.Dispose()
        ' Invalidate makes PicG repaint from the updated bitmap.
        PicG.Invalidate()
    End Sub

    '動作速度の計測/CPU
    Public Function GetPerformance2CPUUsagePar() As Double
        ' Returns CPU use as 100 minus "% Idle Time" of Processor _Total, for example idle 87.5
        ' gives 12.5. The first call creates the counter and primes it with one read. A zero
        ' reading is retried up to 11 times at 10 ms intervals. Idle values above 100 are capped,
        ' and a counter that cannot be created gives 0.
        Dim varWk As Double = 0, intCount As Integer = 0
        '   staticクラスかインスタンスを作成する必要あり
        If mbolinfCpu = False Then
            Try
                minfCPU = New PerformanceCounter
                minfCPU.CategoryName = "Processor"
                minfCPU.CounterName = "% Idle Time"
                minfCPU.InstanceName = "_Total"
                minfCPU.NextValue()
                mbolinfCpu = True
            Catch ex As Exception
                Return 0
            End Try
        End If
        If mbolinfCpu = True Then
            Try
                varWk = minfCPU.NextValue()
                While varWk = 0
                    Sleep(10)
                    varWk = minfCPU.NextValue()
                    intCount = intCount + 1
                    If intCount > 10 Then Exit While
                End While
            Catch
            End Try
        End If
        If varWk > 100 Then varWk = 100
        Return 100 - varWk
    End Function

    '動作速度の計測/HD
    Public Function GetPerformance2DiskUsagePar() As Double
        ' Same scheme as the CPU function, using LogicalDisk _Total "% Idle Time". Idle is capped
        ' at 100 and subtracted from 100, and a counter that cannot be created gives 0.
        Dim varWk As Double = 0, intCount As Integer = 0
        '   staticクラスかインスタンスを作成する必要あり
        If mbolinfDisk = False Then
            Try
                minfDisk = New PerformanceCounter
                minfDisk.CategoryName = "LogicalDisk"
                minfDisk.CounterName = "% Idle Time"
                minfDisk.InstanceName = "_Total"
                minfDisk.NextValue()
                mbolinfDisk = True
            Catch ex As Exception
                Return 0
            End Try
        End If
        If mbolinfDisk = True Then
            Try
                varWk = minfDisk.NextValue()
                While varWk = 0
                    Sleep(10)
                    varWk = minfDisk.NextValue()
                    intCount = intCount + 1
                    If intCount > 10 Then Exit While
                End While
            Catch
            End Try
        End If
        If varWk > 100 Then varWk = 100
        Return 100 - varWk
    End Function

    ''' <summary>
    ''' One full refresh: drives first, then the memory sample and graph, then the static identity
    ''' labels and uptime. The window is sent back to the bottom of the z-order at the end.
    ''' </summary>
    Private Sub GetPcInfo()
        SetDriveInfo()
        SetMemoryDiskInfo()
        lblCompName.Text = System.Environment.MachineName
        lblUserName.Text = System.Environment.UserName
        lblIpAddress.Text = pGetIpAddress()
        lblTime.Text = basComm.pGetSyetemUpTime
        ' The explicit repaint is skipped when pSubForm is set.
        If pSubForm = False Then Call Me.Refresh()
        pSetWindowPos2Low(Me.Handle, True)
    End Sub

    Private Sub CmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOpen.Click
        ' The MCI command string opens the CD tray and waits for it to finish.
        Call MciSendString("Set CDAudio Door Open Wait", vbNullString, 0, 0)
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Call MciSendString("Set cdaudio door closed wait", vbNullString, 0, 0)
    End Sub

    ''' <summary>
    ''' Immediate shutdown, or a reboot when the button caption is "r" (any case), after a yes/no
    ''' confirmation.
    ''' </summary>
    Private Sub CmdLogOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLogOut.Click
        Dim msg As String = "すぐにシャットダウン(電源Off)します."
        If CmdLogOut.Text.ToLower = "r" Then
            msg = "すぐに再起動します."
        End If

        If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then
            If CmdLogOut.Text.ToLower = "r" Then
                basComm.pOSRebootBat()
            Else
                basComm.pOSShoutDownBat()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Schedules a shutdown or reboot after the number of minutes shown on CmdLogOutTime. Zero
    ''' minutes acts at once; otherwise the countdown panel is shown and Timer1_Tick fires it.
    ''' </summary>
    Private Sub CmdLogOutTime_Click(sender As Object, e As EventArgs) Handles CmdLogOutTime.Click
        Dim msg As String = ""
        If CmdLogOut.Text.ToLower = "r" Then
            msg = CmdLogOutTime.Text & "分後、再起動します."
        Else
            msg = CmdLogOutTime.Text & "分後、シャットダウン(電源Off)します."
        End If
        If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then
            ' pIn2Number of the caption decides between acting at once and starting the countdown.
            If pIn2Number(CmdLogOutTime.Text) = 0 Then
                If CmdLogOut.Text.ToLower = "r" Then
                    basComm.pOSRebootBat()
                Else
                    basComm.pOSShoutDownBat()
                End If
            Else
                lblTitle1.Text = "シャットダウン予定時間"
                lblTitle2.Text = "シャットダウンまで残り"
                PanShoutDown.Visible = True
                PanShoutDown.BringToFront()
                ' A 1 s interval keeps the remaining-seconds label current while the countdown
                ' runs.
                Timer1.Interval = mTIMER_INTERVAL_MIN
                ' The target time is stored as text. For example, 10 minutes at 14:00:00 gives a
                ' 14:10:00 target.
                lblTimeShoutDown.Text = DateAdd(DateInterval.Minute, basComm.pIn2Number(CmdLogOutTime.Text), Now)
                lblTimeShoutDownDisp.Text = Format(DateAdd(DateInterval.Minute, basComm.pIn2Number(CmdLogOutTime.Text), Now), "HH:mm:ss")

                ' This starting text is replaced with the real remaining seconds on the first
                ' tick.
                lblTimeLast.Text = 5 * 60 & "秒後"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the Windows Update Agent for installed software updates and copies their titles in
    ''' brackets, a blank line and then every KB article ID to the clipboard.
    ''' </summary>
    Private Sub CmdGetAppList_Click(sender As Object, e As EventArgs) Handles CmdGetAppList.Click
        Dim result As ISearchResult
        Try
            Dim mgr As New UpdateSessionClass()
            Dim searcher As IUpdateSearcher = mgr.CreateUpdateSearcher()
            result = searcher.Search("IsInstalled=1 and Type='Software'")
        Catch ex As Exception
            ' A disabled update service or a failed search is reported, and the clipboard is kept.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End Try
        Dim sb As New System.Text.StringBuilder()
        For Each update As IUpdate In result.Updates
            sb.AppendLine("[" & update.Title & "]")
        Next
        sb.AppendLine()
        For Each update As IUpdate In result.Updates
            For Each kb As String In update.KBArticleIDs
                sb.AppendLine(kb)
            Next
        Next
        Clipboard.Clear()
        Clipboard.SetText(sb.ToString())
    End Sub

    ''' <summary>
    ''' Public entry point so other forms can make this form save its ini settings.
    ''' </summary>
    Public Sub pSaveFormControlSetting()
        Call GetSaveFormControlSetting(eGetSave.eSave)
    End Sub

    ''' <summary>
    ''' Reads or writes a Name_Setting.ini file of "KEY:value" lines in a per-application folder,
    ''' creating the folder if needed. Reading maps known keys onto the controls and ignores unknown
    ''' ones; saving rewrites the whole file.
    ''' </summary>
    Private Sub GetSaveFormControlSetting(ByVal eGetSave As eGetSave)
        Dim strFolder As String
        Dim strFileName As String, strWk As String
        Dim intRet As Integer
        Dim srFile As System.IO.StreamReader, strKey As String, strValue As String
        Dim sngData As Double
        Dim bolUCase As Boolean
        strFolder = pGetPath2Galratec() & "\" & pGetApp2RouteName
        strFileName = Me.Name & "_Setting.ini"
        strWk = "" : intRet = 0 : strValue = ""
        sngData = 0 : bolUCase = False

        pCreatePath(strFolder)
        strFileName = strFolder & "\" & strFileName
        If eGetSave = eGetSave.eGet Then
            If System.IO.File.Exists(strFileName) Then
                srFile = New System.IO.StreamReader(strFileName)
                Try
                    Do
                        strValue = srFile.ReadLine
                        ' ReadLine returns Nothing at end of file, which also equals "" here;
                        ' Continue Do jumps to the Loop Until test, which then ends the loop.
                        If strValue = "" Then Continue Do
                        intRet = InStr(strValue, ":")
                        If intRet > 0 Then
                            ' The key keeps its colon and the value is everything after the first
                            ' colon. For example, "NIC_NAME:Ethernet 2" gives key "NIC_NAME:" and
                            ' value "Ethernet 2".
                            strKey = Mid(strValue, 1, intRet)
                            strWk = Mid(strValue, intRet + 1)
                            ' Every value is parsed as a number and as a boolean up front; each
                            ' key uses whichever it needs.
                            sngData = pIn2Numeric(strWk)
                            If UCase(strWk) = "TRUE" Then bolUCase = True Else bolUCase = False
                            Select Case strKey
                                Case "SHOUTDOWN_NUM:"
                                    CmdLogOutTime.Text = sngData
                                Case "NIC_NAME:"
                                    lblNicName.Text = strWk
                                Case "LOGOUT:"
                                    ' An empty LOGOUT value falls back to "S", which means
                                    ' shutdown.
                                    If strWk.Length = 0 Then
                                        CmdLogOut.Text = "S"
                                    Else
                                        CmdLogOut.Text = strWk
                                    End If
                                Case "CHK_FILE_LOG:"
                                    ChkFileLog.Checked = bolUCase
                                Case "FILE_LOG_MONTHNUM:"
                                    txtMonthNum.Text = sngData.ToString
                                Case "DELDAY:"
                                    lblPrevDelDay.Text = strWk
                            End Select
                        End If
                    Loop Until strValue Is Nothing
                    ' The tooltips follow the loaded LOGOUT value.
                    Call pSetToolTipCmdLotOut()
                Catch ex As Exception
                Finally
                    srFile.Close()
                End Try
            End If
            ' The log folder button is shown only when logging is on, and is updated even when no
            ' ini file exists.
            CmdOpenLogFolder.Visible = ChkFileLog.Checked
            Exit Sub
        End If
        ' Saving deletes and rewrites the file, so any line not written below is lost.
        If System.IO.File.Exists(strFileName) Then System.IO.File.Delete(strFileName)
        Dim sw As New System.IO.StreamWriter(strFileName)
        Try
            sw.WriteLine("SHOUTDOWN_NUM:" & CmdLogOutTime.Text)
            sw.WriteLine("NIC_NAME:" & lblNicName.Text)
            sw.WriteLine("LOGOUT:" & CmdLogOut.Text)
            sw.WriteLine("CHK_FILE_LOG:" & ChkFileLog.Checked.ToString)
            sw.WriteLine("FILE_LOG_MONTHNUM:" & txtMonthNum.Text)
            sw.WriteLine("DELDAY:" & lblPrevDelDay.Text)
        Catch ex As Exception
        Finally
            sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the tooltips of both shutdown buttons: "s" in any case gives ShutDown, anything else
    ''' Reboot, matching how the click handlers treat "r".
    ''' </summary>
    Public Sub pSetToolTipCmdLotOut()
        Dim strMsg As String = "ShutDown"
        If CmdLogOut.Text.ToLower = "s" Then
            strMsg = "ShutDown"
        Else
            strMsg = "Reboot"
        End If
        Me.objToolTip.SetToolTip(Me.CmdLogOut, strMsg)
        Me.objToolTip.SetToolTip(Me.CmdLogOutTime, strMsg)
    End Sub

    '<AppPath>\log<ComputerName>\yyyyMM\logInfo_<mComputerName>_yyyyMMdd.csv に記録
    'ファイルがない場合はHeaderを書き込み、データ行を追記する
    Private Sub PutFileLog()
        ' Appends one row per tick to a daily file inside a per-month folder. Values are read from
        ' the labels just refreshed, and old month folders are pruned about once a day.
        Dim strFolderPath As String = pAdd_PathFileNet(pGetAppPath(), mFolerLogServer)
        Dim strFile As String = "logInfo_" & mComputerName & "_" & Now.ToString("yyyyMMdd") & ".csv"
        Dim bolFirst As Boolean = False, strWk As String = "", sw As System.IO.StreamWriter = Nothing, dtNow As Date = Now
        Dim bolDel As Boolean = False, strFolerBaseTemp As String = pAdd_PathFileNet(strFolderPath, Now.ToString("yyyyMM"))

        strFile = pAdd_PathFileNet(strFolerBaseTemp, strFile)
        pCreateFolder(strFolerBaseTemp)

        pRetVal = basFile.pChk_File(strFile)
        ' A new file gets a header line first; an existing file only gets the data row appended.
        If pRetVal = eRetCode.failed Then
            bolFirst = True
        Else
            bolFirst = False
        End If

        Try
            ' The writer appends with Shift-JIS encoding. Columns are tab-separated even though
            ' the extension is .csv.
            sw = New System.IO.StreamWriter(strFile, True, System.Text.Encoding.GetEncoding("Shift-JIS"))
            If bolFirst = True Then
                strWk = "ComputerName" & vbTab & "DateTime" & vbTab & "CPU(%)" & vbTab & "Memory-Free(MB)" & vbTab & "Disk(%)" & vbTab & "LAN-Send(MB)" & vbTab & "LAN-Receive(MB)"
                sw.WriteLine(strWk)
            End If
            strWk = mComputerName
            strWk = strWk & vbTab & dtNow.ToString("yyyy/MM/dd HH:mm:ss")
            ' Unit suffixes are stripped from the label texts, so the numbers keep the labels'
            ' formatting, for example "12.0" and "16,384".
            strWk = strWk & vbTab & lblACPU.Text.Replace("%", "").Trim
            strWk = strWk & vbTab & lblMemoryFree.Text.Replace("MB", "").Trim
            strWk = strWk & vbTab & lblADisk.Text.Replace("%", "").Trim
            strWk = strWk & vbTab & lblSend.Text.Trim
            strWk = strWk & vbTab & lblReceived.Text.Trim
            sw.WriteLine(strWk)
            sw.Close()
        Catch ex As Exception
        Finally
            If sw IsNot Nothing Then sw.Dispose()
        End Try
        ' Pruning runs when there is no valid last-prune date or more than one calendar day has
        ' passed since it. For example, after a Monday prune it runs again on Wednesday.
        If lblPrevDelDay.Text = "" Then
            bolDel = True
        ElseIf IsDate(lblPrevDelDay.Text) = False Then
            bolDel = True
        ElseIf DateDiff(DateInterval.Day, CDate(lblPrevDelDay.Text), dtNow) > 1 Then
            bolDel = True
        End If
        If bolDel = True Then
            Call DelFileLogFolder(strFolderPath)
        End If
    End Sub

    ''' <summary>
    ''' Deletes month folders older than the kept range. txtMonthNum 0 or above 99 becomes 99 and is
    ''' written back. Folders whose last path part parses as a number below the yyyyMM threshold are
    ''' removed; names that parse to 0 are skipped.
    ''' </summary>
    Private Sub DelFileLogFolder(ByVal strPath As String)
        Dim intMonth As Integer = pIn2Number(txtMonthNum.Text)
        Dim lngWk As Long = 0, lngBaseFolder As Long
        Dim strFolders() As String = Nothing, ii As Integer = 0
        If intMonth = 0 Then
            intMonth = 99
        ElseIf intMonth > 99 Then
            intMonth = 99
        End If
        txtMonthNum.Text = intMonth.ToString
        ' For example, keeping 3 months in a year's month 06 gives that year's 03 as the
        ' threshold, so months 01 and 02 and every earlier year are deleted.
        lngWk = pIn2Number(Format(DateAdd(DateInterval.Month, -intMonth, Now), "yyyyMM"))
        Try
            strFolders = System.IO.Directory.GetDirectories(strPath)
            If strFolders.Length <> 0 Then
                For ii = 0 To strFolders.Length - 1
                    lngBaseFolder = pIn2Number(pGetFilePathName2LastPathNameNet(strFolders(ii)))
                    If lngBaseFolder = 0 Then Continue For
                    If lngBaseFolder < lngWk Then
                        pFolderDelete(strFolders(ii))
                    End If
                Next
            End If
            ' The prune date is recorded only when the listing succeeds, so a failure is retried
            ' on the next log write; it is saved to the ini with the other settings.
            lblPrevDelDay.Text = Now.ToString("yyyy/MM/dd")
        Catch ex As Exception
        End Try
    End Sub


End Class
