''' <summary>
''' Lists drives from DriveInfo.GetDrives as pinfDrv records that hold the first character of the
''' drive name and the numeric DriveType, optionally keeping only drives whose name starts with a
''' given prefix. Results come back through the ByRef array, with eRetCode reporting success.
''' </summary>
Module basSystemInfo

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ドライブ情報（TypeNum : 2 = リムーバブル）
    '-----------------------------------------------------------------------------------------
    Public Structure pinfDrv
        Public Name As String
        Public TypeNum As Integer
    End Structure

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ドライブ情報の取得（strDrive が "" の場合はすべて）
    '-----------------------------------------------------------------------------------------
    Public Function pGetDriveInfo(ByRef rec() As pinfDrv, ByVal strDrive As String) As eRetCode

        Dim lstDrv As New List(Of pinfDrv)
        Dim infDrv As pinfDrv = Nothing

        ' rec is set to an empty array first, so a failure part way still leaves the caller a
        ' non-null, empty result rather than partial data.
        rec = lstDrv.ToArray()

        Try
            For Each info As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()

                ' Matching is by prefix ignoring case, and "" keeps every drive. A strDrive of
                ' Nothing throws here inside the Try and so returns failed.
                If strDrive.Length > 0 AndAlso info.Name.StartsWith(strDrive, StringComparison.OrdinalIgnoreCase) = False Then Continue For

                ' A Structure is a value type, so Add stores a copy and reusing infDrv does not
                ' alter earlier entries. "C:\" gives "C".
                infDrv.Name = info.Name.Substring(0, 1)
                ' The DriveType enum value is cast as it stands, for example Fixed gives 3 and
                ' Network gives 4.
                infDrv.TypeNum = CInt(info.DriveType)
                lstDrv.Add(infDrv)

            Next

            rec = lstDrv.ToArray()
            Return eRetCode.ok

        Catch ex As Exception
            Return eRetCode.failed
        End Try

    End Function

End Module
