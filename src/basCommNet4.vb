Imports System.Net

Module basCommNet4
    ''' <summary>
    ''' Each 10 ms pause is followed by DoEvents, so the UI keeps handling messages and its event
    ''' handlers can run while this waits.
    ''' </summary>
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

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 共有フォルダの接続・切断（net use）
    '-----------------------------------------------------------------------------------------
    Public Function pConnectShare(strShare As String, strUser As String, strPassword As String) As eRetCode
        ' Builds a net use argument of the form "share" "password" /user:"user", with each value
        ' quoted by QuoteNetArg.
        Return RunNetUse(QuoteNetArg(strShare) & " " & QuoteNetArg(strPassword) & " /user:" & QuoteNetArg(strUser))
    End Function

    Public Function pDisConnectShare(strShare As String) As eRetCode
        ' /y answers net use's confirmation prompts, so the hidden process does not wait for
        ' input.
        Return RunNetUse(QuoteNetArg(strShare) & " /delete /y")
    End Function

    Private Function QuoteNetArg(strValue As String) As String
        ' 二重引用符で囲む（" の前の \ と末尾の \ は二重にする）
        Dim strEsc As String = System.Text.RegularExpressions.Regex.Replace(strValue, "(\\*)""", "$1$1\""")
        ' Trailing backslashes are doubled so the closing quote stays a quote: C:\dir\ becomes
        ' "C:\dir\\".
        Return """" & System.Text.RegularExpressions.Regex.Replace(strEsc, "(\\+)$", "$1$1") & """"
    End Function

    Private Function RunNetUse(strArg As String) As eRetCode
        Dim myP As New System.Diagnostics.Process
        Try
            ' Uses the full path under the system directory instead of a PATH search.
            myP.StartInfo.FileName = System.IO.Path.Combine(System.Environment.SystemDirectory, "net.exe")
            myP.StartInfo.Arguments = "use " & strArg
            ' With shell execution off, CreateNoWindow takes effect and no console window appears.
            myP.StartInfo.UseShellExecute = False
            myP.StartInfo.CreateNoWindow = True
            myP.Start()
            myP.WaitForExit()
            ' Only exit code 0 counts as ok; a nonzero code or any exception returns failed.
            If myP.ExitCode = 0 Then Return eRetCode.ok
        Catch ex As Exception
        End Try
        Return eRetCode.failed
    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： プログラムを起動し、入力待ちになるまで待つ（intWait : ミリ秒, -1 : 無制限）
    '-----------------------------------------------------------------------------------------
    Public Function pProcessWait(strFile As String, strArg As String, intWait As Integer, strWorkFolder As String, intStyle As Integer) As eRetCode
        Dim myP As New System.Diagnostics.Process
        Try
            myP.StartInfo.FileName = strFile
            myP.StartInfo.Arguments = strArg
            myP.StartInfo.WindowStyle = CType(intStyle, System.Diagnostics.ProcessWindowStyle)
            If Len(strWorkFolder) > 0 Then myP.StartInfo.WorkingDirectory = strWorkFolder
            myP.Start()
            ' The timeout result is ignored, so ok is returned even when the wait runs out; a
            ' process without a graphical interface throws here and gives failed after it has
            ' already started.
            myP.WaitForInputIdle(intWait)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function
End Module
