Imports System.IO

'-----------------------------------------------------------------------------------------
' 機能   ： 管理者ツール (frmAdminTool) のテスト
'            リリースファイルの確認は有効のまま: テストは frmRmtConn と同じように開き、
'            確認を通らない（開発管理者のパネルは確認に通らなくても続く）
'-----------------------------------------------------------------------------------------
Public Class AdminToolTests

    Private Const RELEASE As String = "RemoteConnectAdmin.txt"
    Private Const APPLY As String = "申請_RemoteConnect.txt"
    ''' <summary>
    ''' The application and release files are written and read in Shift-JIS in these tests.
    ''' </summary>
    Private Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift-JIS")

    ' このコンピュータのネットワークアダプタ（申請書に書かれるもの）
    Private Shared Function ThisAdapter() As Net.NetworkInformation.NetworkInterface
        ' First takes the first adapter that is Up in enumeration order and throws if none is Up.
        ' The tests expect the tool to name this same adapter.
        Return Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().First(Function(n) n.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up)
    End Function

    ' メールで届いた申請ファイルをデスクトップに置く（SecretKey は、このコンピュータにない MAC アドレス）
    Private Shared Sub WriteApplication(ByVal ui As UiSession, ByVal strComputer As String)
        ' The fake key follows the format checked in ApplicationFormNamesThisComputerAndAdapter:
        ' MAC text plus the same suffix, widened with StrConv and Base64-encoded as UTF-8. Because
        ' the MAC matches no adapter here, a release made from this file fails the adapter check.
        File.WriteAllLines(Path.Combine(ui.strDesktop, APPLY), {"Computer Name   :" & strComputer, "Adapter Name    :" & ThisAdapter().Name,
                                                               "SecretKey       :" & basComm.pBase64Encord(StrConv("0A0B0C0D0E0F@|@|@|@", VbStrConv.Wide), "UTF-8"),
                                                               "E-mail Address  :user@example.test"}, SJIS)
    End Sub

    ' 開発管理者のパネルでリリースファイルを作り、プログラムの横に置く
    Private Shared Sub MakeRelease(ByVal ui As UiSession, ByVal strComputer As String, ByVal dteBase As Date)
        ' The application is written inside the callback so it is on the desktop when
        ' cmdCreateReleaceFile reads it. The release file is then created on the desktop.
        ui.RunAdminTool(True, Sub(tool)
                                  WriteApplication(ui, strComputer)
                                  tool.txtBaseYMD.Text = dteBase.ToString("yyyy/MM/dd")
                                  tool.cmdCreateReleaceFile.PerformClick()
                              End Sub)
        ' Copying the release next to the program with overwrite means the next opening of the
        ' tool checks this release, replacing any earlier one.
        File.Copy(Path.Combine(ui.strDesktop, RELEASE), Path.Combine(ui.strAppPath, RELEASE), True)
    End Sub

    <Fact>
    Public Sub WithoutReleaseFileTheToolRefusesAndWritesTheApplication()
        Using ui As New UiSession
            ' bolOpen starts True, so the assertion below also fails if frmAdminTool never becomes
            ' ready.
            Dim bolOpen As Boolean = True
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         ui.WhenReady(Of frmAdminTool)(Sub(tool)
                                                           ' The tool counts as usable if either the save
                                                           ' button is visible or the server box is editable,
                                                           ' so both must be locked for the test to pass.
                                                           bolOpen = tool.cmdSave.Visible OrElse Not tool.txtServer.ReadOnly
                                                           tool.Close()
                                                       End Sub)
                         UiSession.Connect(ui.ShowMain(), "admin", "admin", "admin")
                     End Sub)
            Assert.False(bolOpen)
            ' Single also requires that exactly one message was shown.
            Assert.StartsWith("リリースファイルが存在しません.", ui.lstMessage.Single())
            ' The refusal still leaves an application file on the desktop for the user to send.
            Assert.True(File.Exists(Path.Combine(ui.strDesktop, APPLY)))
        End Using
    End Sub

    <Fact>
    Public Sub ApplicationFormNamesThisComputerAndAdapter()
        Using ui As New UiSession
            Dim strApply As String = Path.Combine(ui.strDesktop, APPLY)
            ui.RunAdminTool(False, Sub(tool)
                                       ' The old file is deleted first, so the lines read below
                                       ' come from this click and not from an earlier run.
                                       File.Delete(strApply)
                                       tool.cmdCreateSendAdmin.PerformClick()
                                   End Sub)
            Dim aryLine() As String = File.ReadAllLines(strApply, SJIS)
            Assert.Contains("Computer Name   :" & Environment.MachineName, aryLine)
            Assert.Contains("Adapter Name    :" & ThisAdapter().Name, aryLine)
            ' Each label, such as "SecretKey       :", is padded to 17 characters, so
            ' Substring(17) leaves only the value.
            Dim strKey As String = aryLine.Single(Function(s) s.StartsWith("SecretKey       :")).Substring(17)
            ' The key is decoded and then narrowed to undo the widening. PhysicalAddress.ToString
            ' gives bare hex digits such as "001122AABBCC", and the suffix follows them.
            Assert.Equal(ThisAdapter().GetPhysicalAddress().ToString() & "@|@|@|@", StrConv(basComm.pBase64Decord(strKey, "UTF-8"), VbStrConv.Narrow))
        End Using
    End Sub

    <Fact>
    Public Sub ProfileIsWrittenShownAgainAndReadByTheMainWindow()
        Using ui As New UiSession
            Dim aryShown() As String = Nothing
            Dim aryRead() As String = Nothing
            ui.RunAdminTool(True, Sub(tool)
                                      tool.txtServer.Text = "vpn.office.test" : tool.txtKey.Text = "psk" : tool.txtDomain.Text = "OFFICE"
                                      tool.txtIP.Text = UiSession.HOST : tool.txtShareUser.Text = UiSession.SHARE_USER : tool.txtShareLog.Text = UiSession.SHARE_LOG
                                      ' The profile is written by the save button. The
                                      ' confirmation message joins the text and the file name with
                                      ' vbCrLf.
                                      tool.cmdSave.PerformClick()
                                  End Sub)
            Assert.Contains("ツールのフォルダに構成ファイルを作成しました." & vbCrLf & "RemoteConnect.prf", ui.lstMessage)
            ' Opening the tool a second time checks that the saved values are loaded back into the
            ' six boxes.
            ui.RunAdminTool(True, Sub(tool) aryShown = {tool.txtServer.Text, tool.txtKey.Text, tool.txtDomain.Text, tool.txtIP.Text, tool.txtShareUser.Text, tool.txtShareLog.Text})
            ui.RunUi(Sub()
                         Dim frm As frmRmtConn = My.MyProject.Forms.frmRmtConn
                         ' The main window reads the same profile. The test expects False from
                         ' this call and then compares pinfVPNRec field by field in the order of
                         ' aryExpected.
                         Assert.False(frm.pGetSaveVPNProfile(True, True))
                         With frm.pinfVPNRec
                             aryRead = { .VPN_SERVER, .VPN_KEY, .DOMAIN, .IP_ADDRESS, .SHARE_USER, .SHARE_LOG}
                         End With
                     End Sub)
            Dim aryExpected() As String = {"vpn.office.test", "psk", "OFFICE", UiSession.HOST, UiSession.SHARE_USER, UiSession.SHARE_LOG}
            Assert.Equal(aryExpected, aryShown)
            Assert.Equal(aryExpected, aryRead)
        End Using
    End Sub

    <Fact>
    Public Sub DroppedFolderFillsShareFieldAndFileIsRefused()
        Using ui As New UiSession
            Dim strFile As String = Path.Combine(ui.strRoot, "note.txt")
            Dim aryText() As String = Nothing
            File.WriteAllText(strFile, "x")
            ui.RunAdminTool(True, Sub(tool)
                                      ' Each pair is a target box and a dropped path: a folder for
                                      ' txtShareUser and a plain file for txtShareLog.
                                      For Each pair In {Tuple.Create(tool.txtShareUser, ui.strOffice), Tuple.Create(tool.txtShareLog, strFile)}
                                          Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {pair.Item2}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                                          ' Control.OnDragDrop is protected, so it is reached
                                          ' through UiSession.Invoke rather than called directly.
                                          UiSession.Invoke(pair.Item1, "OnDragDrop", e)
                                      Next
                                      aryText = {tool.txtShareUser.Text, tool.txtShareLog.Text}
                                  End Sub)
            ' The dropped folder fills its box, while the dropped file leaves its box empty and
            ' produces a refusal message.
            Assert.Equal({ui.strOffice, ""}, aryText)
            Assert.Contains("ファイルは対象外です.", ui.lstMessage)
        End Using
    End Sub

    <Fact>
    Public Sub MakersPanelWritesReleaseFileWithDatedCopyAndOpensFolder()
        Using ui As New UiSession
            ui.RunAdminTool(True, Sub(tool)
                                      WriteApplication(ui, "OTHER-PC")
                                      ' The base date 2026/01/01 should give a deadline 14 days
                                      ' later, 20260115, which is asserted below.
                                      tool.txtBaseYMD.Text = "2026/01/01"
                                      tool.cmdCreateReleaceFile.PerformClick()
                                      tool.cmdOpenFolder.PerformClick()
                                  End Sub)
            Dim aryLine() As String = File.ReadAllLines(Path.Combine(ui.strDesktop, RELEASE), SJIS)
            Assert.Contains("Computer Name   :OTHER-PC", aryLine)
            ' "Release key2 :" is 14 characters long, so Substring(14) leaves the Base64 value.
            Dim strDeadline As String = aryLine.Single(Function(s) s.StartsWith("Release key2 :")).Substring(14)
            Assert.Equal("20260115[|]|(|)", StrConv(basComm.pBase64Decord(strDeadline, "UTF-8"), VbStrConv.Narrow))
            Dim strFolder As String = Path.Combine(ui.strAppPath, "ReleaseFiles")
            ' A dated copy named "<prefix>_RemoteConnectAdmin.txt" must exist in ReleaseFiles,
            ' exactly one of them, with the same lines as the desktop file.
            Assert.Equal(aryLine, File.ReadAllLines(Directory.GetFiles(strFolder, "*_" & RELEASE).Single(), SJIS))
            ' Opening the folder is checked through the stub call log. PumpUntil keeps polling for
            ' up to 10000 before the test gives up.
            UiSession.PumpUntil(Function() ui.Calls().Contains("explorer " & strFolder), 10000)
        End Using
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheTool()
        Using ui As New UiSession
            Dim bolReturned As Boolean = False
            ui.RunUi(Sub()
                         ui.WhenReady(Of frmAdminTool)(Sub(tool) tool.cmdClose.PerformClick())
                         Dim frm As New frmAdminTool
                         ' The panel is made visible before ShowDialog, so the test does not
                         ' depend on the release check.
                         frm.PanDevAdmin.Visible = True
                         frm.ShowDialog()
                         ' bolReturned is set only after ShowDialog returns, which shows that
                         ' cmdClose ended the modal loop.
                         bolReturned = True
                     End Sub)
            Assert.True(bolReturned)
        End Using
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： プロファイルの入力チェック (ChkForm)
    '-----------------------------------------------------------------------------------------
    <Fact>
    Public Sub ProfileEntryChecks()
        Using ui As New UiSession
            ' One valid value per box, in the order of aryBox. The two share paths contain the
            ' file server IP 10.0.0.1.
            Dim aryValid() As String = {"vpn.office.test", "psk", "OFFICE", "10.0.0.1", "\\10.0.0.1\s\users", "\\10.0.0.1\s\log"}
            Dim aryCase()() As Object = {
                ({0, ""}), ({1, " "}), ({2, ""}), ({3, ""}), ({3, "10.0.0"}), ({4, ""}), ({5, ""}), ({5, "\\10.0.0.1\s\users"}),
                ({4, "\\10.0.0.2\s\users"}), ({5, "\\10.0.0.2\s\log"})}
            ui.RunAdminTool(True, Sub(tool)
                                      Dim aryBox() As TextBox = {tool.txtServer, tool.txtKey, tool.txtDomain, tool.txtIP, tool.txtShareUser, tool.txtShareLog}
                                      For Each aryOne() As Object In aryCase
                                          For intCnt As Integer = 0 To 5
                                              aryBox(intCnt).Text = aryValid(intCnt)
                                          Next
                                          ' Every box is reset to valid before one is spoiled, so
                                          ' each save fails for exactly one reason, giving one
                                          ' message per case.
                                          aryBox(CInt(aryOne(0))).Text = CStr(aryOne(1))
                                          tool.cmdSave.PerformClick()
                                      Next
                                  End Sub)
            ' Only the messages after the first two are compared, and they must be the ten
            ' refusals in the order of aryCase.
            Assert.Equal({"サーバー名またはアドレスが未設定です.", "事前共有キーが未設定です.", "ドメインが未設定です.", "IPアドレスが未設定です.",
                          "IPアドレスが正しくありません.", "ユーザー接続ファイル保存の" & vbCrLf & "共有フォルダが未設定です.",
                          "ログ保存の" & vbCrLf & "共有フォルダが未設定です.", "保存先は同じにすることはできません.",
                          "ユーザー接続ファイル保存の" & vbCrLf & "共有フォルダがにファイルサーバーのIPが含まれていません.",
                          "ログ保存の" & vbCrLf & "共有フォルダがにファイルサーバーのIPが含まれていません."}, ui.lstMessage.Skip(2))
            ' No case passed the checks, so no profile file may exist afterwards.
            Assert.False(File.Exists(Path.Combine(ui.strAppPath, frmRmtConn.pFILE_PROFILE)))
        End Using
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： リリースファイルの確認 (ChkRelease) が断る場合
    '            （形式の誤り、別のコンピュータ用、期限切れ、NTP の応答なし、別のネットワークアダプタ）
    '-----------------------------------------------------------------------------------------
    <Fact>
    Public Sub ReleaseCheckRefusals()
        Using ui As New UiSession
            Dim lstRefusal As New List(Of String)
            Dim lstYMD As New List(Of String)
            ' Each check starts with an empty message list, opens the tool without the developer
            ' panel, requires the save button to be hidden, records the shown deadline and expects
            ' exactly one refusal.
            Dim actCheck As Action = Sub()
                                         ui.lstMessage.Clear()
                                         ui.RunAdminTool(False, Sub(tool)
                                                                    Assert.False(tool.cmdSave.Visible)
                                                                    lstYMD.Add(tool.txtYMDRelease.Text)
                                                                End Sub)
                                         lstRefusal.Add(ui.lstMessage.Single())
                                     End Sub

            ' A release file with only two lines is malformed and gives refusal 0.
            File.WriteAllLines(Path.Combine(ui.strAppPath, RELEASE), {"Computer Name   :" & Environment.MachineName, "Adapter Name    :" & ThisAdapter().Name})
            actCheck()
            MakeRelease(ui, "OTHER-PC", Today)
            actCheck()
            ' A base date 30 days ago gives a deadline of base + 14 = today - 16, which has
            ' already passed. lstYMD(2) is checked against that date.
            MakeRelease(ui, Environment.MachineName, Today.AddDays(-30))
            actCheck()
            Environment.SetEnvironmentVariable("REMOTECONNECT_NTP_SERVER", "127.0.0.2")
            Try
                actCheck()
            Finally
                ' The address is restored in Finally so the later checks still reach the NTP stub
                ' even if this one fails.
                Environment.SetEnvironmentVariable("REMOTECONNECT_NTP_SERVER", "127.0.0.1")
            End Try
            ' The computer name and date are now valid, but the SecretKey from WriteApplication
            ' holds a MAC that is not on this computer, so the adapter check refuses it.
            MakeRelease(ui, Environment.MachineName, Today)
            actCheck()

            Assert.Equal("リリースファイルが正しくありません.再度、リリース申請をしてください.", lstRefusal(0))
            Assert.Equal("リリースファイルは別のコンピュータ用に作成されています." & vbCrLf & "またはコンピュータ名が変更されています.", lstRefusal(1))
            Assert.Equal("利用期間が超過しています" & vbCrLf & "再度、リリース申請をしてください.", lstRefusal(2))
            Assert.Equal(Today.AddDays(-16).ToString("yyyyMMdd"), lstYMD(2))
            Assert.Equal("NTPサーバーから日付取得に失敗しました.", lstRefusal(3))
            ' StartsWith is used because only the opening of the adapter-mismatch message is
            ' compared.
            Assert.StartsWith("リリースファイルは別のコンピュータ用に作成されています." & vbCrLf & "または" & vbCrLf & "申請したときとカレントのネットワークアダプタに相違があります.", lstRefusal(4))
        End Using
    End Sub

End Class
