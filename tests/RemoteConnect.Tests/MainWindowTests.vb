Imports System.IO

'-----------------------------------------------------------------------------------------
' 機能   ： メインウィンドウ (frmRmtConn) のテスト
'            ./test.sh はこのアセンブリを "hdd" の名前で実行する（起動引数 hdd と同じ）
'-----------------------------------------------------------------------------------------
Public Class MainWindowTests

    ''' <summary>
    ''' Resolves the settings file under XDG_CONFIG_HOME, which each UiSession points at its own
    ''' temporary config folder, so call it only after the session has been created.
    ''' </summary>
    Private Shared Function Settings() As String
        Return Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "Galratec", "RemoteConnect", "RemoteConnect_frmRmtConn.ini")
    End Function

    <Fact>
    Public Sub StartRestoresSavedEntriesAndWarnsWithoutProfile()
        Using ui As New UiSession
            Directory.CreateDirectory(Path.GetDirectoryName(Settings()))
            ' Written before the form is shown because the main window loads these entries during
            ' startup; password and IP address are stored Base64-encoded, while user ID, lock and
            ' previous time are plain text.
            File.WriteAllLines(Settings(), {"USERID:tanaka", "PASSWORD:" & basComm.pBase64Encord("pw", "UTF-8"),
                                            "IPADDRESS:" & basComm.pBase64Encord("10.1.2.3", "UTF-8"), "LOCK:True", "PREVTIME:2026/12/01 09:30"})
            ui.RunUi(Sub()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         Assert.Equal("RemoteConnect ver : 1.0.0", frm.Text)
                         Assert.Equal({"tanaka", "pw", "10.1.2.3", "2026/12/01 09:30"}, {frm.txtUserId.Text, frm.txtPassWord.Text, frm.txtIpAddress.Text, frm.txtPrevTime.Text})
                         Assert.True(frm.ChkLock.Checked)
                         Assert.NotNull(frm.cmdConnect.Image)
                         Assert.NotNull(frm.Icon)
                     End Sub)
            ' No profile was written in this test, so startup reports the missing settings once;
            ' the box was answered and its text recorded by UiSession's timer, which is why it can
            ' be checked after RunUi.
            Assert.Equal({"設定ファイルが存在しません." & vbCrLf & "管理者に確認してください."}, ui.lstMessage)
        End Using
    End Sub

    ''' <summary>
    ''' The trait marks this case apart from the others; it expects startup to refuse, leaving the
    ''' three entry fields read-only and Connect hidden, with exactly one message.
    ''' </summary>
    <Fact, Trait("Start", "usb")>
    Public Sub StartOffUsbIsRefused()
        Using ui As New UiSession
            ui.RunUi(Sub()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         Assert.True(frm.txtUserId.ReadOnly AndAlso frm.txtPassWord.ReadOnly AndAlso frm.txtIpAddress.ReadOnly)
                         Assert.False(frm.cmdConnect.Visible)
                     End Sub)
            Assert.Equal({"USBメモリ以外では動作しません."}, ui.lstMessage)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithMalformedIpStartsNothing()
        Using ui As New UiSession
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         ' A three-part address fails the entry check, so the click stops after
                         ' the message and no stub records any external command.
                         UiSession.Connect(ui.ShowMain(), "tanaka", "secret", "10.1.2")
                     End Sub)
            Assert.Equal({"IPアドレスが正しくありません."}, ui.lstMessage)
            Assert.Empty(ui.Calls())
        End Using
    End Sub

    <Fact>
    Public Sub ConnectRunsTheRemoteSessionThroughTheVpn()
        Using ui As New UiSession
            ' Captured inside the UI thread, because RunUi disposes every open form when the body
            ' finishes.
            Dim strPrevTime As String = ""
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         UiSession.Connect(frm, "tanaka", "secret", "10.1.2.3")
                         ' This assertion needs the whole session, remote desktop included, to
                         ' finish inside PerformClick, with the disconnect notice as the last log
                         ' line.
                         Assert.Equal(" 切断しました...", frm.lstLog.Items(frm.lstLog.Items.Count - 1))
                         strPrevTime = frm.txtPrevTime.Text
                     End Sub)
            Assert.Empty(ui.lstMessage)
            ' Each stub logs one line per command, and passwords appear masked; the prefixes must
            ' occur in this order but other calls may sit between them: create VPN, dial, map the
            ' share, remote desktop, then hang up, remove the VPN and delete the stored credential
            ' last.
            ui.AssertCallsInOrder("PowerShell Add-VpnConnection -Name zVPNCon -ServerAddress 'vpn.office.test'",
                                  "rasdial zVPNCon tanaka ********",
                                  "net use \" & UiSession.HOST & "\share ******** /user:OFFICE\tanaka",
                                  "mstsc /v:10.1.2.3 /f",
                                  "rasdial zVPNCon /disconnect",
                                  "PowerShell Remove-VpnConnection -Name zVPNCon",
                                  "cmdkey /delete:" & UiSession.HOST)
            ' The profile key contains a single quote, which must reach PowerShell doubled inside
            ' a single-quoted literal.
            Assert.Contains("-L2tpPsk 'pre''shared'", ui.Calls().First(Function(s) s.Contains("Add-VpnConnection")))
            ' 初回利用のファイル・ログの複写・前回接続日時の保存
            Assert.StartsWith("Date:" & Now.ToString("yyyy/MM/dd"), File.ReadAllLines(Path.Combine(ui.strOffice, "users", "tanaka.txt"))(0))
            ' The session log is copied to the share's log folder under the user ID plus a
            ' 14-digit timestamp and is written in Shift-JIS.
            Dim strLog As String = Directory.GetFiles(Path.Combine(ui.strOffice, "log")).Single()
            Assert.Matches("tanaka_\d{14}\.txt$", strLog)
            Assert.Contains("コンピュータ名 : " & Environment.MachineName, File.ReadAllText(strLog, Text.Encoding.GetEncoding("Shift-JIS")))
            ' Neither a copy in the application's own log folder nor a VPN entry in the stub
            ' phonebook may remain after the session ends.
            Assert.Empty(Directory.GetFiles(Path.Combine(ui.strAppPath, "log")))
            Assert.Empty(Directory.GetFiles(Path.Combine(ui.strState, "phonebook")))
            Assert.Matches("^\d{4}/\d{2}/\d{2} \d{2}:\d{2}$", strPrevTime)
            ' The previous-connection time shown on the form must also be saved to the settings
            ' file, which is read as Shift-JIS.
            Assert.Contains("PREVTIME:" & strPrevTime, File.ReadAllLines(Settings(), Text.Encoding.GetEncoding("Shift-JIS")))
        End Using
    End Sub

    <Fact>
    Public Sub LockMakesUserAndPasswordReadOnly()
        Using ui As New UiSession
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         ' Checking the lock sets ReadOnly on user ID and password together and
                         ' colours the box; unchecking clears both again.
                         frm.ChkLock.Checked = True
                         Assert.True(frm.txtUserId.ReadOnly AndAlso frm.txtPassWord.ReadOnly)
                         Assert.Equal(Color.LightGreen, frm.ChkLock.BackColor)
                         frm.ChkLock.Checked = False
                         Assert.False(frm.txtUserId.ReadOnly OrElse frm.txtPassWord.ReadOnly)
                     End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub EnterMovesFocusAndIsSwallowedInTextBoxes()
        Using ui As New UiSession
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         frm.txtPassWord.Text = "secret"
                         frm.txtUserId.Focus()
                         ' OnKeyDown is protected, so it is reached by reflection; Enter moves
                         ' focus forward and Shift+Enter moves it back.
                         UiSession.Invoke(frm, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                         Assert.Same(frm.txtPassWord, frm.ActiveControl)
                         ' Messages are pumped so the focus change completes; the six characters
                         ' of the password are then selected in full.
                         Application.DoEvents()
                         Assert.Equal(6, frm.txtPassWord.SelectionLength)
                         UiSession.Invoke(frm, "OnKeyDown", New KeyEventArgs(Keys.Enter Or Keys.Shift))
                         Assert.Same(frm.txtUserId, frm.ActiveControl)
                         ' Carriage return and Escape typed in a text box must be marked handled,
                         ' so the box does no further processing of them.
                         For Each chrKey As Char In {ChrW(13), ChrW(27)}
                             Dim e As New KeyPressEventArgs(chrKey)
                             UiSession.Invoke(frm.txtUserId, "OnKeyPress", e)
                             Assert.True(e.Handled)
                         Next
                     End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub CloseAfterSessionTearsDownTheVpn()
        Using ui As New UiSession
            Dim bolClosed As Boolean = False
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         UiSession.Connect(frm, "tanaka", "secret", "10.1.2.3")
                         ' Deleting the call log drops the session's own calls, so the checks
                         ' below see only what closing the window issues.
                         File.Delete(Path.Combine(ui.strState, "calls.log"))
                         frm.cmdClose.PerformClick()
                         ' The close may dispose the window or only hide it, so either result
                         ' counts.
                         bolClosed = frm.IsDisposed OrElse frm.Visible = False
                     End Sub)
            Assert.True(bolClosed)
            ' Each check searches the record from its start, so these three calls only have to
            ' appear, not in a joint order; the disconnect on close goes through cmd with
            ' upper-case RASDIAL.
            ui.AssertCallsInOrder("cmd /c RASDIAL zVPNCon /disconnect")
            ui.AssertCallsInOrder("PowerShell Remove-VpnConnection -Name zVPNCon")
            ui.AssertCallsInOrder("cmdkey /delete:" & UiSession.HOST)
        End Using
    End Sub

    <Fact>
    Public Sub AdminEntriesOpenTheAdminTool()
        Using ui As New UiSession
            Dim bolMaker As Boolean = True
            Dim bolMainHidden As Boolean = False
            Dim bolSetWord As Boolean = False
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         ' Queued before the click, because the click returns only after the admin
                         ' tool has been closed; the action runs from UiSession's timer once the
                         ' tool is shown and idle.
                         ui.WhenReady(Of frmAdminTool)(Sub(tool)
                                                           bolMaker = tool.lblAdmin.Visible
                                                           bolMainHidden = Not frm.Visible
                                                           tool.Close()
                                                       End Sub)
                         ' Entering the admin word opens the admin tool instead of connecting; the
                         ' main window is hidden while the tool is open and visible again
                         ' afterwards.
                         UiSession.Connect(frm, "admin", "Admin", "admin")
                         Assert.True(frm.Visible)
                         ' 入力する語は設定 (app.config の strAdminWord) に従う
                         My.MySettings.Default("strAdminWord") = "Kanri"
                         Try
                             ui.WhenReady(Of frmAdminTool)(Sub(tool)
                                                               bolSetWord = True
                                                               tool.Close()
                                                           End Sub)
                             UiSession.Connect(frm, "kanri", "kanri", "kanri")
                         Finally
                             ' Restored in Finally because the settings object is shared by every
                             ' test in the process.
                             My.MySettings.Default("strAdminWord") = "admin"
                         End Try
                     End Sub)
            Assert.True(bolMainHidden)
            Assert.False(bolMaker)
            Assert.True(bolSetWord)
            ' Only calls starting with ntp are allowed, so neither admin entry issued a VPN, share
            ' or remote desktop command.
            Assert.Empty(ui.Calls().Where(Function(s) Not s.StartsWith("ntp")))
        End Using
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 入力チェック (ChkForm)
    '-----------------------------------------------------------------------------------------
    <Fact>
    Public Sub EntryChecks()
        Using ui As New UiSession
            Dim lstResult As New List(Of Object)
            ui.RunUi(Sub()
                         ' The default instance is used without being shown, so no startup runs
                         ' and only ChkForm's own messages are recorded.
                         Dim frm As frmRmtConn = My.MyProject.Forms.frmRmtConn
                         ' Cases: empty user ID, a password of one space, an octet above 255, an
                         ' empty IP address and a valid address; the last two must pass, so an
                         ' empty address is accepted.
                         For Each aryCase() As String In {({"", "pw", ""}), ({"u", " ", ""}), ({"u", "pw", "1.2.3.256"}), ({"u", "pw", ""}), ({"u", "pw", "192.168.10.255"})}
                             frm.txtUserId.Text = aryCase(0)
                             frm.txtPassWord.Text = aryCase(1)
                             frm.txtIpAddress.Text = aryCase(2)
                             ' ChkForm is private and returns an eRetCode, boxed into the list for
                             ' comparison.
                             lstResult.Add(UiSession.Invoke(frm, "ChkForm"))
                         Next
                     End Sub)
            Assert.Equal(New Object() {eRetCode.failed, eRetCode.failed, eRetCode.failed, eRetCode.ok, eRetCode.ok}, lstResult)
            ' Each failing case produces exactly one message, in the order of the cases.
            Assert.Equal({"ユーザーIDが未設定です.", "パスワードが未設定です.", "IPアドレスが正しくありません."}, ui.lstMessage)
        End Using
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： プロファイルの保存と読込み（項目の対応・必須項目・ファイルなし）
    '-----------------------------------------------------------------------------------------
    <Fact>
    Public Sub ProfileRoundTripAndRequiredFields()
        Using ui As New UiSession
            Dim aryRead() As String = Nothing
            Dim lstResult As New List(Of Boolean)
            ui.RunUi(Sub()
                         Dim frm As frmRmtConn = My.MyProject.Forms.frmRmtConn
                         ' A first argument of True reads the profile; reading before any profile
                         ' exists fails and reports the missing file.
                         lstResult.Add(frm.pGetSaveVPNProfile(True, True))
                         With frm.pinfVPNRec
                             .VPN_SERVER = "vpn.example.test" : .VPN_KEY = "key" : .DOMAIN = "DOM"
                             .IP_ADDRESS = "10.0.0.1" : .SHARE_USER = "\\10.0.0.1\s\u" : .SHARE_LOG = "\\10.0.0.1\s\l"
                         End With
                         ' False saves the record just filled in, returning ok (False) on success.
                         lstResult.Add(frm.pGetSaveVPNProfile(False, True))
                         ' Clearing the record makes the next read prove that every value came
                         ' from the file.
                         frm.pinfVPNRec = Nothing
                         lstResult.Add(frm.pGetSaveVPNProfile(True, True))
                         With frm.pinfVPNRec
                             aryRead = { .VPN_SERVER, .VPN_KEY, .DOMAIN, .IP_ADDRESS, .SHARE_USER, .SHARE_LOG}
                             ' An empty SHARE_LOG is still saved, but reading it back fails as a
                             ' required field, which gives the second message.
                             .SHARE_LOG = ""
                         End With
                         frm.pGetSaveVPNProfile(False, True)
                         lstResult.Add(frm.pGetSaveVPNProfile(True, True))
                     End Sub)
            Assert.Equal({"vpn.example.test", "key", "DOM", "10.0.0.1", "\\10.0.0.1\s\u", "\\10.0.0.1\s\l"}, aryRead)
            ' 戻り値: eRetCode.failed (-1) は True、ok (0) は False
            Assert.Equal({True, False, False, True}, lstResult)
            ' Exactly two messages, so neither save reported anything.
            Assert.Equal(2, ui.lstMessage.Count)
            Assert.Contains("設定ファイルが存在しません.", ui.lstMessage(0))
            Assert.Contains("設定情報が正しくありません.", ui.lstMessage(1))
        End Using
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 接続の中止（接続先のネットワークに接続済み、初回利用日から 14 日超過）
    '-----------------------------------------------------------------------------------------
    <Fact>
    Public Sub SessionIsRefusedOnOfficeNetworkAndAfter14Days()
        Using ui As New UiSession
            Dim strFirst As String = Path.Combine(ui.strOffice, "users", "tanaka.txt")
            Dim lstCalls As New List(Of String())
            ui.RunUi(Sub()
                         ui.WriteProfile()
                         Dim frm As frmRmtConn = ui.ShowMain()
                         ' 既にオフィスのネットワークにいる（ログの共有フォルダに書ける）
                         Directory.CreateDirectory(Path.Combine(ui.strState, "phonebook"))
                         ' A phonebook entry with the app's VPN name, dialled directly through the
                         ' stub, leaves a live link before Connect, and Connect must then stop
                         ' before adding its own VPN.
                         File.WriteAllText(Path.Combine(ui.strState, "phonebook", "zVPNCon"), "Name=zVPNCon")
                         Process.Start(New ProcessStartInfo("rasdial.exe", "zVPNCon u p") With {.UseShellExecute = False, .RedirectStandardOutput = True}).WaitForExit()
                         UiSession.Connect(frm, "tanaka", "secret", "10.1.2.3")
                         lstCalls.Add(ui.Calls())
                         ' The link is dropped so the two following attempts start off the office
                         ' network.
                         Process.Start(New ProcessStartInfo("rasdial.exe", "zVPNCon /disconnect") With {.UseShellExecute = False, .RedirectStandardOutput = True}).WaitForExit()
                         ' Fifteen days after first use is refused while fourteen still connects,
                         ' so the limit is more than 14 days, not 14 or more.
                         For Each intDays As Integer In {15, 14}
                             File.Delete(Path.Combine(ui.strState, "calls.log"))
                             ' The first-use record on the share is overwritten with a back-dated
                             ' Date line, and the call log is cleared so each attempt's calls are
                             ' collected alone.
                             File.WriteAllLines(strFirst, {"Date:" & Now.AddDays(-intDays).ToString("yyyy/MM/dd HH:mm:ss"), "UserID:tanaka"})
                             UiSession.Connect(frm, "tanaka", "secret", "10.1.2.3")
                             lstCalls.Add(ui.Calls())
                         Next
                     End Sub)
            ' On failure the message lists every recorded message and every attempt's calls.
            Assert.True(ui.lstMessage.Count = 2, String.Join(vbLf, ui.lstMessage) & vbLf & String.Join(vbLf, lstCalls.Select(Function(a) String.Join(vbLf, a))))
            Assert.StartsWith("VPN接続先のネットワークに接続済みのようです.", ui.lstMessage(0))
            Assert.StartsWith("初回利用日から 15 日経過しています.", ui.lstMessage(1))
            Assert.DoesNotContain(lstCalls(0), Function(s) s.Contains("Add-VpnConnection"))
            Assert.DoesNotContain(lstCalls(1), Function(s) s.StartsWith("mstsc"))
            ' The first attempt never adds a VPN, the 15-day attempt never starts remote desktop,
            ' and the 14-day attempt does.
            Assert.Contains(lstCalls(2), Function(s) s.StartsWith("mstsc"))
        End Using
    End Sub

    '-----------------------------------------------------------------------------------------
    ' 機能   ： 共有フォルダのパスから net use の接続先を求める (GetShare)
    '-----------------------------------------------------------------------------------------
    <Fact>
    Public Sub ShareToConnectIsFoundByClimbingTheUncPath()
        Using ui As New UiSession
            Dim lstShare As New List(Of Object)
            ui.RunUi(Sub()
                         Dim frm As frmRmtConn = My.MyProject.Forms.frmRmtConn
                         ' A path one folder below the share yields the share itself, while a path
                         ' four folders below yields the share plus its first subfolder, so the
                         ' result depends on depth.
                         lstShare.Add(UiSession.Invoke(frm, "GetShare", "\\10.0.0.1\share\users"))
                         lstShare.Add(UiSession.Invoke(frm, "GetShare", "\\10.0.0.1\share\a\b\c\d"))
                     End Sub)
            Assert.Equal(New Object() {"\\10.0.0.1\share", "\\10.0.0.1\share\a"}, lstShare)
        End Using
    End Sub

End Class
