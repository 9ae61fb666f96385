''' <summary>
''' Wraps System.IO and shell calls so that callers get eRetCode results or plain values. The
''' create, delete and Explorer functions catch every error and return failed. pAdd_PathFile joins
''' paths as plain text, and the settings code uses it to build its file names.
''' </summary>
Module basFile

    ''' <summary>
    ''' For a missing file, lngSize stays 0 and datLastWrite stays Date.MinValue.
    ''' </summary>
    Public Structure pinfFile
        Dim strFullName As String
        Dim strName As String
        Dim lngSize As Long
        Dim datLastWrite As Date
    End Structure

    Public Function pChk_File(ByVal strFile As String) As eRetCode
        Return If(IO.File.Exists(strFile), eRetCode.successful, eRetCode.failed)
    End Function

    Public Function pChk_Folder(ByVal strFolder As String) As eRetCode
        Return If(IO.Directory.Exists(strFolder), eRetCode.successful, eRetCode.failed)
    End Function

    ' strDrive is a drive letter ("C") or a drive's root name.
    Public Function pDriveExists(ByVal strDrive As String) As eRetCode
        For Each objDrv As IO.DriveInfo In IO.DriveInfo.GetDrives()
            ' Matching is by prefix, ignoring case: "C" matches "C:\", and "" matches the first
            ' ready drive. A drive that is not ready, such as an empty card reader, counts as
            ' missing.
            If objDrv.Name.StartsWith(strDrive, StringComparison.OrdinalIgnoreCase) AndAlso objDrv.IsReady Then Return eRetCode.successful
        Next
        Return eRetCode.failed
    End Function

    ' Opens a folder, or the folder of a file with the file selected, in Explorer.
    Public Function pOpenExploer(ByVal strPath As String) As eRetCode
        ' A backslash before the closing quote is doubled, so that it does not escape the quote ("C:\").
        Dim strArg As String = """" & strPath & If(strPath.EndsWith("\"), "\", "") & """"
        Try
            ' An existing file gets /select, so Explorer opens its folder with the file
            ' highlighted. Anything else, including a missing path, is passed as a folder.
            ' successful only means explorer.exe started.
            If pChk_File(strPath) = eRetCode.successful Then
                Process.Start("explorer.exe", "/select," & strArg)
            Else
                Process.Start("explorer.exe", strArg)
            End If
            Return eRetCode.successful
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    Public Function pCreateFolder(ByVal strFolder As String) As eRetCode
        Try
            ' CreateDirectory also makes every missing parent folder, so pCreatePath only forwards
            ' to this function.
            If Not IO.Directory.Exists(strFolder) Then IO.Directory.CreateDirectory(strFolder)
            Return eRetCode.successful
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    ' Makes every missing folder of the path.
    Public Function pCreatePath(ByVal strPath As String) As eRetCode
        Return pCreateFolder(strPath)
    End Function

    Public Function pFolderDelete(ByVal strFolder As String) As eRetCode
        Try
            ' The delete is recursive, including the folder's contents. A folder that is already
            ' gone counts as successful.
            If IO.Directory.Exists(strFolder) Then IO.Directory.Delete(strFolder, True)
            Return eRetCode.successful
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
        ' Adds a separator only when strPath has none: "C:\a" and "C:\a\" with "b.ini" both give
        ' "C:\a\b.ini". strFile is appended as it is.
        If strPath.EndsWith("\") OrElse strPath.EndsWith(IO.Path.DirectorySeparatorChar) Then Return strPath & strFile
        Return strPath & IO.Path.DirectorySeparatorChar & strFile
    End Function

    ' Path.Combine: a full path in strFile is returned as it is.
    Public Function pAdd_PathFileNet(ByVal strPath As String, ByVal strFile As String) As String
        Return IO.Path.Combine(strPath, strFile)
    End Function

    Public Function pGetFilePathName2LastPathNameNet(ByVal strPath As String) As String
        ' Trailing separators are trimmed first, so "C:\a\b\" gives "b" rather than "".
        Return IO.Path.GetFileName(strPath.TrimEnd(IO.Path.DirectorySeparatorChar, "\"c))
    End Function

    Public Function pGetFileInfo(ByVal strFile As String, ByVal bolNoSize As Boolean) As pinfFile
        Dim inf As New pinfFile
        Dim objFile As New IO.FileInfo(strFile)
        inf.strFullName = objFile.FullName
        inf.strName = objFile.Name
        ' FileInfo does not throw for a missing file, so the two names are filled in either way.
        If objFile.Exists Then
            inf.datLastWrite = objFile.LastWriteTime
            If Not bolNoSize Then inf.lngSize = objFile.Length
        End If
        Return inf
    End Function

    ' A folder dialog; "" when cancelled.
    Public Function pOpenFolderDialog(ByVal strTitle As String, ByVal strFolder As String, ByVal bolNewFolder As Boolean) As String
        Using dlg As New FolderBrowserDialog
            dlg.Description = strTitle
            ' Presetting SelectedPath opens the dialog at that folder.
            dlg.SelectedPath = strFolder
            dlg.ShowNewFolderButton = bolNewFolder
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.SelectedPath
        End Using
        Return ""
    End Function

End Module
