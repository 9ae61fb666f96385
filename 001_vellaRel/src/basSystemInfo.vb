Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports Microsoft.Win32

Module basSystemInfo

    ' The oldest OS version the caller accepts (Windows NT version x 10).
    Public Enum eOsVersion
        win2000 = 50
    End Enum

    Private Const mREG_RUN As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    ' The OS name and version; "" for a Windows older than eMinimum.
    Public Function pGetOSVersion(ByVal eMinimum As eOsVersion) As String
        Dim os As OperatingSystem = System.Environment.OSVersion
        If os.Platform = PlatformID.Win32NT AndAlso os.Version.Major * 10 + os.Version.Minor < eMinimum Then Return ""
        Return os.VersionString
    End Function

    ' This PC's first IPv4 address on a working network card; "" when there is none.
    Public Function pGetIpAddress() As String
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If nic.OperationalStatus = OperationalStatus.Up AndAlso nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each addr As UnicastIPAddressInformation In nic.GetIPProperties().UnicastAddresses
                    If addr.Address.AddressFamily = AddressFamily.InterNetwork Then Return addr.Address.ToString
                Next
            End If
        Next
        Return ""
    End Function

    ' successful when the program has its value under the current user's Run key.
    Public Function pChkRegKey2AutoStart() As eRetCode
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(mREG_RUN)
            If key IsNot Nothing AndAlso key.GetValue(pGetApp2RouteName()) IsNot Nothing Then Return eRetCode.successful
        End Using
        Return eRetCode.failed
    End Function

    Public Function pREGSet2AutoRun() As eRetCode
        Try
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(mREG_RUN)
                key.SetValue(pGetApp2RouteName(), """" & System.Reflection.Assembly.GetExecutingAssembly().Location & """")
            End Using
            Return pChkRegKey2AutoStart()
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    Public Function pREGDel2AutoRun() As eRetCode
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(mREG_RUN, True)
                If key IsNot Nothing Then key.DeleteValue(pGetApp2RouteName(), False)
            End Using
            Return If(pChkRegKey2AutoStart() = eRetCode.failed, eRetCode.successful, eRetCode.failed)
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

End Module
