Imports System.Net

Module basCommNet4
    Public Sub pSleepDoEvents(mSec As Long)
        Dim I As Long
        ' Waits in 10 ms slices, rounding up: 25 gives 30 ms; zero or less skips.
        For I = 0 To mSec - 1 Step 10
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    Public Function pURLDecode(strIn As String) As String
        ' If decoding throws, the input comes back unchanged.
        Dim strRsl As String = strIn
        Try
            strRsl = System.Net.WebUtility.UrlDecode(strIn)
        Catch ex As Exception

        End Try
        Return strRsl
    End Function
End Module
