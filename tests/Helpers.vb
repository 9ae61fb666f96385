Imports System.Reflection

' Reaches the forms' own members and answers their dialogs, as a user would.
Friend Module Helpers

    Private Const ALL As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Friend Function Ctl(ByVal obj As Object, ByVal strName As String) As Object
        Dim p As PropertyInfo = obj.GetType().GetProperty(strName, ALL)
        If p IsNot Nothing Then Return p.GetValue(obj)
        Return obj.GetType().GetField(strName, ALL).GetValue(obj)
    End Function

    Friend Function Run(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Try
            Return obj.GetType().GetMethod(strName, ALL).Invoke(obj, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ' Calls a member of one of the programs' modules, e.g. ModuleCall(GetType(frmX), "basComm", "pGetAppPath").
    Friend Function ModuleCall(ByVal formType As Type, ByVal strModule As String, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = formType.Assembly.GetType(formType.Namespace & "." & strModule)
        Try
            Return t.GetMethod(strName, ALL).Invoke(Nothing, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ' Points the Windows programs' stand-ins at a new log, and reads it once it holds every text.
    Friend Function NewStubLog() As String
        Dim strLog As String = Path.Combine(NewFolder("stublog"), "stub.log")
        Environment.SetEnvironmentVariable("STUB_LOG", strLog)
        Return strLog
    End Function

    Friend Function ReadStubLog(ByVal strLog As String, ByVal ParamArray texts() As String) As String
        Dim strText As String = ""
        For i As Integer = 1 To 100
            If File.Exists(strLog) Then strText = File.ReadAllText(strLog)
            If texts.All(Function(t) strText.Contains(t)) Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return strText
    End Function

    Friend Sub Click(ByVal frm As Object, ByVal strHandler As String)
        Run(frm, strHandler, frm, EventArgs.Empty)
    End Sub

    ' A fresh folder under the test run's own temporary folder.
    Friend Function NewFolder(ByVal strName As String) As String
        Dim strPath As String = Path.Combine(Path.GetTempPath(), "tests_" & Process.GetCurrentProcess().Id, strName)
        If Directory.Exists(strPath) Then Directory.Delete(strPath, True)
        Directory.CreateDirectory(strPath)
        Return strPath
    End Function

End Module

' Answers every modal dialog that opens while it lives, and keeps their texts; with an action, the
' action works the dialog instead.
Friend Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly mAnswer As DialogResult
    Private ReadOnly mAction As Action(Of Form)
    Private WithEvents mTimer As New Timer With {.Interval = 50}

    Public Sub New(ByVal answer As DialogResult, Optional ByVal action As Action(Of Form) = Nothing)
        mAnswer = answer
        mAction = action
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frm.Modal AndAlso frm.Visible Then
                Dim fld As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Texts.Add(If(fld Is Nothing, frm.Text, CStr(fld.GetValue(frm))))
                If mAction Is Nothing Then frm.DialogResult = mAnswer Else mAction(frm)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
    End Sub
End Class
