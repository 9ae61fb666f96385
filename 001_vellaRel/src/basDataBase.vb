Imports System.Data.OleDb

''' <summary>
''' Opens a Jet OLE DB connection to an .mdb file, adding the user and password only when they are
''' non-empty, and returns failed, optionally with a warning box.
''' </summary>
Module basDataBase

    ' Opens the Jet OLE DB connection to an .mdb file into rConn.
    Public Function pOLEDBConnectDB(ByVal strMDBFile As String, ByRef rConn As OleDbConnection, ByVal strUser As String, ByVal strPassword As String, ByVal bolShowMessage As Boolean) As eRetCode
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strMDBFile & ";"
        ' strUser and strPassword must not be Nothing, because .Length would throw here, outside
        ' the Try.
        If strUser.Length > 0 Then strConn &= "User ID=" & strUser & ";"
        If strPassword.Length > 0 Then strConn &= "Jet OLEDB:Database Password=" & strPassword & ";"
        Try
            rConn = New OleDbConnection(strConn)
            rConn.Open()
            Return eRetCode.successful
        Catch ex As Exception
            If bolShowMessage Then MessageBox.Show(ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return eRetCode.failed
        End Try
    End Function

End Module
