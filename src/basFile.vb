''' <summary>
''' Path and file helpers built on System.IO: the executable's folder and name, the desktop, temp
''' and per-user settings folders, joining and splitting paths, and file and drive existence, copy
''' and delete. The temp and settings getters create their folder through pCreateFolder on every
''' call, so callers always receive an existing path. Copy and delete failures come back as
''' eRetCode, with the delete message returned through strErr, instead of as exceptions.
''' pFileChkDelete and pFileDeleteCopy build on pChk_File, pFileDelete and pFileCopy, so deleting a
''' file that is missing counts as success.
''' </summary>
Module basFile

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 実行ファイルのフォルダ
    '-----------------------------------------------------------------------------------------
    Public Function pGetPath2Exe() As String
        ' The path is that of the assembly containing this module. GetDirectoryName gives the
        ' folder without a trailing separator.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function pGetAppPath() As String
        Return pGetPath2Exe()
    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 実行ファイル名（拡張子あり・なし）
    '-----------------------------------------------------------------------------------------
    Public Function pGetAppExeName() As String
        Return System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function pGetApp2RouteExecuteName() As String
        ' The name is taken without its extension, so "App.exe" gives "App". It names the temp and
        ' settings subfolders below.
        Return System.IO.Path.GetFileNameWithoutExtension(pGetAppExeName())
    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： デスクトップ・一時フォルダ
    '-----------------------------------------------------------------------------------------
    Public Function pGetPath2DeskTop() As String
        Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)
    End Function

    Public Function pGetPath2AppTemp() As String

        ' GetTempPath ends with a separator, which pAdd_PathFile trims before joining.
        Dim strFolder As String = pAdd_PathFile(System.IO.Path.GetTempPath(), pGetApp2RouteExecuteName())
        pCreateFolder(strFolder)
        Return strFolder

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ユーザー設定のフォルダ（Application Data\Galratec\<実行ファイル名>）
    '-----------------------------------------------------------------------------------------
    Public Function pGetPath2GalratecAppSettingExeRoute() As String

        Dim strFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

        ' Each executable name gets its own subfolder under Galratec in the roaming application
        ' data. Intermediate folders are created as needed.
        strFolder = pAdd_PathFile(pAdd_PathFile(strFolder, "Galratec"), pGetApp2RouteExecuteName())
        pCreateFolder(strFolder)
        Return strFolder

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： フォルダとファイル名の結合（ローカル・UNC）
    '-----------------------------------------------------------------------------------------
    Public Function pAdd_PathFile(ByVal strFolder As String, ByVal strName As String) As String

        ' The platform separator is used by default, but a UNC path starting with \\ is always
        ' joined with a backslash.
        Dim chrSep As Char = System.IO.Path.DirectorySeparatorChar

        If strFolder.StartsWith("\\") Then chrSep = "\"c
        ' Only one boundary is cleaned: trailing \ or / on the folder and leading ones on the
        ' name. "\\srv\share\" with "\a.txt" gives "\\srv\share\a.txt". Separators inside either
        ' part are kept as they are, and a Nothing argument throws.
        Return strFolder.TrimEnd("\"c, "/"c) & chrSep & strName.TrimStart("\"c, "/"c)

    End Function

    Public Function pAdd_PathFileNet(ByVal strFolder As String, ByVal strName As String) As String
        Return pAdd_PathFile(strFolder, strName)
    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： パスの最後の要素・最後の要素を除いたパス（区切りは \ と /）
    '-----------------------------------------------------------------------------------------
    Public Function pGetFilePathName2FileNameNet(ByVal strPath As String) As String
        ' With no separator, LastIndexOfAny gives -1, so the whole string is returned. A trailing
        ' separator gives "".
        Return strPath.Substring(strPath.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function

    Public Function pGetFilePathName2PathNameNet(ByVal strPath As String) As String

        Dim intPos As Integer = strPath.LastIndexOfAny({"\"c, "/"c})

        ' With no separator, the path is only a name, so there is no folder part. "a\b\c.txt"
        ' gives "a\b".
        If intPos < 0 Then Return ""
        Return strPath.Substring(0, intPos)

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ファイルの存在チェック・フォルダ作成
    '-----------------------------------------------------------------------------------------
    Public Function pChk_File(ByVal strPath As String) As eRetCode

        ' File.Exists gives False for folders and for invalid or inaccessible paths instead of
        ' throwing.
        If System.IO.File.Exists(strPath) Then Return eRetCode.ok
        Return eRetCode.failed

    End Function

    Public Sub pCreateFolder(ByVal strPath As String)

        ' CreateDirectory also creates missing parent folders. Errors such as denied access are
        ' not caught and reach the caller.
        If System.IO.Directory.Exists(strPath) = False Then System.IO.Directory.CreateDirectory(strPath)

    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ファイルのコピー（上書き）
    '-----------------------------------------------------------------------------------------
    Public Function pFileCopy(ByVal strSrc As String, ByVal strDst As String) As eRetCode

        Try
            ' The target is overwritten if present. Any exception, such as a missing source or a
            ' locked target, becomes failed and its message is dropped.
            System.IO.File.Copy(strSrc, strDst, True)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try

    End Function

    Public Function pFileDeleteCopy(ByVal strSrc As String, ByVal strDst As String) As eRetCode

        ' The result of the delete is ignored, so only the copy decides what is returned.
        pFileChkDelete(strDst, "")
        Return pFileCopy(strSrc, strDst)

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ファイルの削除（strErr : エラー内容を返す）
    '-----------------------------------------------------------------------------------------
    Public Function pFileDelete(ByVal strPath As String, ByRef strErr As String) As eRetCode

        Try
            ' File.Delete does not throw for a missing file in an existing folder, so that case
            ' also returns ok.
            System.IO.File.Delete(strPath)
            Return eRetCode.ok
        Catch ex As Exception
            strErr = ex.Message
            Return eRetCode.failed
        End Try

    End Function

    Public Function pFileChkDelete(ByVal strPath As String, ByRef strErr As String) As eRetCode

        ' A missing file is treated as already deleted: ok is returned and strErr is left as it
        ' was.
        If pChk_File(strPath) = eRetCode.failed Then Return eRetCode.ok
        Return pFileDelete(strPath, strErr)

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： ドライブの存在チェック（使用可能なドライブのみ）
    '-----------------------------------------------------------------------------------------
    Public Function pDriveExists(ByVal strDrive As String) As eRetCode

        For Each info As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
            ' The match is a prefix ignoring case, so "c", "C:" and "C:\" all match "C:\". Drives
            ' that are not ready, such as an empty disc drive, are skipped, and "" matches the
            ' first ready drive.
            If info.IsReady AndAlso info.Name.StartsWith(strDrive, StringComparison.OrdinalIgnoreCase) Then Return eRetCode.ok
        Next

        Return eRetCode.failed

    End Function

    '-----------------------------------------------------------------------------------------
    ' 機能   ： エクスプローラーでフォルダを開く
    '-----------------------------------------------------------------------------------------
    Public Sub pOpenExploer(ByVal strFolder As String)

        ' The folder is wrapped in quotes so a path with spaces reaches explorer as one argument.
        ' The call returns without waiting.
        Process.Start("explorer.exe", """" & strFolder & """")

    End Sub

End Module
