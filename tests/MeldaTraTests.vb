Imports System.Text
Imports Mono.Data.Sqlite
Imports meldaTra

''' <summary>
''' Drives the import form frmReportsLogInfo through its own handlers, as a user would. SetUp gives
''' each test no saved ini file and a new SQLite database built from repLogFilePcInfo.sql. Tests
''' write tab-separated day files with DayFile, then Import fills the folder and hour boxes and
''' clicks start. A DialogAnswerer answers Yes to every modal dialog during that click and keeps the
''' dialog texts. The asserts then compare those texts, and the T_PCINFO rows read back through Sql
''' and Row, with what each input should produce.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MeldaTraTests

    ''' <summary>
    ''' Day files are written in the same encoding that the vellaRel tests use to read the files
    ''' that program writes.
    ''' </summary>
    Private ReadOnly mSJIS As Encoding = Encoding.GetEncoding("Shift-JIS")
    Private mForm As frmReportsLogInfo

    ''' <summary>
    ''' The path is asked of the form on every read, so SetUp and the tests always delete or open
    ''' the file the form itself will use.
    ''' </summary>
    Private ReadOnly Property MdbFile As String
        Get
            Return mForm.GetMDBFileFull()
        End Get
    End Property

    <SetUp>
    Public Sub OpenForm()
        ' Each test starts from no saved settings and a new database made from the shipped schema.
        Dim strIni As String = Path.Combine(ModuleCall(GetType(frmReportsLogInfo), "basComm", "pGetPath2GalratecAppSettingExeRoute"), "meldaTra_frmReportsLogInfo.ini")
        ' Removed before the form is created, so the new form finds no saved settings and falls
        ' back to its defaults.
        If File.Exists(strIni) Then File.Delete(strIni)
        mForm = New frmReportsLogInfo
        ' The database path comes from the form, so this can only run once the form exists; the
        ' old file goes so the schema script below starts from an empty database.
        If File.Exists(MdbFile) Then File.Delete(MdbFile)
        ' The whole schema script is passed as one command text, so every statement in it runs in
        ' this single call.
        Sql(File.ReadAllText(Path.Combine(ModuleCall(GetType(frmReportsLogInfo), "basComm", "pGetAppPath"), "repLogFilePcInfo.sql")))
        mForm.Show()
    End Sub

    <TearDown>
    Public Sub CloseForm()
        mForm.Close()
        mForm.Dispose()
    End Sub

    ''' <summary>
    ''' Each call opens its own connection, so it sees whatever the form has written. It returns the
    ''' first column of the first row, which is how counts and single flags are read.
    ''' </summary>
    Private Function Sql(ByVal strSQL As String) As Object
        Using conn As New SqliteConnection("Data Source=" & MdbFile & ";Version=3")
            conn.Open()
            Using cmd As New SqliteCommand(strSQL, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes the header line that vellaRel's day files carry, then the rows exactly as given, so a
    ''' test can include malformed lines. The folder is created first so files can sit in month
    ''' subfolders.
    ''' </summary>
    Private Sub DayFile(ByVal strFile As String, ByVal ParamArray rows() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        File.WriteAllLines(strFile, {String.Join(vbTab, {"ComputerName", "DateTime", "CPU(%)", "Memory-Free(MB)", "Disk(%)", "LAN-Send(MB)", "LAN-Receive(MB)"})}.Concat(rows).ToArray, mSJIS)
    End Sub

    ''' <summary>
    ''' The click runs on this thread and any dialog it opens runs its own message loop. The
    ''' answerer's timer ticks inside that loop and answers Yes, so the click returns with every
    ''' dialog text collected.
    ''' </summary>
    Private Function Import(ByVal strFolder As String, ByVal strFrom As String, ByVal strTo As String) As List(Of String)
        Ctl(mForm, "TxtPath").Text = strFolder
        Ctl(mForm, "txtHHSt").Text = strFrom
        Ctl(mForm, "txtHHEnd").Text = strTo
        Using dlg As New DialogAnswerer(DialogResult.Yes)
            Click(mForm, "CmdStart_Click")
            Return dlg.Texts
        End Using
    End Function

    ''' <summary>
    ''' Joins all the checked columns of the row keyed by that date and time with '|', so one string
    ''' comparison covers the whole row.
    ''' </summary>
    Private Function Row(ByVal strWhen As String) As String
        Return CStr(Sql("SELECT コンピュータ名 || '|' || 年月日 || '|' || 時 || '|' || 曜日 || '|' || 曜日番号 || '|' || CPU使用率 || '|' || 送信 || '|' || 受信 || '|' || 送受信 || '|' || " &
                        "送信分類 || '|' || 受信分類 || '|' || 送受信分類 || '|' || 集計対象フラグ || '|' || 有効データフラグ FROM T_PCINFO WHERE 年月日時間 = '" & strWhen & "'"))
    End Function

    <Test>
    Public Sub Start_WithNothingSaved_ShowsHours09To18()
        ' With no ini file the hour window defaults to 09 through 18, and the message label stays
        ' hidden.
        Assert.That(Ctl(mForm, "txtHHSt").Text, [Is].EqualTo("09"))
        Assert.That(Ctl(mForm, "txtHHEnd").Text, [Is].EqualTo("18"))
        Assert.That(Ctl(mForm, "lblMessage").Visible, [Is].False)
    End Sub

    <Test>
    Public Sub Close_SavesPositionAndSettings_NextStartRestoresThem()
        Dim strFolder As String = NewFolder("saved")
        mForm.Left = 123 : mForm.Top = 45
        Ctl(mForm, "TxtPath").Text = strFolder
        Ctl(mForm, "lblPrevYMD").Text = "2026/12/01 10:00:00"
        Ctl(mForm, "txtHHSt").Text = "8" : Ctl(mForm, "txtHHEnd").Text = "20"
        ' Closing writes the ini file. The next form is built without SetUp running again, so it
        ' reads what was just saved.
        Click(mForm, "CmdClose_Click")
        mForm = New frmReportsLogInfo
        mForm.Show()
        Assert.That(Ctl(mForm, "TxtPath").Text, [Is].EqualTo(strFolder))
        Assert.That(Ctl(mForm, "lblPrevYMD").Text, [Is].EqualTo("2026/12/01 10:00:00"))
        ' Hours come back exactly as typed, with no zero padding added.
        Assert.That({Ctl(mForm, "txtHHSt").Text, Ctl(mForm, "txtHHEnd").Text}, [Is].EqualTo({"8", "20"}))
        Assert.That({mForm.Left, mForm.Top}, [Is].EqualTo({123, 45}))
    End Sub

    <Test>
    Public Sub DropPath_OneFolderSetsIt_AFileOrSeveralItemsWarn()
        Dim strFolder As String = NewFolder("drop")
        Dim strFile As String = Path.Combine(strFolder, "a.csv")
        File.WriteAllText(strFile, "")
        Directory.CreateDirectory("C:")
        ' Builds a FileDrop payload from the given paths and calls the drop handler directly, as a
        ' drag from the file manager would.
        Dim drop = Sub(items() As String)
                       Dim data As New DataObject(DataFormats.FileDrop, items)
                       Run(mForm, "TxtPath_DragDrop", mForm, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                   End Sub
        Using dlg As New DialogAnswerer(DialogResult.OK)
            drop({strFolder})
            Assert.That(Ctl(mForm, "TxtPath").Text, [Is].EqualTo(strFolder))
            drop({strFile})
            drop({strFolder, strFile})
            ' One warning per rejected drop, in order: a single file first, then a folder together
            ' with a file.
            Assert.That(dlg.Texts, [Is].EqualTo({"ファイルは追加できません.", "複数のフォルダは追加できません."}))
        End Using
        ' Rejected drops leave the folder that was accepted earlier.
        Assert.That(Ctl(mForm, "TxtPath").Text, [Is].EqualTo(strFolder))
    End Sub

    <Test>
    Public Sub CmdStart_ImportsEveryDayFileUnderTheFolder()
        Dim strFolder As String = NewFolder("import")
        ' A date listed in this table takes its weekday text from it rather than from the
        ' calendar.
        Sql("INSERT INTO カレンダー (年月日, 曜日) VALUES ('2026/12/15', '祝')")
        ' The third line has too few fields and must be skipped without stopping the rest of the
        ' file.
        DayFile(Path.Combine(strFolder, "logInfo_PC1_20261214.csv"),
                "PC1" & vbTab & "2026/12/14 10:05:00" & vbTab & "12.3456" & vbTab & "1,024" & vbTab & "5" & vbTab & "0.5" & vbTab & "2",
                "PC1" & vbTab & "2026/12/14 19:00:00" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "-1" & vbTab & "2",
                "PC1" & vbTab & "too few fields")
        ' Placed in a month subfolder, so the import must walk below the chosen folder.
        DayFile(Path.Combine(strFolder, "202612", "logInfo_PC1_20261215.csv"),
                "PC1" & vbTab & "2026/12/15 18:59:00" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "40" & vbTab & "0.01",
                "PC1" & vbTab & "2026/12/13 09:00:00" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "0" & vbTab & "0")
        ' The start prompt is the only dialog, so neither the skipped line nor the out-of-window
        ' row raises a warning.
        Dim texts As List(Of String) = Import(strFolder, "09", "18")
        Assert.That(texts, [Is].EqualTo({"取込を開始します."}))
        ' Four rows: two from each file, with the malformed line left out.
        Assert.That(Sql("SELECT COUNT(*) FROM T_PCINFO"), [Is].EqualTo(4))
        ' Worked numbers: CPU 12.3456 is stored as 12.346, and "1,024" is read despite its comma.
        ' Send 0.5 plus receive 2 gives 2.5, and the three class fields 1, 3 and 3 follow the
        ' bands in ClassBands. At hour 10 the row falls inside 09..18, so both flags are 1.
        Assert.That(Row("2026/12/14 10:05:00"), [Is].EqualTo("PC1|2026/12/14|10|月|1|12.346|0.5|2.0|2.5|1|3|3|1|1"))
        ' A negative figure makes the row invalid; 19:00 is outside 09..18.
        Assert.That(Row("2026/12/14 19:00:00"), [Is].EqualTo("PC1|2026/12/14|19|月|1|1.0|-1.0|2.0|1.0|0|0|0|0|0"))
        ' A date in カレンダー takes its weekday text from there.
        Assert.That(Row("2026/12/15 18:59:00"), [Is].EqualTo("PC1|2026/12/15|18|祝|2|1.0|40.0|0.01|40.01|40|1|45|1|1"))
        ' Sunday is flagged 0 in 曜日フラグ設定.
        Assert.That(Row("2026/12/13 09:00:00"), [Is].EqualTo("PC1|2026/12/13|9|日|0|1.0|0.0|0.0|0.0|1|1|1|0|1"))
        ' After a finished run the previous-import label holds a date, the progress bar is hidden
        ' again and start is enabled again.
        Assert.That(IsDate(Ctl(mForm, "lblPrevYMD").Text), [Is].True)
        Assert.That(Ctl(mForm, "objProgressBar").Visible, [Is].False)
        Assert.That(Ctl(mForm, "CmdStart").Enabled, [Is].True)
    End Sub

    <Test>
    Public Sub CmdStart_AnUndatedRowOrAFailedInsert_KeepsTheRestOfTheFile_AndTheFailureIsShown()
        Dim strFolder As String = NewFolder("faults")
        ' Any insert with CPU above 100 now fails with a known message, which gives the second
        ' data row a failing insert.
        Sql("CREATE TRIGGER cpu_max BEFORE INSERT ON T_PCINFO WHEN NEW.CPU使用率 > 100 BEGIN SELECT RAISE(ABORT, 'CPU over 100'); END")
        DayFile(Path.Combine(strFolder, "a.csv"),
                "PC3" & vbTab & "no date" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1",
                "PC3" & vbTab & "2026/12/14 11:00:00" & vbTab & "150" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1",
                "PC3" & vbTab & "2026/12/14 12:00:00" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1")
        Dim texts As List(Of String) = Import(strFolder, "09", "18")
        ' A row whose time cannot be read as a date is still stored under its raw text. Its date
        ' and weekday fields are '-', hour and weekday number are 0, and it is valid but excluded
        ' from totals.
        Assert.That(Row("no date"), [Is].EqualTo("PC3|-|0|-|0|1.0|1.0|1.0|2.0|1|1|3|0|1"))
        ' The row after the failed insert is still imported.
        Assert.That(Row("2026/12/14 12:00:00"), Does.StartWith("PC3|2026/12/14|12|"))
        ' Two rows: the undated one and the last one; the over-100 row never lands.
        Assert.That(Sql("SELECT COUNT(*) FROM T_PCINFO"), [Is].EqualTo(2))
        ' Two texts: the start prompt and one dialog carrying the trigger's error.
        Assert.That(texts, Has.Count.EqualTo(2).And.Some.Contains("CPU over 100"))
    End Sub

    <Test>
    Public Sub HourWindow_StartOf99FlagsEveryRow_WeekdayUpdateOnlyTurnsRowsOff()
        Dim strFolder As String = NewFolder("window")
        ' A Monday row flagged 0 earlier stays 0; Saturday's included row is turned off.
        Sql("INSERT INTO T_PCINFO (年月日時間, 曜日, 集計対象フラグ) VALUES ('old', '月', 0)")
        DayFile(Path.Combine(strFolder, "a.csv"),
                "PC2" & vbTab & "2026/12/14 03:00:00" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1",
                "PC2" & vbTab & "2026/12/12 23:00:00" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "1")
        ' A start hour of 99 turns the hour check off, so every new row is first flagged for
        ' totals before the weekday update runs.
        Import(strFolder, "99", "0")
        ' Hour 3 lies outside any ordinary window, yet the row keeps flag 1.
        Assert.That(Sql("SELECT 集計対象フラグ FROM T_PCINFO WHERE 年月日時間 = '2026/12/14 03:00:00'"), [Is].EqualTo(1))
        Assert.That(Sql("SELECT 集計対象フラグ FROM T_PCINFO WHERE 年月日時間 = '2026/12/12 23:00:00'"), [Is].EqualTo(0))
        Assert.That(Sql("SELECT 集計対象フラグ FROM T_PCINFO WHERE 年月日時間 = 'old'"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ClassBands_BoundaryFallsInTheLowerBand()
        ' Band edges 1, 3, 10 and 40, each followed by a value just above it, plus zero.
        Dim values() As Single = {0, 1, 1.5, 3, 10, 10.01, 40, 40.01}
        Dim classes = values.Select(Function(v) Run(mForm, "GetClassification", v)).ToArray
        ' Each value maps to the smallest band limit that is not below it: 1 gives 1, 1.5 gives 3,
        ' 10.01 gives 15 and 40.01 gives 45.
        Assert.That(classes, [Is].EqualTo({1, 1, 3, 3, 10, 15, 40, 45}))
    End Sub

    <Test>
    Public Sub CmdStart_EmptyPathDoesNothing_MissingFolderOrDatabaseWarns()
        ' An empty folder box returns before any dialog opens.
        Assert.That(Import("", "09", "18"), [Is].Empty)
        ' A missing folder gives only the warning, without the start prompt.
        Assert.That(Import(Path.Combine(NewFolder("gone"), "none"), "09", "18"), [Is].EqualTo({"フォルダが存在しません."}))
        File.Delete(MdbFile)
        ' With the database gone, the start prompt is answered and then the connection failure is
        ' shown.
        Assert.That(Import(NewFolder("nodb"), "09", "18"), [Is].EqualTo({"取込を開始します.", "MDBファイルに接続できませんでした."}))
        ' A failed run leaves the previous-import label untouched.
        Assert.That(Ctl(mForm, "lblPrevYMD").Text, [Is].Empty)
    End Sub

    <Test>
    Public Sub CmdOpen_HandsTheFolderToExplorer_CmdOpenMDBTheDatabaseFile()
        Dim strFolder As String = NewFolder("open")
        ' Points STUB_LOG at a new log. ReadStubLog then polls it every 50 ms, about five seconds
        ' at most, until the expected text appears.
        Dim strLog As String = NewStubLog()
        Ctl(mForm, "TxtPath").Text = strFolder
        Click(mForm, "CmdOpen_Click")
        ' One line: the program name, a space, its argument and a line feed.
        Assert.That(ReadStubLog(strLog, "explorer.exe"), [Is].EqualTo("explorer.exe " & strFolder & vbLf))
        ' Deleted so that the next read sees only the second command.
        File.Delete(strLog)
        Click(mForm, "CmdOpenMDB_Click")
        Assert.That(ReadStubLog(strLog, "explorer.exe"), [Is].EqualTo("explorer.exe /select," & MdbFile & vbLf))
    End Sub

End Class
