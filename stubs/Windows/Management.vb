' Stand-in for the System.Management (WMI) members that vellaRel calls: Mono's System.Management
' throws NotImplementedException. Only the class Win32_Share is served: this machine's shared
' folders, read from the Samba configuration (/etc/samba/smb.conf, or the file that the
' environment variable SMB_CONF names), each with its Name and Path.
Namespace System.Management

    Public Class ManagementObject
        Private ReadOnly mProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(ByVal propertyName As String) As Object
            Get
                ' In this stub, a property that was never set gives Nothing. System.Management
                ' instead throws a ManagementException for an unknown property.
                Return If(mProperties.ContainsKey(propertyName), mProperties(propertyName), Nothing)
            End Get
            Set(value As Object)
                mProperties(propertyName) = value
            End Set
        End Property
    End Class

    Public Class ManagementClass
        Private ReadOnly mPath As String

        Public Sub New(ByVal path As String)
            mPath = path
        End Sub

        Public Function GetInstances() As List(Of ManagementObject)
            If Not String.Equals(mPath, "Win32_Share", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Only Win32_Share is served here.")
            End If
            Dim lst As New List(Of ManagementObject)
            Dim strConf As String = If(Environment.GetEnvironmentVariable("SMB_CONF"), "/etc/samba/smb.conf")
            If Not File.Exists(strConf) Then Return lst
            Dim mo As ManagementObject = Nothing
            For Each strRaw As String In File.ReadAllLines(strConf)
                Dim strLine As String = strRaw.Trim()
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    Dim strName As String = strLine.Substring(1, strLine.Length - 2).Trim()
                    ' [global] holds settings, not a share.
                    mo = Nothing
                    If Not strName.Equals("global", StringComparison.OrdinalIgnoreCase) Then
                        mo = New ManagementObject
                        mo("Name") = strName
                        mo("Path") = ""
                        lst.Add(mo)
                    End If
                ElseIf mo IsNot Nothing AndAlso strLine.Contains("=") AndAlso Not strLine.StartsWith("#") AndAlso Not strLine.StartsWith(";") Then
                    Dim intLoc As Integer = strLine.IndexOf("="c)
                    If strLine.Substring(0, intLoc).Trim().Equals("path", StringComparison.OrdinalIgnoreCase) Then
                        mo("Path") = strLine.Substring(intLoc + 1).Trim()
                    End If
                End If
            Next
            Return lst
        End Function
    End Class

End Namespace
