Module basComm

    Public Enum eRetCode
        failed = -1
        successful = 0
        ok = 1
    End Enum

    Public Enum eGetSave
        eGet
        eSave
    End Enum

    ' The shared result variable of the forms' calls.
    Public pRetVal As eRetCode = eRetCode.successful
    ' Set by the settings dialog when the user changed something.
    Public pChangeData As Boolean = False

    Private Const mFOLDER_GALRATEC As String = "Galratec"

    Public Function pGetComputerName() As String
        Return System.Environment.MachineName
    End Function

    Public Function pGetUserName() As String
        Return System.Environment.UserName
    End Function

    ' The time since the OS started, as "d日 HH:mm".
    Public Function pGetSyetemUpTime() As String
        Dim tsUp As TimeSpan = TimeSpan.FromMilliseconds(System.Environment.TickCount And Integer.MaxValue)
        Return tsUp.Days & "日 " & tsUp.Hours.ToString("00") & ":" & tsUp.Minutes.ToString("00")
    End Function

    Public Function pAddRightSpace(ByVal strIn As String, ByVal intLen As Integer) As String
        Return pIn2String(strIn, False, "").PadRight(intLen)
    End Function

    ' Text to number; 0 when it is not a number. Decimals are kept.
    Public Function pIn2Number(ByVal objIn As Object) As Double
        If IsNull(objIn, True) Then Return 0
        If Not IsNumeric(objIn) Then Return 0
        Return CDbl(objIn)
    End Function

    Public Function pIn2Numeric(ByVal strIn As String) As Double
        Return pIn2Number(strIn)
    End Function

    Public Function pIn2String(ByVal objIn As Object, ByVal bolEmptyIsNull As Boolean, ByVal strDefault As String) As String
        If IsNull(objIn, bolEmptyIsNull) Then Return strDefault
        Return CStr(objIn)
    End Function

    ' Nothing and DBNull are null; with bolEmptyIsNull an empty text is too.
    Public Function IsNull(ByVal objIn As Object, ByVal bolEmptyIsNull As Boolean) As Boolean
        If objIn Is Nothing OrElse IsDBNull(objIn) Then Return True
        Return bolEmptyIsNull AndAlso CStr(objIn).Length = 0
    End Function

    Public Sub pOSShoutDownBat()
        Call ExecuteBat("ShutDown.bat", "shutdown.exe /s /t 0")
    End Sub

    Public Sub pOSRebootBat()
        Call ExecuteBat("Reboot.bat", "shutdown.exe /r /t 0")
    End Sub

    Public Sub pOSReboot()
        Process.Start("shutdown.exe", "/r /t 0")
    End Sub

    ' Writes the command to a .bat file beside the program and runs it through the command processor.
    Private Sub ExecuteBat(ByVal strFile As String, ByVal strCmd As String)
        Dim strBat As String = pAdd_PathFile(pGetAppPath(), strFile)
        Using sw As New IO.StreamWriter(strBat, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            sw.WriteLine("@echo off")
            sw.WriteLine(strCmd)
        End Using
        Process.Start("cmd.exe", "/c """ & strBat & """")
    End Sub

    ' Runs a file elevated (runas); a .bat file goes through the command processor, as Windows does.
    Public Function pExecuteElevated(ByVal strFile As String, ByVal strArguments As String, ByVal strWorkFolder As String, ByVal bolWait As Boolean) As eRetCode
        Dim psi As ProcessStartInfo = If(IO.Path.GetExtension(strFile).ToLower = ".bat",
            New ProcessStartInfo("cmd.exe", ("/c """ & strFile & """ " & strArguments).Trim),
            New ProcessStartInfo(strFile, strArguments))
        psi.Verb = "runas"
        psi.UseShellExecute = True
        If Not IsNull(strWorkFolder, True) Then psi.WorkingDirectory = strWorkFolder
        Try
            Dim objProcess As Process = Process.Start(psi)
            If bolWait AndAlso objProcess IsNot Nothing Then objProcess.WaitForExit()
            Return eRetCode.successful
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    Public Function pGetAppPath() As String
        Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function pGetAppVersion() As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
    End Function

    Public Function pGetApp2RouteName() As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    End Function

    Public Function pGetApp2RouteExecuteName() As String
        Return IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ' The per-user settings folder of all our programs.
    Public Function pGetPath2Galratec() As String
        Dim strPath As String = pAdd_PathFile(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), mFOLDER_GALRATEC)
        pCreatePath(strPath)
        Return strPath
    End Function

    ' This program's own settings folder under it.
    Public Function pGetPath2GalratecAppSettingExeRoute() As String
        Dim strPath As String = pAdd_PathFile(pGetPath2Galratec(), pGetApp2RouteName())
        pCreatePath(strPath)
        Return strPath
    End Function

End Module
