' Stand-in for the Windows Update Agent library (WUApiLib, a COM library; there is no COM here):
' the members that vellaRel calls. A search for installed software ("IsInstalled=1") answers with
' this machine's installed packages from Debian's package status file; no package has KB numbers.
Namespace WUApiLib

    Public Interface IUpdate
        ReadOnly Property Title As String
        ReadOnly Property KBArticleIDs As List(Of String)
    End Interface

    Public Interface ISearchResult
        ReadOnly Property Updates As List(Of IUpdate)
    End Interface

    Public Interface IUpdateSearcher
        Function Search(ByVal criteria As String) As ISearchResult
    End Interface

    Public Class UpdateSessionClass
        Public Function CreateUpdateSearcher() As IUpdateSearcher
            Return New UpdateSearcher
        End Function
    End Class

    Friend Class InstalledPackage
        Implements IUpdate
        Public Property Title As String Implements IUpdate.Title
        Public ReadOnly Property KBArticleIDs As New List(Of String) Implements IUpdate.KBArticleIDs
    End Class

    Friend Class SearchResult
        Implements ISearchResult
        Public ReadOnly Property Updates As New List(Of IUpdate) Implements ISearchResult.Updates
    End Class

    Friend Class UpdateSearcher
        Implements IUpdateSearcher

        Public Function Search(ByVal criteria As String) As ISearchResult Implements IUpdateSearcher.Search
            Dim result As New SearchResult
            ' Nothing is waiting to be installed here: only installed software is listed.
            If Not criteria.Replace(" ", "").ToLower().Contains("isinstalled=1") Then Return result
            Dim strStatus As String = If(Environment.GetEnvironmentVariable("DPKG_STATUS"), "/var/lib/dpkg/status")
            If Not File.Exists(strStatus) Then Return result
            Dim strName As String = "", strVersion As String = "", bolInstalled As Boolean = False
            For Each strLine As String In File.ReadAllLines(strStatus).Concat({""})
                If strLine.StartsWith("Package: ") Then strName = strLine.Substring(9).Trim()
                If strLine.StartsWith("Version: ") Then strVersion = strLine.Substring(9).Trim()
                If strLine.StartsWith("Status: ") Then bolInstalled = strLine.EndsWith(" installed")
                If strLine.Length = 0 Then
                    If bolInstalled AndAlso strName.Length > 0 Then result.Updates.Add(New InstalledPackage With {.Title = strName & " " & strVersion})
                    strName = "" : strVersion = "" : bolInstalled = False
                End If
            Next
            Return result
        End Function
    End Class

End Namespace
