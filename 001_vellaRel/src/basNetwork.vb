Imports System.Net.NetworkInformation

Module basNetwork

    Public Structure pinfNetworkVolume
        Dim strNicName As String
        Dim dblSendMB As Double
        Dim dblReceivedMB As Double
        Dim dblSendPercent As Double
        Dim dblReceivedPercent As Double
    End Structure

    ' Bytes sent and received per NIC at the last sample, and when it was taken.
    Private mLastSent As New Dictionary(Of String, Long)
    Private mLastReceived As New Dictionary(Of String, Long)
    Private mLastTime As Date = Date.MinValue

    ' Per working NIC: the traffic since the last sample, in MB, and its share of the link speed
    ' in %. The first sample of a NIC counts none.
    Public Function pGetNetDataVolume() As List(Of pinfNetworkVolume)
        Dim lst As New List(Of pinfNetworkVolume)
        Dim dtNow As Date = Now
        Dim dblSeconds As Double = (dtNow - mLastTime).TotalSeconds
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If nic.OperationalStatus <> OperationalStatus.Up OrElse nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
            Dim stat As IPv4InterfaceStatistics = nic.GetIPv4Statistics()
            Dim inf As New pinfNetworkVolume With {.strNicName = nic.Name}
            If mLastSent.ContainsKey(nic.Name) Then
                Dim lngSent As Long = stat.BytesSent - mLastSent(nic.Name)
                Dim lngReceived As Long = stat.BytesReceived - mLastReceived(nic.Name)
                inf.dblSendMB = lngSent / (1024 * 1024)
                inf.dblReceivedMB = lngReceived / (1024 * 1024)
                If nic.Speed > 0 AndAlso dblSeconds > 0 Then
                    inf.dblSendPercent = lngSent * 8 / dblSeconds / nic.Speed * 100
                    inf.dblReceivedPercent = lngReceived * 8 / dblSeconds / nic.Speed * 100
                End If
            End If
            mLastSent(nic.Name) = stat.BytesSent
            mLastReceived(nic.Name) = stat.BytesReceived
            lst.Add(inf)
        Next
        mLastTime = dtNow
        Return lst
    End Function

End Module
