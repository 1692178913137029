'-----------------------------------------------------------------------------------------
' 機能   ： 代替品（スタブ）: リモートデスクトップ (mstsc.exe)
'          引数を記録し、環境変数 REMOTECONNECT_MSTSC_SECONDS の秒数（既定 3 秒）だけ動いて終了する
'          （stubs/env.sh が mkbundle でネイティブの mstsc.exe にするので、
'            Mono の Process.GetProcessesByName("mstsc") で起動直後から見える）
'-----------------------------------------------------------------------------------------
Module mstsc

    Sub Main(ByVal args() As String)

        Dim strState As String = System.Environment.GetEnvironmentVariable("REMOTECONNECT_STUB_STATE")
        Dim dblSeconds As Double = 0

        If String.IsNullOrEmpty(strState) Then strState = "/tmp/remoteconnect-stubs"
        If Double.TryParse(System.Environment.GetEnvironmentVariable("REMOTECONNECT_MSTSC_SECONDS"), dblSeconds) = False Then dblSeconds = 3

        System.IO.Directory.CreateDirectory(strState)
        System.IO.File.AppendAllText(System.IO.Path.Combine(strState, "calls.log"), "mstsc " & String.Join(" ", args) & vbLf)

        ' Only logs and sleeps. The real mstsc opens a remote session.
        System.Threading.Thread.Sleep(CInt(dblSeconds * 1000))

    End Sub

End Module
