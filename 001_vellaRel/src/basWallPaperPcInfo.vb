Module basWallPaperPcInfo

    ' The NIC names to choose from; the settings dialog lists them.
    Public pNicName() As String

End Module
