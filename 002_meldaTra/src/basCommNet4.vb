' Provides a pause that keeps the Windows Forms message loop responsive, and a URL decoder that
' returns the input unchanged if decoding throws.
Imports System.IO.Directory
Imports System.IO.File
#If DEBUG Then
Imports meldaTra.basLibClsDbg4UtilForVB2005
Imports meldaTra.basLibClsDbg4UtilForVB2005.clsDbgCLng
Imports meldaTra.basLibClsDbg4UtilForVB2005.clsDbgSec
#End If

Module basCommNet4

Public Sub pSleepDoEvents(ByVal mSec As Long) ' mSec:ミリ秒
Dim lngIdx As Long


    ' Sleeps in 10 ms slices, so the wait rounds up to a multiple of 10: mSec 25 runs at 0, 10 and
    ' 20, about 30 ms; zero or negative waits not at all.
    For lngIdx = 0 To (mSec - 1) Step 10
        System.Threading.Thread.Sleep(10)
        System.Windows.Forms.Application.DoEvents()
    Next 'lngIdx


End Sub

Public Function pURLDecode(ByVal strIn As String) As String
Dim strRet As String
    strRet = strIn
    Try
        ' If decoding throws, strRet keeps the copy of strIn set just above.
        strRet = System.Net.WebUtility.UrlDecode(strIn)
    Catch ex As Exception

    Finally

    End Try
    pURLDecode = strRet
End Function

End Module
