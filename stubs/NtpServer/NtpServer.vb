'-----------------------------------------------------------------------------------------
' 機能   ： 代替品（スタブ）: NTPサーバー
'          127.0.0.1 の UDP 123 番で SNTP の要求に、このマシンの時計で答える
'          （既に起動している場合はそのまま終了する）
'-----------------------------------------------------------------------------------------
Module NtpServer

    Sub Main()

        Dim strState As String = System.Environment.GetEnvironmentVariable("REMOTECONNECT_STUB_STATE")
        Dim epClient As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
        Dim udp As System.Net.Sockets.UdpClient
        Dim bytReq() As Byte
        Dim bytRes() As Byte

        If String.IsNullOrEmpty(strState) Then strState = "/tmp/remoteconnect-stubs"
        System.IO.Directory.CreateDirectory(strState)

        Try
            udp = New System.Net.Sockets.UdpClient(New System.Net.IPEndPoint(System.Net.IPAddress.Loopback, 123))
        Catch ex As Exception
            Console.WriteLine("NtpServer: 127.0.0.1:123 " & ex.Message)
            Exit Sub
        End Try

        Do
            bytReq = udp.Receive(epClient)
            If bytReq.Length < 48 Then Continue Do

            System.IO.File.AppendAllText(System.IO.Path.Combine(strState, "calls.log"), "ntp " & epClient.ToString() & vbLf)

            ' LI = 0, バージョン = 3, モード = 4 (サーバー), 階層 = 1
            bytRes = New Byte(47) {}
            ' Only the mode byte, the stratum and the three timestamps are set. Reference ID,
            ' reference timestamp, precision and root fields stay zero, which a real NTP server
            ' fills in.
            bytRes(0) = &H1C
            bytRes(1) = 1
            ' 開始タイムスタンプ = 要求の送信タイムスタンプ、受信・送信タイムスタンプ = 現在時刻
            Array.Copy(bytReq, 40, bytRes, 24, 8)
            Array.Copy(ToNtpTimestamp(Date.UtcNow), 0, bytRes, 32, 8)
            Array.Copy(bytRes, 32, bytRes, 40, 8)

            udp.Send(bytRes, bytRes.Length, epClient)
        Loop

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： NTP タイムスタンプ（1900/01/01 UTC からの秒数, 上位 32 ビット整数部・下位 32 ビット小数部）
    '-----------------------------------------------------------------------------------------
    Private Function ToNtpTimestamp(ByVal dteUtc As Date) As Byte()

        Dim dblSeconds As Double = (dteUtc - New Date(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds
        Dim ulngValue As ULong = (CULng(Math.Floor(dblSeconds)) << 32) Or (CULng((dblSeconds - Math.Floor(dblSeconds)) * 4294967295.0) And &HFFFFFFFFUL)
        Dim bytValue() As Byte = BitConverter.GetBytes(ulngValue)

        If BitConverter.IsLittleEndian Then Array.Reverse(bytValue)
        Return bytValue

    End Function

End Module
