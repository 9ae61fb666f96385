' Imports tab-separated PC performance and network log files with a .csv extension from a chosen
' folder tree into the Access table T_PCINFO, one row per valid line. It then fills in weekday and
' inclusion flags by joining a calendar table and a weekday-setting table. The folder, the last
' import time and the hour window used for the inclusion flag are kept in a Shift-JIS ini file for
' this form, read on Load and written on FormClosing. The start button checks the folder, asks for
' confirmation and calls the import, which opens the connection through MDBConnect, inserts rows
' with one reused command and then runs the two UPDATE passes. Upload and download amounts are
' bucketed by GetClassification.
Imports System.Data.OleDb   ' ADO 用

Public Class frmReportsLogInfo
    '------------------------------------------------------------------------------------------------------------
    '   Const,変数定義
    '------------------------------------------------------------------------------------------------------------
    Private mbolShown As Boolean = False '初回表示判定

    ''' <summary>
    ''' Filled by MDBConnect through pOLEDBConnectDB, then set on the import command for every
    ''' insert and for both UPDATE passes.
    ''' </summary>
    Private mDBConn As OleDbConnection

    ''' <summary>
    ''' GetMDBFileFull places this name in the application folder, so the import and the explorer
    ''' button use the same file.
    ''' </summary>
    Private Const mFILE_MDB As String = "repLogFilePcInfo.mdb" ' データベース名

    '------------------------------------------------------------------------------------------------------------
    '   イベント処理
    '------------------------------------------------------------------------------------------------------------
    Private Sub frmReportsLogInfo_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saving goes through the shared helper first and then this form's own ini file, in the
        ' same order that Load restores them.
        Call pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False) 'フォームの設定を保存
        Call GetSaveFormSetting(eGetSave.eSave)
    End Sub

    ''' <summary>
    ''' Settings are restored before the form is shown. The progress bar and message label start
    ''' hidden and only appear during an import. Drop must be allowed on the text box for its
    ''' DragEnter and DragDrop handlers to be raised.
    ''' </summary>
    Private Sub frmReportsLogInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblMessage.Visible = False
        '-- フォームの設定を復元
        Call pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False)
        Call GetSaveFormSetting(eGetSave.eGet)

        objProgressBar.Visible = False

        Me.AllowDrop = True
        Me.TxtPath.AllowDrop = True
    End Sub

    Private Sub frmReportsLogInfo_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' The flag makes the Activate call happen only on the first Shown event of this instance.
        If mbolShown = True Then Exit Sub
        mbolShown = True
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Runs the whole import synchronously on the UI thread, and the DoEvents calls inside the
    ''' import keep the form repainting. An empty path returns silently, a missing folder gives a
    ''' warning, and only a Yes answer starts the import.
    ''' </summary>
    Private Sub CmdStart_Click(sender As Object, e As System.EventArgs) Handles CmdStart.Click
        Dim strMsg As String = ""
        Dim rtn As MsgBoxResult = MsgBoxResult.No
        If Me.TxtPath.Text.Length = 0 Then Exit Sub
        If pChk_Folder(Me.TxtPath.Text) = eRetCode.failed Then
            strMsg = "フォルダが存在しません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        strMsg = "取込を開始します."
        rtn = MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If rtn <> MsgBoxResult.Yes Then Exit Sub
        ' Buttons are disabled before the import and enabled again after it, and the label shows a
        ' busy text in between. The import's return value is not used here, because the import
        ' reports its errors itself in message boxes.
        Call pEnabledCommandBoutton(Me, False, False, True)                                     ' コマンドボタン制御
        Call pShowMessageLabel(Me, lblMessage, True, "処理中です...") '-- message label表示
        Call ImportPcInfLogCSVToMDB(Me.TxtPath.Text)                          ' CSVファイルをデータベースにインポート
        Call pEnabledCommandBoutton(Me, True, False, True)                                      ' コマンドボタン制御
        Call pShowMessageLabel(Me, lblMessage, False, "") '-- message label表示
    End Sub

    Private Sub CmdOpenMDB_Click(sender As Object, e As EventArgs) Handles CmdOpenMDB.Click
        ' This is the same path that MDBConnect opens.
        Dim strTarget As String = GetMDBFileFull()
        pOpenExploer(strTarget) ' 使用するデータベースが格納されているフォルダをエクスプローラーで開く
        Me.TxtPath.Focus()
    End Sub

    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    Private Sub CmdRef_Click(sender As Object, e As EventArgs) Handles CmdRef.Click
        Dim strFolder As String = Me.TxtPath.Text
        ' The current text is passed as the starting folder, and an empty result leaves the path
        ' unchanged.
        strFolder = pOpenFolderDialog("フォルダを選択して下さい.", strFolder, False)
        If strFolder.Length > 0 Then Me.TxtPath.Text = strFolder
        Me.TxtPath.Focus()
    End Sub

    Private Sub CmdOpen_Click(sender As Object, e As EventArgs) Handles CmdOpen.Click
        Dim strFolder As String = Me.TxtPath.Text
        ' Nothing is opened when the path is empty, and the folder's existence is not checked
        ' here.
        If strFolder.Length > 0 Then pOpenExploer(strFolder)
        Me.TxtPath.Focus()
    End Sub

    Private Sub TxtPath_DragDrop(sender As Object, e As DragEventArgs) Handles TxtPath.DragDrop
        Dim strMsg As String
        ' ファイル名を取得
        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' ファイルの属性を取得し、
        Dim att As System.IO.FileAttributes = System.IO.File.GetAttributes("C:\")
        strMsg = "ファイルは追加できません."
        Dim int選択フォルダ As Integer = 0
        Application.DoEvents()
        ' 複数の項目がドロップされた場合
        If files.Length > 1 Then
            strMsg = "複数のフォルダは追加できません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            ' ファイルの属性を取得し、フォルダなのか否かを判別する
            att = System.IO.File.GetAttributes(files(0))
            'フォルダとファイルの処理を別けている
            If (att And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                Me.TxtPath.Text = files(0)
                int選択フォルダ = 1
            End If
            If int選択フォルダ = 0 Then
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
        Application.DoEvents()
    End Sub

    Private Sub TxtPath_DragEnter(sender As Object, e As DragEventArgs) Handles TxtPath.DragEnter
        ' ドラッグされているデータがファイルなら
        If e.Data.GetDataPresent(DataFormats.FileDrop) <> False Then
            e.Effect = DragDropEffects.Copy ' データをコピーする
        End If
    End Sub

    Public Function GetMDBFileFull() As String '[データベースファイルのフルパス]を取得
        ' MDBConnect and the explorer button both use this path.
        Return pAdd_PathFileNet(pGetAppPath(), mFILE_MDB)
    End Function

    '-------------------------------------------------------------------------
    '   設定の保存
    '-------------------------------------------------------------------------
    Private Sub GetSaveFormSetting(ByVal bolGet As eGetSave)
        ' Reads or writes one Shift-JIS ini file for this form. The file name is the route
        ' executable name, an underscore, the form's Name and ".ini", and each setting is stored
        ' as a "KEY:value" line.
        Dim strPath2GalratecAppSettingExeRoute As String = pGetPath2GalratecAppSettingExeRoute()
        Dim strFilePathFolderName As String
        Dim strBuf As String                'ファイル読込バッファ
        Dim intLoc As Integer = 0           'コロン位置
        Dim strID As String                 '項目ID
        Dim strCheck As String = ""         '設定値
        strFilePathFolderName = pAdd_PathFile(strPath2GalratecAppSettingExeRoute, pGetApp2RouteExecuteName() & "_" & Me.Name & ".ini") 'データ
        If bolGet = eGetSave.eGet Then
            '-- 設定値の復元
            Me.txtHHSt.Text = "09"
            Me.txtHHEnd.Text = "18"
            If System.IO.File.Exists(strFilePathFolderName) = False Then '存在確認
                Exit Sub
            Else
                Dim sr As New System.IO.StreamReader(strFilePathFolderName, System.Text.Encoding.GetEncoding("Shift-JIS"))
                ' A read error ends the restore quietly, and settings applied before the error
                ' stay in place.
                Try
                    Do
                        '-- 1行読込
                        strBuf = sr.ReadLine() ' ファイルを 1 行ずつ読み込む
                        ' The last ReadLine returns Nothing at end of file. VB compares Nothing as
                        ' equal to "", so that pass does nothing and the Loop While condition then
                        ' ends the loop.
                        If strBuf <> "" Then
                            '-- 設定値の取得
                            intLoc = InStr(strBuf, ":")
                            If intLoc > 0 Then
                                '設定ID
                                strID = Mid(strBuf, 1, intLoc)
                                '設定値
                                strCheck = Mid(strBuf, intLoc + 1)
                                '-- 設定の復元
                                Select Case strID
                                    Case "FOLDER_NAME:"
                                        TxtPath.Text = strCheck
                                    Case "PREV_YMD:"
                                        lblPrevYMD.Text = strCheck
                                    Case "HH_START:"
                                        ' The hours pass through pIn2Number before being shown, so
                                        ' the box holds the converted number rather than the raw
                                        ' text.
                                        txtHHSt.Text = pIn2Number(strCheck)
                                    Case "HH_END:"
                                        txtHHEnd.Text = pIn2Number(strCheck)
                                End Select
                            End If
                        End If
                    Loop While strBuf IsNot Nothing
                    sr.Close()
                Catch ex As Exception
                End Try
            End If
        Else '-------保存---------
            ' The old file is deleted first. If it still exists afterwards, the save is skipped
            ' and the previous file's values remain.
            If System.IO.File.Exists(strFilePathFolderName) = True Then '存在確認
                Try
                    System.IO.File.Delete(strFilePathFolderName)
                Catch ex As Exception
                End Try
                If System.IO.File.Exists(strFilePathFolderName) = True Then Exit Sub '削除に失敗した場合は終了
            End If
            '-- iniファイルに設定値を保存
            Dim sw As New System.IO.StreamWriter(strFilePathFolderName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                ' These header lines match no Case in the restore, so they are informational only.
                sw.WriteLine("------------------------------------------------------")
                sw.WriteLine("# File Make Date:" & Format(Now(), "yyyy/MM/dd HH:mm:ss"))
                sw.WriteLine("------------------------------------------------------")
                sw.WriteLine("FOLDER_NAME:" & TxtPath.Text)
                ' PREV_YMD holds the time of the last completed import, set at the end of
                ' ImportPcInfLogCSVToMDB. The hour boxes are saved exactly as typed.
                sw.WriteLine("PREV_YMD:" & lblPrevYMD.Text)
                sw.WriteLine("HH_START:" & txtHHSt.Text)
                sw.WriteLine("HH_END:" & txtHHEnd.Text)
                sw.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    '　機能      : DBに接続する
    '　返り値    : 
    '　機能説明  : 
    '　引数      : rMsg -> OUT : mdb file 接続NG時エラーメッセージ
    '　備考      : 
    Private Function MDBConnect(Optional ByRef rMsg As String = "") As eRetCode
        ' The result starts as failed and becomes ok only when both the file check and the
        ' connection succeed.
        MDBConnect = eRetCode.failed

        Dim strMDBFile As String
        ' データベース接続
        strMDBFile = GetMDBFileFull()
        pRetVal = pChk_File(strMDBFile)
        If pRetVal = eRetCode.failed Then
            rMsg = "指定のファイルが存在していません."
            rMsg &= vbNewLine & "管理者に連絡してください."
        Else
            pRetVal = pOLEDBConnectDB(strMDBFile, mDBConn, "", "", False)   ' DB Connect
        End If
        ' When the file check failed, pRetVal is still failed here, so the connection message
        ' replaces the missing-file message. The caller then replaces rMsg with its own text
        ' before showing it.
        If pRetVal = eRetCode.failed Then
            rMsg = "データベースに接続できませんでした."
            rMsg &= vbNewLine & "管理者に連絡してください."
        Else
            MDBConnect = eRetCode.ok                                        ' 正常終了(OK)
        End If
    End Function

    ''' <summary>
    ''' 指定フォルダ内のcsvファイルをデータベースにインポートする
    ''' </summary>
    ''' <param name="strFolder">csvファイルが格納されているフォルダ</param>
    ''' <returns> ok:正常終了, failed:異常終了 </returns>
    Private Function ImportPcInfLogCSVToMDB(ByVal strFolder As String) As eRetCode

        ImportPcInfLogCSVToMDB = eRetCode.failed

        Dim rMsg As String = ""                                         ' メッセージ
        Dim i As Integer = 0                                            ' 繰り返し制御用変数      
        Dim strCSVFiles() As String = Nothing                           ' 取込を行うcsvファイル配列
        Dim strCSVFile As String = ""                                   ' ファイルフルパス
        Dim strSQL As String = ""                                       ' 実行するSQL文
        Dim cmd As New OleDbCommand                                     ' SQL実行用オブジェクト

        ' This one counter covers failed inserts and failed files across the whole run, so only
        ' the very first error of either kind shows a message box.
        Dim longErrCount As Integer = 0
        Dim strBuf As String = ""                                       ' バッファ
        Dim datWork As Date = Now()                                     ' 作業領域（日付）
        Dim strSplitData() As String = Nothing
        Dim datStart As Date = Now()                                    '
        ' dblRowUp counts the lines read in the current file, including the header and the final
        ' end-of-file read, and dblRow counts the rows actually inserted. Both are reset for each
        ' file.
        Dim dblRowUp As Double = 0                                      '
        Dim dblRow As Double = 0                                        '

        Dim strComName As String = ""                                   ' コンピュータ名
        Dim strBikou As String = ""                                     ' 備考
        Dim structFileInfo As New pinfFile '                            ' ファイル情報構造体
        Dim intTargetHour As Integer = 0                                ' 対象時間
        Dim intDayOfWeek As Integer = 0                                 ' 曜日番号
        Dim sngDownloadUsage As Single = 0                              ' 受信
        Dim sngUploadUsage As Single = 0                                ' 送信
        Dim sngTotalUsage As Single = 0                                 ' 送受合計
        Dim intDownClassification As Integer = 0                        ' 受信分類
        Dim intUpClassification As Integer = 0                          ' 送信分類
        Dim intTotalClassification As Integer = 0                       ' 送受合計分類
        Dim intTargetInclusionFlag As Integer = 0                       ' 集計対象フラグ
        Dim intValidDataFlag As Integer = 0                             ' 有効データフラグ
        '
        Dim intTimeFrom As Integer = pIn2Number(txtHHSt.Text)           ' 作業変数：開始時刻
        Dim intTimeEnd As Integer = pIn2Number(txtHHEnd.Text)           ' 作業変数：終了時刻

        ' データベースに接続
        pRetVal = MDBConnect(rMsg)
        ' On failure, this message replaces the one from MDBConnect and nothing is imported, but
        ' the progress bar reset at the end still runs.
        If pRetVal = eRetCode.failed Then
            rMsg = "MDBファイルに接続できませんでした."
            MessageBox.Show(Me, rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else

            Try

                cmd.Connection = mDBConn '-- connect set
                Application.DoEvents() '-- msg check

                ' Subfolders are searched too. If no files are found, the file loop is skipped,
                ' but the two UPDATE passes below still run over the existing table.
                strCSVFiles = System.IO.Directory.GetFiles(strFolder, "*.csv", System.IO.SearchOption.AllDirectories)   ' （サブフォルダー内も含む）csvファイル一覧を取得
                If strCSVFiles.Length > 0 Then ' 取込対象のファイルがある場合のみ取込

                    '
                    '   プログレスバー初期化
                    '

                    With objProgressBar
                        .Visible = True
                        .Minimum = 0
                        ' Value is set to each file's zero-based index before that file is read,
                        ' so with 4 files it steps 0, 1, 2, 3 against a Maximum of 5.
                        .Maximum = strCSVFiles.Length + 1
                        .Value = 0
                    End With
                    Application.DoEvents()

                    '
                    '   ファイルループ
                    '
                    For i = 0 To strCSVFiles.Length - 1
                        structFileInfo = pGetFileInfo(strCSVFiles(i), False)
                        Dim sr As System.IO.StreamReader = Nothing
                        Try
                            objProgressBar.Value = i
                            Application.DoEvents() '-- msg check

                            '   初期化
                            dblRowUp = 0
                            dblRow = 0
                            datStart = Now()
                            strBikou = "No Error"

                            '   処理対象ファイルのフルパス取得
                            strCSVFile = pAdd_PathFileNet(strFolder, strCSVFiles(i))

                            '   csvファイルオープン
                            Dim stream As System.IO.Stream = New System.IO.FileStream(strCSVFile, IO.FileMode.Open)
                            sr = New System.IO.StreamReader(stream, System.Text.Encoding.GetEncoding("Shift-JIS"))

                            '
                            '   csvファイル読込ループ
                            '
                            Do
                                dblRowUp = dblRowUp + 1
                                strBuf = sr.ReadLine()

                                ' The first line of each file is a header and is not imported.
                                If dblRowUp = 1 Then
                                    '   タイトル行はインポートしない
                                Else

                                    '
                                    '   有効データのみRecord追加対象にする
                                    '
                                    If strBuf <> "" Then

                                        ' split chk
                                        strSplitData = strBuf.Split(ControlChars.Tab)
                                        ' A data line must split on tabs into exactly seven
                                        ' fields: computer name, timestamp, CPU, free memory, disk
                                        ' IO, upload and download. Lines with any other count are
                                        ' skipped without being counted as errors.
                                        If strSplitData.Length = 7 Then
                                            '-- Kye set ---
                                            strComName = strSplitData(0)
                                            intTargetInclusionFlag = 1
                                            intValidDataFlag = 1
                                            ' Thousands separators are removed before conversion,
                                            ' so "1,234.5" becomes "1234.5". The total is the sum
                                            ' of the two, so upload 2.5 and download 4 give 6.5.
                                            sngUploadUsage = pIn2Number(strSplitData(5).Replace(",", ""))
                                            sngDownloadUsage = pIn2Number(strSplitData(6).Replace(",", ""))
                                            sngTotalUsage = sngDownloadUsage + sngUploadUsage

                                            '--- Negative Check---
                                            If sngDownloadUsage < 0 Or sngUploadUsage < 0 Then
                                                intValidDataFlag = 0
                                                intDownClassification = 0
                                                intUpClassification = 0
                                                intTotalClassification = 0
                                            Else
                                                ' With upload 2.5, download 4 and total 6.5, the
                                                ' classes are 3 for upload, 5 for download and 7 for
                                                ' the total.
                                                intDownClassification = GetClassification(sngDownloadUsage)
                                                intUpClassification = GetClassification(sngUploadUsage)
                                                intTotalClassification = GetClassification(sngTotalUsage)
                                            End If
                                            '--- DateTime Check---
                                            If IsDate(strSplitData(1)) Then
                                                datWork = CDate(strSplitData(1))
                                                intTargetHour = pIn2Number(datWork.ToString("HH")) ' 対象時間取得
                                                intDayOfWeek = datWork.DayOfWeek ' 曜日番号取得
                                            Else
                                                intTargetHour = 0
                                            End If
                                            ' Inclusion is decided by whole hour with both ends
                                            ' inclusive. With start 9 and end 18, a row at 18:45
                                            ' has hour 18 and is included, while a row at 19:00 is
                                            ' excluded. A row with an unparsable time has hour 0
                                            ' and is only included when the start is 0 or 99.
                                            If intTimeFrom = 99 Then
                                                intTargetInclusionFlag = 1
                                            ElseIf intTimeFrom <= intTargetHour And intTimeEnd >= intTargetHour Then
                                                intTargetInclusionFlag = 1
                                            Else
                                                intTargetInclusionFlag = 0
                                            End If

                                            '
                                            '   レコード追加
                                            '
                                            ' create sub table to records SQL文" ----------
                                            cmd.Parameters.Clear()
                                            strSQL = " InSert Into T_PCINFO ( " '-- データ追加のSQLコマンド
                                            strSQL &= "  コンピュータ名"
                                            strSQL &= " ,年月日時間"
                                            strSQL &= " ,年月日"
                                            strSQL &= " ,時"
                                            strSQL &= " ,曜日"
                                            strSQL &= " ,曜日番号"
                                            strSQL &= " ,CPU使用率"
                                            strSQL &= " ,空きメモリ"
                                            strSQL &= " ,ディスクIO使用率"
                                            strSQL &= " ,送信"
                                            strSQL &= " ,受信"
                                            strSQL &= " ,送受信"
                                            strSQL &= " ,送信分類"
                                            strSQL &= " ,受信分類"
                                            strSQL &= " ,送受信分類"
                                            strSQL &= " ,集計対象フラグ"
                                            strSQL &= " ,有効データフラグ"
                                            strSQL &= " ) Values ("
                                            ' OleDb binds "?" placeholders by position, not by the
                                            ' names given, so the two AddWithValue calls must stay
                                            ' in the same order as the first two placeholders.
                                            ' Every other value is written into the SQL text as a
                                            ' literal.
                                            strSQL &= "  ?"
                                            cmd.Parameters.AddWithValue("@コンピュータ名", strComName)
                                            strSQL &= " ,?"
                                            ' The raw timestamp text is stored as given. The 年月日
                                            ' column gets the date as yyyy/MM/dd text, or "-" when
                                            ' it cannot be parsed, and the calendar UPDATE below
                                            ' joins on this column.
                                            cmd.Parameters.AddWithValue("@年月日時間", strSplitData(1))
                                            strSQL &= " ,'" & If(IsDate(strSplitData(1)), CDate(strSplitData(1)).ToString("yyyy/MM/dd"), "-") & "'"
                                            If IsDate(strSplitData(1)) Then
                                                strSQL &= " , " & intTargetHour.ToString("00")
                                                ' "ddd" gives the abbreviated day name of the
                                                ' current culture, and the calendar UPDATE below
                                                ' overwrites it for dates found in the calendar
                                                ' table.
                                                strSQL &= " ,'" & datWork.ToString("ddd") & "'"
                                                strSQL &= " , " & intDayOfWeek.ToString
                                            Else
                                                strSQL &= " ,0  "  ' 時
                                                strSQL &= " ,'-'"  ' 曜日
                                                strSQL &= " ,0  "  ' 曜日番号
                                            End If
                                            ' CPU, free memory and disk IO are not range-checked.
                                            ' They are only stripped of commas, converted and
                                            ' written with three decimals.
                                            strSQL &= " , " & pIn2Number(strSplitData(2).Replace(",", "")).ToString("0.000") '-- CPU使用率
                                            strSQL &= " , " & pIn2Number(strSplitData(3).Replace(",", "")).ToString("0.000") '-- 空きメモリ
                                            strSQL &= " , " & pIn2Number(strSplitData(4).Replace(",", "")).ToString("0.000") '-- ディスクIO使用率
                                            strSQL &= " , " & sngUploadUsage.ToString("0.000")   'ここで処理したデータが入ります    '-- 送信
                                            strSQL &= " , " & sngDownloadUsage.ToString("0.000") 'ここで処理したデータが入ります    '-- 受信
                                            strSQL &= " , " & sngTotalUsage.ToString("0.000")    'ここで処理したデータが入ります    '-- 送受信
                                            ' The order is send, then receive, then total,
                                            ' matching the column list above, so the upload class
                                            ' goes first.
                                            strSQL &= " , " & intUpClassification.ToString
                                            strSQL &= " , " & intDownClassification.ToString
                                            strSQL &= " , " & intTotalClassification.ToString
                                            strSQL &= " , " & intTargetInclusionFlag.ToString
                                            strSQL &= " , " & intValidDataFlag.ToString
                                            strSQL &= " ) "
                                            cmd.CommandText = strSQL
                                            ' A failed insert does not stop the file and is not
                                            ' counted as a row. Like a failed file it counts as an
                                            ' error, so the first one in a run shows a message
                                            ' box, and reading continues with the next line.
                                            Try
                                                cmd.ExecuteNonQuery()
                                                dblRow = dblRow + 1
                                            Catch ex As Exception
                                                longErrCount = longErrCount + 1
                                                rMsg = "ImportPcInfLogCSVToMDB.レコード追加でエラーがありました." & vbNewLine & " " & ex.Message & vbNewLine & "のエラーがありました."
                                                If longErrCount = 1 Then MessageBox.Show(Me, rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            End Try
                                        End If
                                    End If
                                End If

                            Loop While strBuf IsNot Nothing ' 終端行に達した(nullが返却されて来た)

                            sr.Close()
                            '

                        Catch ex As Exception
                            ' An exception ends and closes the current file, and the loop moves on
                            ' to the next one. Only the first such error in a run shows a message
                            ' box, and later ones are only counted.
                            If sr IsNot Nothing Then sr.Close()
                            longErrCount = longErrCount + 1
                            If longErrCount = 1 Then
                                rMsg = "ImportPcInfLogCSVToMDB.レコード追加でエラーがありました."
                                rMsg &= vbNewLine & " " & ex.Message
                                rMsg &= vbNewLine & "のエラーがありました."
                                MessageBox.Show(Me, rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                strBikou = rMsg.Replace(vbNewLine, " ")
                            End If
                        End Try

                    Next
                End If
                '
                '   日付加工
                '
                cmd.Parameters.Clear()
                ' This runs once after all files and covers the whole table, not only the new
                ' rows. It sets each row's weekday from the calendar table where the 年月日 text
                ' matches, and rows with "-" or with dates missing from the calendar keep their
                ' own weekday text.
                strSQL = "UPDATE T_PCINFO AS t "
                strSQL &= "    INNER JOIN カレンダー AS k "
                strSQL &= "        ON t.年月日 = k.年月日 "
                strSQL &= " SET t.曜日 = [k].[曜日]"
                cmd.CommandText = strSQL
                Try
                    ' An error in either UPDATE only goes into rMsg. The import still finishes and
                    ' records its time.
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    rMsg = ex.Message
                End Try

                ' Clears the inclusion flag on rows whose weekday is marked 0 in the weekday
                ' settings. It only lowers flags from 1 to 0 and never raises them, so the
                ' hour-window result stands on other days. It relies on the previous UPDATE having
                ' set the weekday text.
                strSQL = "UPDATE T_PCINFO AS t "
                strSQL &= "    INNER JOIN 曜日フラグ設定 AS y "
                strSQL &= "        ON t.曜日 = y.曜日 "
                strSQL &= " SET   t.集計対象フラグ = [y].[集計対象フラグ]"
                strSQL &= " WHERE t.集計対象フラグ = 1"
                strSQL &= " AND   y.集計対象フラグ = 0 "
                cmd.CommandText = strSQL
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    rMsg = ex.Message
                End Try

                ' The completion time is saved as PREV_YMD when the form closes. It is recorded
                ' even when some files or rows failed, but not when the outer Catch is reached.
                lblPrevYMD.Text = Now.ToString("yyyy/MM/dd HH:mm:ss")
                '
            Catch ex As Exception
                ' Errors outside the per-file handling end up here, such as GetFiles throwing for
                ' a missing folder. This message is always shown, regardless of longErrCount.
                rMsg = "ImportPcInfLogCSVToMDB.レコード追加でエラーがありました."
                rMsg &= vbNewLine & " " & ex.Message
                rMsg &= vbNewLine & "のエラーがありました."
                MessageBox.Show(Me, rMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
        '
        objProgressBar.Visible = False
        objProgressBar.Value = 0
        Application.DoEvents()

    End Function

    ''' <summary>
    ''' 分類番号判定
    ''' </summary>
    ''' <param name="sngNumber">対象数値</param>
    ''' <returns> 分類番号 </returns>
    ''' <remarks>PC'状況データ分析データ用</remarks> 
    Private Function GetClassification(ByVal sngNumber As Single) As Integer

        ' Buckets a non-negative amount into a class named by its upper bound: 1, 3, 5, 7, 10, 15,
        ' 20, 25, 30, 35 or 40, and 45 for anything above 40.
        Dim intClassification As Integer = 1  ' 分類番号

        ' The ranges share their end points and Select Case takes the first match, so a boundary
        ' value falls into the lower class: 1 gives 1, 3 gives 3 and 10 gives 10, while 1.01 gives
        ' 3 and 40.5 gives 45. A negative value would also give 45, but the caller sets the
        ' classes to 0 for negatives instead of calling this.
        Select Case sngNumber
            Case 0 To 1
                intClassification = 1

            Case 1 To 3
                intClassification = 3

            Case 3 To 5
                intClassification = 5

            Case 5 To 7
                intClassification = 7

            Case 7 To 10
                intClassification = 10

            Case 10 To 15
                intClassification = 15

            Case 15 To 20
                intClassification = 20

            Case 20 To 25
                intClassification = 25

            Case 25 To 30
                intClassification = 30

            Case 30 To 35
                intClassification = 35

            Case 35 To 40
                intClassification = 40
            Case Else
                intClassification = 45

        End Select

        Return intClassification

    End Function

End Class
