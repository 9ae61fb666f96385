' Helpers for pausing while the window keeps responding, and for URL-decoding text with a fallback
' to the original input.
Option Explicit On
Option Strict On

Imports System.Net
Imports System.Net.NetworkInformation

Module basCommNet4
    Public Sub pSleepDoEvents(mSec As Long)
        ' Sleeps in 10 ms slices and pumps messages after each one, so a request of 25 runs slices
        ' at 0, 10 and 20 (about 30 ms); zero or less skips the loop.
        For a = 0 To mSec - 1 Step 10
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        Next
    End Sub

    Public Function pURLDecode(strIn As String) As String

        Dim strOut As String = strIn

        ' If decoding throws, strOut still holds strIn, so the caller gets the input back
        ' unchanged.
        Try

            strOut = WebUtility.UrlDecode(strIn)

        Catch ex As Exception

        End Try
        Return strOut
    End Function
End Module
