''' <summary>
''' Shared helpers for the rest of the program: conversion of any value to a string or number with a
''' fallback for Nothing and DBNull, Base64 with a chosen text encoding, an SNTP time query, version
''' and machine identity, an IPv4 format check and character counting. Several of them report
''' trouble as eRetCode.failed or a fallback value instead of throwing, so callers test results
''' rather than catch exceptions. pIn2String is the common entry point that pIn2Number, pIsIpAddress
''' and pNTPTime use to turn Nothing into a default. pNTPTime reads its server name from the
''' environment on every call, so that setting can change while the program runs.
''' </summary>
Module basComm

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 処理結果
    '-----------------------------------------------------------------------------------------
    Public Enum eRetCode
        ok = 0
        failed = -1
    End Enum

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 設定の取得・保存の区分
    '-----------------------------------------------------------------------------------------
    Public Enum eGetSave
        eGet
        eSave
    End Enum

    Public pRetVal As eRetCode

    '-----------------------------------------------------------------------------------------
    ' 機能   ： NTPサーバー名の設定（環境変数）
    '-----------------------------------------------------------------------------------------
    Private Const mENV_NTP_SERVER As String = "REMOTECONNECT_NTP_SERVER"
    ''' <summary>
    ''' Used whenever the environment variable is missing or holds only blanks.
    ''' </summary>
    Private Const mNTP_SERVER As String = "pool.ntp.org"

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 値を文字列に変換（Nothing, DBNull は既定値）
    '-----------------------------------------------------------------------------------------
    Public Function pIn2String(ByVal objValue As Object, ByVal bolTrim As Boolean, ByVal strDefault As String) As String

        ' Nothing and DBNull give strDefault untouched, so a caller's default is never trimmed.
        If objValue Is Nothing OrElse IsDBNull(objValue) Then Return strDefault
        If bolTrim Then Return CStr(objValue).Trim
        Return CStr(objValue)

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 文字列を数値に変換（数値でない場合は 0）
    '-----------------------------------------------------------------------------------------
    Public Function pIn2Number(ByVal objValue As Object) As Long

        Dim lngValue As Long = 0

        ' The text is trimmed first, so " 42 " gives 42, while "12.5", "abc", "" or a value beyond
        ' the Long range all give 0.
        If Long.TryParse(pIn2String(objValue, True, ""), lngValue) = False Then lngValue = 0
        Return lngValue

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： Base64 エンコード
    '-----------------------------------------------------------------------------------------
    Public Function pBase64Encord(ByVal strText As String, ByVal strEncodingName As String) As String

        ' An unknown encoding name makes GetEncoding throw here, because this function does not
        ' catch it.
        Return Convert.ToBase64String(System.Text.Encoding.GetEncoding(strEncodingName).GetBytes(strText))

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： Base64 デコード（Base64 でない場合は ""）
    '-----------------------------------------------------------------------------------------
    Public Function pBase64Decord(ByVal strBase64 As String, ByVal strEncodingName As String) As String

        Try
            ' The Catch covers both malformed Base64 and an unknown encoding name, so either one
            ' gives "".
            Return System.Text.Encoding.GetEncoding(strEncodingName).GetString(Convert.FromBase64String(strBase64))
        Catch ex As Exception
            Return ""
        End Try

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： NTPサーバー(SNTP)から現在日時を取得（失敗時は 1990/01/01）
    '-----------------------------------------------------------------------------------------
    Public Function pNTPTime() As Date

        ' Blanks are trimmed away, so a variable set to spaces counts as unset.
        Dim strServer As String = pIn2String(System.Environment.GetEnvironmentVariable(mENV_NTP_SERVER), True, "")
        ' 48 bytes is the size of an SNTP packet, and only the first byte is set before sending.
        Dim bytData(47) As Byte
        Dim epServer As System.Net.IPEndPoint = Nothing
        Dim dblSeconds As Double = 0
        Dim intCnt As Integer = 0
        Dim udp As New System.Net.Sockets.UdpClient()

        If strServer.Length = 0 Then strServer = mNTP_SERVER

        Try
            ' LI = 0, バージョン = 3, モード = 3 (クライアント)
            bytData(0) = &H1B
            ' After 3000 ms without a reply, Receive throws, and the Catch below turns that into
            ' the failure date.
            udp.Client.ReceiveTimeout = 3000
            udp.Connect(strServer, 123)
            udp.Send(bytData, bytData.Length)
            ' Receive returns a new array. A reply shorter than 48 bytes makes the loop below
            ' index past its end, and the Catch turns that into the failure date too.
            bytData = udp.Receive(epServer)

            ' 送信タイムスタンプ（40バイト目から、1900/01/01 UTC からの秒数）
            For intCnt = 40 To 47
                ' Bytes 40 to 47 are read big-endian as one 64-bit number, whole seconds in the
                ' top 32 bits and the fraction in the low 32 bits. Dividing by 2^32 afterwards
                ' gives seconds with a fraction: bytes 00 00 00 01 80 00 00 00 give 6442450944 /
                ' 4294967296 = 1.5 s.
                dblSeconds = dblSeconds * 256 + bytData(intCnt)
            Next
            dblSeconds = dblSeconds / 4294967296.0

            ' The timestamp counts seconds from 1900-01-01 UTC, and the result is converted to
            ' local time rather than left in UTC.
            Return New Date(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(dblSeconds).ToLocalTime()

        Catch ex As Exception
            ' 1990-01-01 is the failure marker: any socket, DNS or short-reply error gives this
            ' value instead of an exception.
            Return #1/1/1990#
        Finally
            udp.Close()
        End Try

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： アプリケーションのバージョン
    '-----------------------------------------------------------------------------------------
    Public Function pGetAppVersion(ByVal bolFull As Boolean) As String

        Dim verApp As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version

        If bolFull Then Return verApp.ToString(4)
        Return verApp.ToString(3)

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： コンピュータ名・ユーザー名
    '-----------------------------------------------------------------------------------------
    Public Function pGetComputerName() As String
        Return System.Environment.MachineName
    End Function

    Public Function pGetUserName() As String
        Return System.Environment.UserName
    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： IPアドレス(IPv4)の形式チェック
    '-----------------------------------------------------------------------------------------
    Public Function pIsIpAddress(ByVal strText As String) As eRetCode

        ' Nothing becomes "", which splits into one piece and so fails the count check below.
        Dim aryPart() As String = pIn2String(strText, False, "").Split("."c)

        If aryPart.Length <> 4 Then Return eRetCode.failed

        For Each strPart As String In aryPart
            ' The regex allows only one to three ASCII digits, so CInt below cannot throw. Blanks,
            ' signs and empty parts such as "1..2.3" fail, while leading zeros such as "01" pass.
            If System.Text.RegularExpressions.Regex.IsMatch(strPart, "^[0-9]{1,3}$") = False Then Return eRetCode.failed
            ' Values of three digits above 255, such as "256", are refused here.
            If CInt(strPart) > 255 Then Return eRetCode.failed
        Next

        Return eRetCode.ok

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 文字の出現回数
    '-----------------------------------------------------------------------------------------
    Public Function pCountChar(ByVal strText As String, ByVal chrFind As Char) As Integer

        ' Split gives one more piece than there are separators: "a.b.c" with '.' gives 3 pieces
        ' and so 2. An empty string gives 0, and Nothing throws.
        Return strText.Split(chrFind).Length - 1

    End Function

End Module
