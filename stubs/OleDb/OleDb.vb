' Stand-in for the System.Data.OleDb members that meldaTra calls. Mono has no OLE DB and this
' machine has no Jet engine, so the connection's "Data Source" file (the .mdb) is opened as a
' SQLite database through Mono.Data.Sqlite. "?" placeholders bind by position, as in OLE DB, and
' Jet's "UPDATE a AS t INNER JOIN b AS k ON ... SET ..." is run in SQLite's UPDATE ... FROM form.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend mConn As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            Dim m As Match = Regex.Match(ConnectionString, "Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New InvalidOperationException("No Data Source in the connection string.")
            Dim strFile As String = m.Groups(1).Value.Trim()
            ' OLE DB opens an existing database only.
            If Not IO.File.Exists(strFile) Then Throw New IO.FileNotFoundException("Database not found.", strFile)
            mConn = New SqliteConnection("Data Source=" & strFile & ";Version=3")
            mConn.Open()
        End Sub

        Public Sub Close()
            If mConn IsNot Nothing Then mConn.Close()
            mConn = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Function ExecuteNonQuery() As Integer
            If Connection Is Nothing OrElse Connection.mConn Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Using cmd As SqliteCommand = Connection.mConn.CreateCommand()
                Dim i As Integer = -1
                ' Each "?" outside a quoted literal becomes a numbered name, bound in order.
                cmd.CommandText = Regex.Replace(ToSqlite(CommandText), "'[^']*'|\?",
                    Function(m As Match) If(m.Value = "?", NextName(i), m.Value))
                For n As Integer = 0 To Parameters.Count - 1
                    cmd.Parameters.AddWithValue("@p" & n, Parameters(n).Value)
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function NextName(ByRef i As Integer) As String
            i += 1
            Return "@p" & i
        End Function

        ' UPDATE a AS t INNER JOIN b AS k ON cond SET t.x = v [WHERE w]
        '   -> UPDATE a AS t SET x = v FROM b AS k WHERE cond [AND (w)]
        Private Shared Function ToSqlite(ByVal strSQL As String) As String
            Dim m As Match = Regex.Match(strSQL.Trim(),
                "^UPDATE\s+(\S+)\s+AS\s+(\w+)\s+INNER\s+JOIN\s+(\S+)\s+AS\s+(\w+)\s+ON\s+(.+?)\s+SET\s+(.+?)(?:\s+WHERE\s+(.+))?$",
                RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return strSQL
            Dim strAlias As String = m.Groups(2).Value
            ' SQLite names the column being set without its table.
            Dim strSet As String = Regex.Replace(m.Groups(6).Value, "(^|,)\s*\[?" & strAlias & "\]?\.", "$1 ")
            Dim strWhere As String = m.Groups(5).Value
            If m.Groups(7).Success Then strWhere &= " AND (" & m.Groups(7).Value & ")"
            Return "UPDATE " & m.Groups(1).Value & " AS " & strAlias & " SET " & strSet &
                   " FROM " & m.Groups(3).Value & " AS " & m.Groups(4).Value & " WHERE " & strWhere
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
